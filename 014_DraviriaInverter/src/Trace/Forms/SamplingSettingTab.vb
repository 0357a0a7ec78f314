' Provides the settings tab that selects the trace sampling interval. On load it reads the
' trace-cycle parameter from the inverter and keeps each allowed id that has an entry in the trace
' information's cycle table. Each kept id is listed under that entry's key, with its value shown
' in ms. It then restores a stored interval or, when none is valid, selects the inverter's current
' value. UpdateSetting writes the selected interval and its text back and marks the setting valid.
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
Public Class SamplingSettingTab
    Inherits BaseSettingTab

    Public Overrides Function UpdateSetting() As Boolean

        Dim ret As Boolean = False
        ' isValid stays false while Interval and its text are being rewritten, and becomes true
        ' only afterwards.
        mSetting.Sampling.isValid = False

        With mSetting.Sampling
            .Interval = CType(ComboBoxInterval.SelectedValue, Double)
            mSetting.Sampling.SetIntervalTextTime(mTraceInfo, mDataAccess)
        End With
        ret = True
        mSetting.Sampling.isValid = ret
        Return ret
    End Function

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub SamplingSettingTab_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.DesignMode Then
            Return
        End If

        With ComboBoxInterval
            .Enabled = False
            .Items.Clear()
            .ValueMember = "Key"
            .DisplayMember = "Value"

            'Check valid for General section.
            If mTraceInfo.SectGeneral.IsValid() = False Then
                Return
            End If

            'Read inverter
            Dim infoTable As New INVInfoClass.ParamInfoTbl()
            Dim lst As New List(Of KeyValuePair(Of Double, String))()
            ' List order follows the ids returned by the inverter. An id with no entry in the
            ' cycle table is skipped, and a failed read leaves the list empty. For example, ids 1
            ' and 3 with table entries for both produce two items in that order, each keyed by its
            ' table key.
            If mDataAccess.GetParam(mTraceInfo.SectGeneral.RegName_TraceCycle.regname, _
                                    infoTable) = True Then
                If infoTable.Values Is Nothing = False Then
                    'Initialize
                    For Each intervalId As Integer In infoTable.Values
                        For Each itemTrace As KeyValuePair(Of Double, InvTraceInfoClass.Key_IdValue) In mTraceInfo.SectGeneral.Value_TraceCycle
                            If intervalId = itemTrace.Value.id Then
                                lst.Add(New KeyValuePair(Of Double, String)(itemTrace.Key, String.Format("{0} ms", itemTrace.Value.value)))
                                'break
                                Exit For
                            End If
                        Next
                    Next
                End If

            End If
            .DataSource = lst

            ' A previously valid interval is reselected by key. The parameter is read again only
            ' when no valid interval is stored.
            If mSetting.Sampling.isValid = True Then
                '入力の復元
                .SelectedValue = mSetting.Sampling.Interval
            Else

                'Read inverter
                Dim existsInDTM As Boolean = mDataAccess.GetParam(mTraceInfo.SectGeneral.RegName_TraceCycle.regname, _
                                        infoTable)
                ' If the read fails, the combo remains disabled and nothing is taken into the
                ' setting.
                If existsInDTM = False Then
                    Return
                End If

                'TraceChoice exists in DTM.
                .SelectedValue = infoTable.UserValue
                mSetting.Sampling.Interval = CType(.SelectedValue, Double)
                mSetting.Sampling.SetIntervalTextTime(mTraceInfo, mDataAccess)

            End If

            .Enabled = True
        End With
    End Sub

End Class
End Namespace
