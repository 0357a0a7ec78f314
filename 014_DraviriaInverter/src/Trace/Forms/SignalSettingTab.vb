' Builds the signal-setting tab of a trace form, with one SignalSettingControl per configured
' channel and an up-down box that picks how many signals are active. On load it reads the count
' limits from the drive register named in the general trace section, or, when no register is
' named, hides the box and uses the channel count. Count changes, from the box or from a child
' control, are recounted and reported through SignalCountDelegate. UpdateSetting writes the count
' and each child's settings back into the shared setting object and records whether all succeeded.
Imports Draviria.Inverter.Trace.Messages

Namespace Trace.Forms
Public Class SignalSettingTab


#Region "Delegate"

    ''' <summary>
    ''' Handler signature for reporting the number of active signals to a listener.
    ''' </summary>
    Public Delegate Sub SignalCountEventHandler(ByVal signalNumber As Integer)
    Public Event SignalCountDelegate As SignalCountEventHandler

#End Region

#Region "Delegate Function"

    ''' <summary>
    ''' Runs when any child control reports an enable change: counts the children whose Panel is
    ''' enabled and raises SignalCountDelegate with that total.
    ''' </summary>
    Private Sub EnabledChannelHandler()
        Dim CountEnabled As Integer = 0
        For Each signalSetting As SignalSettingControl In mSignalControls
            If signalSetting.Panel.Enabled Then
                CountEnabled += 1
            End If
        Next signalSetting
        RaiseEvent SignalCountDelegate(CountEnabled)
    End Sub

#End Region

    Public Sub New()

        'この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#Region "Property"


    ''' <summary>
    ''' Holds the child controls in channel order, filled in the Load handler; its list index equals
    ''' the channel index passed to each control.
    ''' </summary>
    Private mSignalControls As New List(Of SignalSettingControl)

#End Region

    ''' <summary>
    ''' Commits the tab's values into mSetting.Signal and returns True only if every child control
    ''' also commits without failure.
    ''' </summary>
    Public Overrides Function UpdateSetting() As Boolean
        Dim ret As Boolean = False

        ' Cleared first so that a failing child leaves the setting marked invalid.
        mSetting.Signal.isValid = False

        Dim sigCount As Integer = 0

        ' With a count register the box value is the count; without one, the count is the number
        ' of children whose Panel is enabled.
        If mTraceInfo.SectGeneral.RegName_TraceCountD IsNot Nothing Then

            sigCount = Convert.ToInt32(Me.UpDownSigCount.Value)
        Else

            For Each signalSetting As SignalSettingControl In mSignalControls
                If signalSetting.Panel.Enabled Then
                    sigCount += 1
                End If
            Next signalSetting


        End If
        mSetting.Signal.SignalCount = sigCount

        ' Walks controls 0 to Maximum-1, not just the active count; with Maximum 16 that is
        ' indices 0 to 15, and the first failure stops the loop with ret False.
        For signalIndex As Integer = 0 To Convert.ToInt32(UpDownSigCount.Maximum - 1)
            If Not mSignalControls.Item(signalIndex).UpdateSetting() Then
                ret = False
                GoTo Exit_Function
            End If
        Next
        ret = True

Exit_Function:
        mSetting.Signal.isValid = ret
        Return ret
    End Function


    ''' <summary>
    ''' In register mode, enables the first N children (N is the box value) and disables the rest,
    ''' so a value of 3 enables indices 0, 1 and 2; otherwise it counts the enabled panels. Either
    ''' way it raises SignalCountDelegate.
    ''' </summary>
    Private Sub OnSigNumberUpdated()
        Dim CountEnabled As Integer = 0
        If mTraceInfo.SectGeneral.RegName_TraceCountD IsNot Nothing Then
            Dim index As Integer = 0
            CountEnabled = Convert.ToInt32(Me.UpDownSigCount.Value)
            For Each signalSetting As SignalSettingControl In mSignalControls
                If index < Me.UpDownSigCount.Value Then
                    signalSetting.Enabled = True
                Else
                    signalSetting.Enabled = False
                End If
                index += 1
            Next signalSetting

        Else

            For Each signalSetting As SignalSettingControl In mSignalControls
                If signalSetting.Panel.Enabled Then
                    CountEnabled += 1
                End If
            Next signalSetting

        End If
        RaiseEvent SignalCountDelegate(CountEnabled)
    End Sub

    ''' <summary>
    ''' Skipped in the designer. The box stays disabled if the general section is invalid or the
    ''' register limits cannot be read.
    ''' </summary>
    Private Sub SingalSettingTab_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.DesignMode Then
            Exit Sub
        End If


        Me.UpDownSigCount.Enabled = False
        If Not mTraceInfo.SectGeneral.IsValid() Then Exit Sub

        Dim chIndex As Integer

        Dim info As New INVInfoClass.ParamInfoTbl()

        Dim minSigNumber As Double = 0
        Dim maxSigNumber As Double = 0
        If mTraceInfo.SectGeneral.RegName_TraceCountD IsNot Nothing Then
            If Not mDataAccess.GetParam(mTraceInfo.SectGeneral.RegName_TraceCountD.regname, info) Then Exit Sub
            minSigNumber = info.MinValue
            ' The upper limit is the smaller of the register maximum and the channel count.
            If info.MaxValue <= mSetting.Signal.Channels.Count Then
                maxSigNumber = info.MaxValue
            Else
                maxSigNumber = mSetting.Signal.Channels.Count
            End If


            ' A previously validated count is restored; otherwise the clamped drive value is used
            ' and stored.
            If mSetting.Signal.isValid Then
                Me.UpDownSigCount.Value = mSetting.Signal.SignalCount
            Else
                ' Example: drive user value 20, min 1, upper limit 16 gives 16.
                Me.UpDownSigCount.Value = Math.Min(Math.Max(info.UserValue, info.MinValue), maxSigNumber)
                mSetting.Signal.SignalCount = Convert.ToDouble(Me.UpDownSigCount.Value)
            End If
        Else
            Me.UpDownSigCount.Visible = False
            Me.LabelSigCount.Visible = False
            maxSigNumber = mSetting.Signal.Channels.Count
            Me.UpDownSigCount.Value = maxSigNumber
        End If

        Me.UpDownSigCount.Minimum = minSigNumber
        Me.UpDownSigCount.Maximum = maxSigNumber
        Me.UpDownSigCount.Enabled = True
        chIndex = 0
        For signalIndex As Integer = 0 To mSetting.Signal.Channels.Count - 1
            Dim ctl As New SignalSettingControl(chIndex, mDataAccess, mSetting)

            mSignalControls.Add(ctl)
            Me.FlowLayoutPanelSig.Controls.Add(ctl)
            chIndex += 1

            AddHandler ctl.EnabledChannelDelegate, AddressOf EnabledChannelHandler
        Next signalIndex

        ' Applies the initial enable state once all children exist. ValueChanged is hooked only
        ' afterwards, so the Value assignments above do not trigger it before the controls are
        ' built.
        OnSigNumberUpdated()
        AddHandler Me.UpDownSigCount.ValueChanged, AddressOf UpDownSigCount_ValueChanged
    End Sub

    Private Sub UpDownSigCount_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSigNumberUpdated()
    End Sub


End Class
End Namespace
