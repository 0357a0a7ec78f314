Imports System.Globalization
Imports Jigfdt.Fdt100

''' <summary>
''' The RunStatus ActiveX page of the DTM (function 2, "run operation"), written from its callers:
''' GetActiveXGuid/GetActiveXProgId (CLSID BE2BC275-..., ProgId RunStatus), the close handlers the
''' DTM registers in Environment and RunStatusFlag, which disables the function while the page is
''' open. Online through the "Main" channel it runs the drive forward or reverse, stops and resets
''' it, sets its frequency (F001) and shows the monitors it polls: output frequency (GetFrequency
''' of d001), run status (GetRunStatus, d003) and the last trip (d081). The values read are kept in
''' the DTM's status (FrequencyMonitorValue, DrivingRunStatus, DeviceAlarm).
''' </summary>
<ComClass(RunStatus.ClassId, RunStatus.InterfaceId, RunStatus.EventsId)> _
<System.Runtime.InteropServices.ProgId("RunStatus")> _
Public Class RunStatus
    Inherits UserControl
    Implements IDtmActiveXControl

    Public Const ClassId As String = "BE2BC275-EFFC-4d07-B3ED-9E7E2610A821"
    Public Const InterfaceId As String = "3C1E6B0A-5D2F-4E61-9A7B-2F0D8C4E5A11"
    Public Const EventsId As String = "9B7D2C41-0E6A-4F3B-8C5D-1A2B3C4D5E62"

    Public Delegate Sub ActiveXControlClosingDelegate(ByVal args As ApplicationEventArgs)
    Public Delegate Sub ApplicationClosedDelegate(ByVal args As ApplicationEventArgs)

    Friend Shared ActiveXControlClosingHandler As ActiveXControlClosingDelegate
    Friend Shared ApplicationClosedHandler As ApplicationClosedDelegate

    Private mIDtm As IDtm
    Private mFdtInterfaceImpl As FdtInterfaceImpl
    Private mInvokeId As String
    Private mCommunication As DtmCommunication

    Friend WithEvents LabelFrequency As New Label With {.Name = "LabelFrequency", .Location = New Point(170, 12), .AutoSize = True}
    Friend WithEvents LabelStatus As New Label With {.Name = "LabelStatus", .Location = New Point(170, 36), .AutoSize = True}
    Friend WithEvents LabelTrip As New Label With {.Name = "LabelTrip", .Location = New Point(170, 60), .AutoSize = True}
    Friend WithEvents NumericFrequency As New NumericUpDown With {.Name = "NumericFrequency", .Location = New Point(12, 90), .Size = New Size(90, 22), .DecimalPlaces = 2, .Maximum = 400}
    Friend WithEvents ButtonSetFrequency As New Button With {.Name = "ButtonSetFrequency", .Text = "Set frequency", .Location = New Point(110, 88), .Size = New Size(110, 26)}
    Friend WithEvents ButtonForward As New Button With {.Name = "ButtonForward", .Text = "FW run", .Location = New Point(12, 124), .Size = New Size(80, 26)}
    Friend WithEvents ButtonReverse As New Button With {.Name = "ButtonReverse", .Text = "RV run", .Location = New Point(98, 124), .Size = New Size(80, 26)}
    Friend WithEvents ButtonStop As New Button With {.Name = "ButtonStop", .Text = "Stop", .Location = New Point(184, 124), .Size = New Size(80, 26)}
    Friend WithEvents ButtonReset As New Button With {.Name = "ButtonReset", .Text = "Trip reset", .Location = New Point(270, 124), .Size = New Size(80, 26)}
    Friend WithEvents ButtonClose As New Button With {.Name = "ButtonClose", .Text = "Close", .Location = New Point(270, 160), .Size = New Size(80, 26)}
    Friend WithEvents TimerStatus As New Timer With {.Interval = 500}

    Public Sub New()
        Dim captions() As String = {"Output frequency (d001)", "Run status (d003)", "Trip (d081)"}
        For i As Integer = 0 To captions.Length - 1
            Controls.Add(New Label With {.Text = captions(i), .Location = New Point(12, 12 + 24 * i), .AutoSize = True})
        Next
        Controls.AddRange(New Control() {LabelFrequency, LabelStatus, LabelTrip, NumericFrequency, ButtonSetFrequency, _
                                         ButtonForward, ButtonReverse, ButtonStop, ButtonReset, ButtonClose})
        Size = New Size(370, 200)
    End Sub

    Public Function Init(ByVal invokeId As String, ByVal functionCall As String, ByVal dtm As IDtm) As Boolean Implements IDtmActiveXControl.Init
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "RunStatus::Init")
        mIDtm = dtm
        mInvokeId = invokeId
        mFdtInterfaceImpl = DirectCast(dtm, FdtInterfaceImpl)
        For Each comm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            If comm.Tag = "Main" Then
                mCommunication = comm
            End If
        Next
        mFdtInterfaceImpl.RunStatusFlag = True
        mFdtInterfaceImpl.FunctionInfo.NotifyChanged()
        Dim index As Integer = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex("F001")
        If index >= 0 Then
            NumericFrequency.Maximum = CDec(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).MaxValue)
        End If
        RefreshStatus()
        TimerStatus.Start()
        Return True
    End Function

    ''' <summary>Reads the monitors once; False when the drive is not online or a read fails.</summary>
    Public Function RefreshStatus() As Boolean
        If mCommunication Is Nothing OrElse Not mCommunication.Online Then
            LabelStatus.Text = My.Resources.Strings.InverterNotOnline
            Return False
        End If
        Dim frequency, status, trip As Double
        If Not (mCommunication.CommandRun(BasicCommunication.Commands.GetFrequency, "d001", frequency) _
                AndAlso mCommunication.CommandRun(BasicCommunication.Commands.GetRunStatus, "d003", status) _
                AndAlso mCommunication.CommandRun(BasicCommunication.Commands.GetData, "d081", trip)) Then
            LabelStatus.Text = mCommunication.communicationError
            Return False
        End If
        mFdtInterfaceImpl.FrequencyMonitorValue = frequency
        mFdtInterfaceImpl.DrivingRunStatus = CLng(status)
        mFdtInterfaceImpl.DeviceAlarm = trip <> 0
        LabelFrequency.Text = frequency.ToString("F2", CultureInfo.CurrentCulture) & " Hz"
        LabelStatus.Text = ValueText("d003", status)
        LabelTrip.Text = If(trip = 0, "-", trip.ToString(CultureInfo.CurrentCulture))
        Return True
    End Function

    ''' <summary>The menu text of a value as the device definition names it.</summary>
    Private Function ValueText(ByVal id As String, ByVal value As Double) As String
        Dim index As Integer = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(id)
        If index >= 0 Then
            Dim param As INVInfoClass.ParamInfoTbl = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index)
            Dim i As Integer = param.GetValueIndex(CInt(value))
            If i >= 0 Then Return param.Strings(i)
        End If
        Return value.ToString(CultureInfo.CurrentCulture)
    End Function

    ''' <summary>Runs one command on the drive, then shows the new state; a refused command is reported.</summary>
    Private Sub Run(ByVal done As Boolean)
        If Not done Then
            MessageBox.Show(If(mCommunication Is Nothing, My.Resources.Strings.InverterNotOnline, mCommunication.communicationError), _
                            My.Resources.Strings.FuncMenuRunOperation, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        RefreshStatus()
    End Sub

    Private Function Online() As Boolean
        Return mCommunication IsNot Nothing AndAlso mCommunication.Online
    End Function

    Private Sub ButtonForward_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonForward.Click
        Run(Online() AndAlso mCommunication.CommandRun(BasicCommunication.Commands.DrivingRun, BasicCommunication.RunTypes.RunFW))
    End Sub

    Private Sub ButtonReverse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonReverse.Click
        Run(Online() AndAlso mCommunication.CommandRun(BasicCommunication.Commands.DrivingRun, BasicCommunication.RunTypes.RunRV))
    End Sub

    Private Sub ButtonStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonStop.Click
        Run(Online() AndAlso mCommunication.CommandRun(BasicCommunication.Commands.DrivingRun, BasicCommunication.RunTypes.RunStop))
    End Sub

    Private Sub ButtonReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonReset.Click
        Run(Online() AndAlso mCommunication.CommandRun(BasicCommunication.Commands.Reset))
    End Sub

    Private Sub ButtonSetFrequency_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSetFrequency.Click
        Dim value As Double = CDbl(NumericFrequency.Value)
        Run(Online() AndAlso mCommunication.CommandRun(BasicCommunication.Commands.SetFrequency, "F001", value))
    End Sub

    Private Sub TimerStatus_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerStatus.Tick
        If Online() AndAlso Not mCommunication.Busy Then RefreshStatus()
    End Sub

    ''' <summary>Asks the frame to close the page, which then calls PrepareToRelease.</summary>
    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        Dim args As New ApplicationEventArgs With {.InvokeId = mInvokeId, .IDtmPtr = mIDtm}
        If ActiveXControlClosingHandler IsNot Nothing Then ActiveXControlClosingHandler(args)
    End Sub

    Public Function PrepareToRelease() As Boolean Implements IDtmActiveXControl.PrepareToRelease
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "RunStatus::PrepareToRelease")
        TimerStatus.Stop()
        Dim args As New ApplicationEventArgs With {.InvokeId = mInvokeId, .IDtmPtr = mIDtm}
        If ApplicationClosedHandler IsNot Nothing Then ApplicationClosedHandler(args)
        If mFdtInterfaceImpl IsNot Nothing Then
            mFdtInterfaceImpl.RunStatusFlag = False
            mFdtInterfaceImpl.FunctionInfo.NotifyChanged()
        End If
        mIDtm = Nothing
        Return True
    End Function
End Class
