' Provides the settings tab that selects the trace mode. On load it offers only those of Single,
' Auto and Roll that the trace information lists. It then either restores the mode already stored
' in the setting or, when none is valid, reads the current mode parameter from the inverter and
' converts it. UpdateSetting writes the selected mode back into the setting and marks it valid.
Imports System.Runtime.InteropServices
Imports System.Resources
Imports Draviria.Inverter.Trace.Data
Imports Jigfdt.Fdt100
Imports Draviria.Inverter.Trace.Utility
Imports Draviria.Inverter.Trace.Adapter
Imports Draviria.Inverter.Trace.Forms
Imports Draviria.Inverter.Trace.Logging
Imports NationalInstruments.UI
Imports Draviria.Inverter.Trace.Interface.Base
Imports Draviria.Inverter.Trace.Communication

Namespace Trace.Forms
<ComVisible(False)> _
Public Class ModeSettingTab
    Inherits BaseSettingTab

    Public Overrides Function UpdateSetting() As Boolean
        Dim ret As Boolean = False
        ' isValid is cleared first and is set again only after the mode and its text are updated.
        mSetting.Mode.isValid = False
        mSetting.Mode.TraceMode = CType(ComboBoxTraceMode.SelectedValue, Integer)
        mSetting.Mode.SetTraceModeText()
        ret = True
        mSetting.Mode.isValid = ret
        Return ret
    End Function

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub ModeSettingTab_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.DesignMode Then
            Return
        End If

        ' The combo stays disabled until loading completes, and every early return below leaves it
        ' disabled.
        With ComboBoxTraceMode
            .Enabled = False
            .Items.Clear()
            .ValueMember = "Key"
            .DisplayMember = "Value"

            'Initialize
            Dim lst As New List(Of KeyValuePair(Of Integer, String))()
            Dim item As KeyValuePair(Of Integer, String)
            ' The trace mode table is keyed by Double, so each mode is converted before the
            ' lookup. A mode missing from the table is not offered.
            If mTraceInfo.SectGeneral.Value_TraceMode.ContainsKey(CType(Modes.[Single], Double)) Then
                item = New KeyValuePair(Of Integer, String)(CInt(Modes.[Single]), My.Resources.Strings.TraceMode_Single)
                lst.Add(item)
            End If
            If mTraceInfo.SectGeneral.Value_TraceMode.ContainsKey(CType(Modes.Auto, Double)) Then
                item = New KeyValuePair(Of Integer, String)(CInt(Modes.Auto), My.Resources.Strings.TraceMode_Auto)
                lst.Add(item)
            End If
            If mTraceInfo.SectGeneral.Value_TraceMode.ContainsKey(CType(Modes.Roll, Double)) Then
                item = New KeyValuePair(Of Integer, String)(CInt(Modes.Roll), My.Resources.Strings.TraceMode_Roll)
                lst.Add(item)
            End If
            .DataSource = lst

            'Check valid for General section.
            If mTraceInfo.SectGeneral.IsValid() = False Then
                Return
            End If

            'Update Setting values
            If mSetting.Mode.isValid Then
                'UpdateSetting data to UI.
                For Each itemTrace As KeyValuePair(Of Double, InvTraceInfoClass.Key_ValueBitmaskType) In mTraceInfo.SectGeneral.Value_TraceMode
                    If itemTrace.Value.type = mSetting.Mode.TraceMode Then
                        .SelectedValue = Convert.ToInt32(itemTrace.Value.type)
                        'break
                        Exit For
                    End If
                Next

            Else
                'Read inverter
                Dim infoTable As New INVInfoClass.ParamInfoTbl()
                ' If the mode parameter cannot be read, the tab stays disabled with no mode
                ' chosen.
                If mDataAccess.GetParam(mTraceInfo.SectGeneral.RegName_TraceMode.regname, infoTable) = False Then
                    Return
                End If

                'Convert data to PDN format and check whether or not it is Notdefined
                Dim pdnTraceMode As Modes
                pdnTraceMode = mSetting.ToPdnTraceMode(infoTable.UserValue)
                ' An inverter value with no matching mode selects key 0 and stores -1, so the
                ' setting holds no known mode until a selection is written back.
                If (pdnTraceMode = Modes.Notdefined) Then
                    .SelectedValue = Convert.ToInt32(0)
                    mSetting.Mode.TraceMode = -1
                Else
                    .SelectedValue = Convert.ToInt32(pdnTraceMode)
                    mSetting.Mode.TraceMode = CInt(pdnTraceMode)
                End If
                mSetting.Mode.SetTraceModeText()
            End If

            .Enabled = True
        End With
    End Sub

End Class
End Namespace
