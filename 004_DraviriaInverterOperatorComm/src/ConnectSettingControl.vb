' A COM-visible ActiveX control lets the user pick the serial port for the communication component
' that hosts it, and shows the other serial settings as fixed, disabled values. Init must run
' first: it stores the IDtm, the same object cast to CommMainImpl, and the invoke id, then fills
' the port list from the ports present on the machine. The set and cancel buttons and
' PrepareToRelease each pass the stored id and IDtm to every subscriber of a shared delegate. Each
' subscriber is started asynchronously, with a callback that ends the call. PrepareToRelease
' clears the stored references once those notifications have been started.
Option Strict On
Imports Jigfdt.Fdt100
Imports System.Runtime.InteropServices

<ComClass(ConnectSettingControl.ClassId, ConnectSettingControl.InterfaceId, ConnectSettingControl.EventsId), _
    ProgId("ConnectSettingControl")> _
Public Class ConnectSettingControl
    Implements IDtmActiveXControl

#Region "COM Interop apparatus"

    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "B0CACE14-6766-43c2-B01C-BF233CFC1783"
    Public Const InterfaceId As String = "B0699D61-6C99-44f5-BF97-408C1BF51A3A"
    Public Const EventsId As String = "7EB5BAC8-9D40-447b-80D0-7F535809DA76"

    ''' <summary>
    ''' Same object as mIDtm, cast in Init so the chosen port and the online state can be read and
    ''' written.
    ''' </summary>
    Private mFdtInterfaceImpl As CommMainImpl
    Private mIDtm As IDtm
    ''' <summary>
    ''' Passed back in every ApplicationEventArgs this control raises.
    ''' </summary>
    Private mInvokeId As String

#End Region

    Public Delegate Sub ActiveXControlClosingDelegate(ByVal args As ApplicationEventArgs)

    ''' <summary>
    ''' Shared by all instances; GetInvocationList is called on it without a check, so at least one
    ''' subscriber must be attached before either button is clicked.
    ''' </summary>
    Friend Shared ActiveXControlClosingHandler As ActiveXControlClosingDelegate

    Public Delegate Sub ApplicationClosedDelegate(ByVal args As ApplicationEventArgs)

    ''' <summary>
    ''' Read by PrepareToRelease in the same way, so it also needs a subscriber before release.
    ''' </summary>
    Friend Shared ApplicationClosedHandler As ApplicationClosedDelegate

    ''' <summary>
    ''' Required asyncronous callback method for ApplicationClosedHandler subscribers
    ''' </summary>
    ''' <param name="ar"></param>
    ''' <remarks></remarks>
    Private Shared Sub ApplicationClosedCallback(ByVal ar As IAsyncResult)
        ' AsyncState carries the delegate given to BeginInvoke, and EndInvoke completes that call
        ' and rethrows any exception the subscriber raised.
        Dim caller As ApplicationClosedDelegate = CType(ar.AsyncState, ApplicationClosedDelegate)
        caller.EndInvoke(ar)
    End Sub

    ''' <summary>
    ''' Required asyncronous callback method for ActiveXControlClosingHandler subscribers
    ''' </summary>
    ''' <param name="ar"></param>
    ''' <remarks></remarks>
    Private Shared Sub ActiveXControlClosingCallback(ByVal ar As IAsyncResult)
        Dim caller As ActiveXControlClosingDelegate = CType(ar.AsyncState, ActiveXControlClosingDelegate)
        caller.EndInvoke(ar)
    End Sub

    Private Sub SetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetBtn.Click

        Dim args As ApplicationEventArgs
        Dim comPort As Integer

        ' -1 marks an unparsed choice: AUTO maps to 0, and COM3 maps to 3 by converting the text
        ' after the first three characters.
        comPort = -1
        If Not IsNothing(ComNoCmb.Text) Then
            If ComNoCmb.Text = "AUTO" Then
                comPort = 0
            ElseIf ComNoCmb.Text.StartsWith("COM") AndAlso ComNoCmb.Text.Length > 3 Then
                comPort = CInt(ComNoCmb.Text.Substring(3))
            End If
        End If
        ' Only a parsed value is stored; otherwise an error message is shown, and the closing
        ' notification below still runs.
        If comPort >= 0 Then
            mFdtInterfaceImpl.ComNo = comPort
        Else
            MsgBox(My.Resources.Strings.COMNoError)
        End If

        args = New ApplicationEventArgs
        args.InvokeId = mInvokeId
        args.IDtmPtr = mIDtm

        ' BeginInvoke starts each subscriber separately so the click returns without waiting; the
        ' delegate itself is the state the callback uses.
        For Each d As ActiveXControlClosingDelegate In ActiveXControlClosingHandler.GetInvocationList()
            d.BeginInvoke(args, AddressOf ActiveXControlClosingCallback, d)
        Next
    End Sub

    ''' <summary>
    ''' Raises the same closing notification as SetBtn but leaves the port unchanged.
    ''' </summary>
    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Dim args As New ApplicationEventArgs
        args.InvokeId = mInvokeId
        args.IDtmPtr = mIDtm

        For Each d As ActiveXControlClosingDelegate In ActiveXControlClosingHandler.GetInvocationList()
            d.BeginInvoke(args, AddressOf ActiveXControlClosingCallback, d)
        Next
    End Sub

    Public Function Init(ByVal invokeId As String, ByVal functionCall As String, _
                       ByVal dtm As IDtm) As Boolean _
     Implements IDtmActiveXControl.Init

        SharedResource.trace.TraceEvent(System.Diagnostics.TraceEventType.Information, _
          0, "IDtmActiveXControl::Init")
        mIDtm = dtm
        ' This cast sits outside the Try, so an IDtm that is not a CommMainImpl makes Init throw
        ' instead of returning False.
        mFdtInterfaceImpl = CType(mIDtm, CommMainImpl)
        mInvokeId = invokeId
        Try
            With ComNoCmb
                .Items.Clear()
                .Items.Add("AUTO")
                .Items.AddRange(IO.Ports.SerialPort.GetPortNames)
                ' A count of 1 means only AUTO was added, so no serial ports exist and a warning
                ' icon and text are shown.
                If .Items.Count = 1 Then
                    Me.PictureBoxMark.Image = System.Drawing.SystemIcons.Exclamation.ToBitmap()
                    Me.LabelAttention.Text = My.Resources.Strings.NoAvailableCOMports
                Else
                    Me.PictureBoxMark.Image = Nothing
                    Me.LabelAttention.Text = String.Empty
                End If
                ' ComNo 0 stands for AUTO; any other value selects a name such as COM5 for 5. If
                ' that name is not in the list, nothing is selected and the next line falls back
                ' to index 0, which is AUTO.
                If mFdtInterfaceImpl.ComNo.Equals(0) Then
                    .SelectedItem = "AUTO"
                Else
                    .SelectedItem = "COM" & mFdtInterfaceImpl.ComNo
                End If
                If .SelectedIndex < 0 And .Items.Count > 0 Then .SelectedIndex = 0
                ' The port cannot be changed while online.
                If mFdtInterfaceImpl.Online Then
                    .Enabled = False
                Else
                    .Enabled = True
                End If
            End With
            ' Speed, parity and stop bits each offer one fixed value and are disabled; flow
            ' control is hidden.
            With SpeedCmb
                .Items.Clear()
                .Items.Add("4800")
                .SelectedIndex = 0
                .Enabled = False
            End With
            With ParityCmb
                .Items.Clear()
                .Items.Add("2")
                .SelectedIndex = 0
                .Enabled = False
            End With
            With StopCmb
                .Items.Clear()
                .Items.Add("1")
                .SelectedIndex = 0
                .Enabled = False
            End With
            With FlowControlCmb
                .Items.Clear()
                .Items.Add("")
                .Enabled = False
                .SelectedIndex = 0
                .Visible = False
            End With
        Catch ex As System.Exception
            SharedResource.trace.TraceEvent(System.Diagnostics.TraceEventType.Error, 0, ex.Message & _
                           vbCr & ex.StackTrace)
            ' On failure the id and IDtm are cleared and False is returned, but mFdtInterfaceImpl
            ' stays set.
            mIDtm = Nothing
            mInvokeId = Nothing
            Return False
        End Try

        Return True

    End Function 'Init

    Public Function PrepareToRelease() As Boolean _
        Implements IDtmActiveXControl.PrepareToRelease

        SharedResource.trace.TraceEvent(System.Diagnostics.TraceEventType.Information, _
          0, "IDtmActiveXControl::PrepareToRelease")

        Dim args As New ApplicationEventArgs
        args.InvokeId = mInvokeId
        args.IDtmPtr = mIDtm

        Dim iar_ApplicationClosed As IAsyncResult
        ' Subscribers are not awaited, so they may still run after the fields below are cleared;
        ' args keeps its own references to both.
        For Each d As ApplicationClosedDelegate In ApplicationClosedHandler.GetInvocationList()
            iar_ApplicationClosed = d.BeginInvoke(args, AddressOf ApplicationClosedCallback, d)
        Next
        mIDtm = Nothing
        mInvokeId = Nothing

        Return True

    End Function 'PrepareToRelease
End Class
