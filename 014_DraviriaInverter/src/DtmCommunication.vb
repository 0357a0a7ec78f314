Imports System.Threading
Imports System.Globalization

''' <summary>
''' One communication channel of the DTM to its parent communication DTM. It picks the frame
''' builder for the protocol (ModbusTCPCommunication for Modbus TCP, ModbusUSBCommunication for Modbus
''' USB, ModbusSerialCommunication for the Modbus RTU links) and turns the DTM's commands into queued transactions: CommandRun waits
''' for the reply and converts register data with the device definition (INVInfoClass).
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class DtmCommunication
    Implements IDisposable

    ''' <summary>Receives the decoded reply of one transaction.</summary>
    Public Delegate Sub callbackFunction(ByVal result As CommunicationResult)

    Private Const ModbusTcpProtocolId As String = "59629a41-285f-11db-a98b-0800200c9a66"
    Private Const ModbusUsbProtocolId As String = "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2"
    Private Const DefaultTimeout As Integer = 6000

    Private mFdtInterfaceImpl As FdtInterfaceImpl
    Private mCommunication As BasicCommunication
    Private mSchemaPath As String
    Private mResponses As New Dictionary(Of String, CommunicationResult)
    Private mPending As Integer
    Private mInvSafetyWaitState As New ManualResetEvent(False)

    Public Sub New(ByVal parent As FdtInterfaceImpl, ByVal communication As Jigfdt.Fdt100.IFdtCommunication, ByVal protocolId As String, ByVal cpInvInfo As INVInfoClass)
        mFdtInterfaceImpl = parent
        If String.Equals(protocolId, ModbusTcpProtocolId, StringComparison.OrdinalIgnoreCase) Then
            mCommunication = New ModbusTCPCommunication(parent, communication, protocolId, cpInvInfo)
        ElseIf String.Equals(protocolId, ModbusUsbProtocolId, StringComparison.OrdinalIgnoreCase) Then
            mCommunication = New ModbusUSBCommunication(parent, communication, protocolId, cpInvInfo)
        Else
            mCommunication = New ModbusSerialCommunication(parent, communication, protocolId, cpInvInfo)
        End If
    End Sub

#Region "Properties"
    Public Property Tag() As String
        Get
            Return mCommunication.Tag
        End Get
        Set(ByVal value As String)
            mCommunication.Tag = value
        End Set
    End Property

    Public Property Address() As String
        Get
            Return mCommunication.Address
        End Get
        Set(ByVal value As String)
            mCommunication.Address = value
        End Set
    End Property

    Public Property CommunicationReference() As String
        Get
            Return mCommunication.CommunicationReference
        End Get
        Set(ByVal value As String)
            mCommunication.CommunicationReference = value
        End Set
    End Property

    Public Property Online() As Boolean
        Get
            Return mCommunication.Online
        End Get
        Set(ByVal value As Boolean)
            mCommunication.Online = value
        End Set
    End Property

    Friend Property SchemaPath() As String
        Get
            Return mSchemaPath
        End Get
        Set(ByVal value As String)
            mSchemaPath = value
            mCommunication.SchemaPath = value
        End Set
    End Property

    ''' <summary>True until the channel has connected once.</summary>
    Public Property ConnectError() As Boolean

    ''' <summary>Byte order of the drive's multi-register values.</summary>
    Public Property EndianFlag() As Boolean

    ''' <summary>Error text of the last failed transaction.</summary>
    Public Property communicationError() As String

    ''' <summary>State of the ActiveX page using the channel (98, 99: closing).</summary>
    Public Property StatusNumber() As Integer

    Public ReadOnly Property DownUPDataSize() As Short
        Get
            Return mCommunication.DownUPDataSize
        End Get
    End Property

    Public ReadOnly Property TransmittingInvokeId() As String
        Get
            Return mCommunication.TransmittingInvokeId
        End Get
    End Property

    ''' <summary>True while a transaction of this channel waits for its reply.</summary>
    Public ReadOnly Property Busy() As Boolean
        Get
            Return mPending > 0
        End Get
    End Property

    ''' <summary>Set once the channel is online and free for the safety transactions.</summary>
    Public ReadOnly Property InvSafetyWaitState() As WaitHandle
        Get
            Return mInvSafetyWaitState
        End Get
    End Property
#End Region

#Region "Connection"
    Public Function Connect(ByVal callBack As Jigfdt.Fdt100.IFdtCommunicationEvents, ByVal invokeId As String, ByVal systemtag As String) As Boolean
        mInvSafetyWaitState.Reset()
        Return mCommunication.Connect(callBack, invokeId, systemtag)
    End Function

    Public Function Disconnect(ByVal invokeId As String) As Boolean
        Return mCommunication.Disconnect(invokeId)
    End Function

    Public Function DecodeConnectResponce(ByVal response As String, ByRef comError As CommunicationResult) As Boolean
        Dim ok As Boolean = mCommunication.DecodeConnectResponce(response, comError)
        If ok Then
            ConnectError = False
            mInvSafetyWaitState.Set()
        End If
        Return ok
    End Function

    Public Function DecodeDisconnectResponce(ByVal response As String, ByRef comError As CommunicationResult) As Boolean
        mInvSafetyWaitState.Reset()
        Return mCommunication.DecodeDisconnectResponce(response, comError)
    End Function

    Public Sub DecodeTransactionResponce(ByVal invokeId As String, ByVal response As String)
        mCommunication.DecodeTransactionResponce(invokeId, response)
    End Sub
#End Region

#Region "Transactions"
    ''' <summary>Queues one command; the reply is fetched with CommandResponseWait. Returns the invoke id.</summary>
    Public Function TransactionRequest(ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, _
                                       Optional ByVal dataText2 As String = "0", Optional ByVal dataText3 As String = "0", _
                                       Optional ByVal dataText4 As String = "0") As String
        Dim invokeId As String = Guid.NewGuid().ToString()
        Interlocked.Increment(mPending)
        Try
            mCommunication.TransactionRequest(invokeId, cmdText, dataId, dataText, dataText2, dataText3, dataText4, AddressOf OnTransactionResult)
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            Dim denied As New CommunicationResult
            denied.InvokeId = invokeId
            denied.CommunicationError = "Request denied."
            OnTransactionResult(denied)
        End Try
        Return invokeId
    End Function

    Private Sub OnTransactionResult(ByVal result As CommunicationResult)
        SyncLock mResponses
            mResponses(result.InvokeId) = result
            Monitor.PulseAll(mResponses)
        End SyncLock
        Interlocked.Decrement(mPending)
    End Sub

    ''' <summary>Waits for the reply of invokeId; Nothing when none came within the timeout.</summary>
    Public Function CommandResponseWait(ByVal invokeId As String, ByVal millisecondsTimeout As Integer) As CommunicationResult
        Dim limit As DateTime = DateTime.Now.AddMilliseconds(millisecondsTimeout)
        Do
            SyncLock mResponses
                If mResponses.ContainsKey(invokeId) Then
                    Dim result As CommunicationResult = mResponses(invokeId)
                    mResponses.Remove(invokeId)
                    If Not result.Success Then communicationError = result.CommunicationError
                    Return result
                End If
                Monitor.Wait(mResponses, 10)
            End SyncLock
            ' Replies may come through this thread's message loop.
            If Not Thread.CurrentThread.IsBackground Then Application.DoEvents()
        Loop While DateTime.Now < limit
        mCommunication.TransactionCancel(invokeId)
        communicationError = "Timeout"
        Return Nothing
    End Function

    Private Function Run(ByVal cmd As Integer, ByVal dataId As String, ByVal data As String, _
                         Optional ByVal data2 As String = "0", Optional ByVal data3 As String = "0", Optional ByVal data4 As String = "0") As CommunicationResult
        If Not Online Then
            communicationError = "Offline"
            Return Nothing
        End If
        Dim rid As String = TransactionRequest(cmd.ToString(CultureInfo.InvariantCulture), dataId, data, data2, data3, data4)
        Return CommandResponseWait(rid, DefaultTimeout)
    End Function

    ''' <summary>A command without data: Reset (3), Eeprom (4) ...</summary>
    Public Function CommandRun(ByVal cmd As Integer) As Boolean
        Dim result As CommunicationResult = Run(cmd, Nothing, "0")
        Return result IsNot Nothing AndAlso result.Success
    End Function

    ''' <summary>A command with one value: DrivingRun (5) with a RunTypes value ...</summary>
    Public Function CommandRun(ByVal cmd As Integer, ByVal data As Integer) As Boolean
        Dim result As CommunicationResult = Run(cmd, Nothing, data.ToString(CultureInfo.InvariantCulture))
        Return result IsNot Nothing AndAlso result.Success
    End Function

    ''' <summary>
    ''' Reads (GetData 2, GetFrequency 12 ...) or writes (SetData 1, SetFrequency 13) the parameter
    ''' id. A read converts the register text into value with the parameter's size and scale.
    ''' </summary>
    Public Function CommandRun(ByVal cmd As Integer, ByVal id As String, ByRef value As Double) As Boolean
        Dim result As CommunicationResult = Run(cmd, id, value.ToString(CultureInfo.CurrentCulture))
        If result Is Nothing OrElse Not result.Success Then Return False
        If cmd = BasicCommunication.Commands.SetData OrElse cmd = BasicCommunication.Commands.SetFrequency Then Return True
        Dim regNo As UShort
        Dim size As Byte
        If String.IsNullOrEmpty(result.ReceiveData) Then Return False
        If Not mFdtInterfaceImpl.InvInfoCls.GetIDToReg(id, regNo, size) Then
            ' A coil: one character per bit.
            value = Val(result.ReceiveData.Substring(0, 1))
            Return True
        End If
        Return mFdtInterfaceImpl.InvInfoCls.ChangeReadData(id, result.ReceiveData, size, value, EndianFlag)
    End Function

    ''' <summary>FDT ImmRead / ImmWrite of a parameter.</summary>
    Public Function CommandRun(ByVal cmd As Jigfdt.Fdt100.enumCommandType, ByVal id As String, ByRef value As Double) As Boolean
        Dim code As Integer = If(cmd = Jigfdt.Fdt100.enumCommandType.ImmWrite, BasicCommunication.Commands.SetData, BasicCommunication.Commands.GetData)
        Return CommandRun(code, id, value)
    End Function

    Public Function CommandRun(ByVal cmd As DtmCommandRunType, ByVal id As String, ByRef value As Double) As Boolean
        Return CommandRun(CInt(cmd), id, value)
    End Function

    ''' <summary>Reads one parameter for an upload; the result carries the converted value in value.</summary>
    Public Function ReadParamForUpload(ByVal id As String, ByRef value As Double, ByVal fastAccess As Boolean) As CommunicationResult
        Dim result As CommunicationResult = Run(BasicCommunication.Commands.GetData, id, "0")
        If result IsNot Nothing AndAlso result.Success Then
            Dim regNo As UShort
            Dim size As Byte
            If mFdtInterfaceImpl.InvInfoCls.GetIDToReg(id, regNo, size) Then
                result.Success = mFdtInterfaceImpl.InvInfoCls.ChangeReadData(id, result.ReceiveData, size, value, EndianFlag)
            Else
                value = Val(result.ReceiveData.Substring(0, 1))
            End If
        End If
        Return result
    End Function

    ''' <summary>Writes one parameter for a download.</summary>
    Public Function WriteParamForDownload(ByVal id As String, ByVal value As Double, ByVal fastAccess As Boolean) As CommunicationResult
        Return Run(BasicCommunication.Commands.SetData, id, value.ToString(CultureInfo.CurrentCulture))
    End Function

    ''' <summary>The whole parameter image at once; Nothing when the link has no such command.</summary>
    Public Function ReadAllEeprom() As Byte()
        Dim result As CommunicationResult = Run(BasicCommunication.Commands.GetEepromData, Nothing, "0")
        If result Is Nothing OrElse Not result.Success OrElse String.IsNullOrEmpty(result.ReceiveData) Then Return Nothing
        Dim bytes(result.ReceiveData.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            bytes(i) = Convert.ToByte(result.ReceiveData.Substring(i * 2, 2), 16)
        Next
        Return bytes
    End Function

    ''' <summary>Writes the whole image; returns the number of bytes written (0 on failure).</summary>
    Public Function WriteAllEeprom(ByVal data As Byte()) As Integer
        Dim result As CommunicationResult = Run(BasicCommunication.Commands.SetEepromData, Nothing, ByteToHexStr(data))
        Return If(result IsNot Nothing AndAlso result.Success, data.Length, 0)
    End Function

    ''' <summary>
    ''' Drive program commands (&amp;H103 to &amp;H10C, BasicCommunication.EzSQCommands). data1 to
    ''' data3 go out as the request's data; a ByRef argument gets the value of the reply.
    ''' </summary>
    Public Function EzSQCommandRun(ByVal cmd As Integer, Optional ByRef data1 As Object = 0, Optional ByRef data2 As Object = 0, Optional ByRef data3 As Object = 0) As Boolean
        Dim result As CommunicationResult = Run(cmd, Nothing, CStr(data1), CStr(data2), CStr(data3))
        If result Is Nothing OrElse Not result.Success Then Return False
        Select Case cmd
            Case BasicCommunication.EzSQCommands.DownLoadReq
                data2 = Val(result.ReceiveData)
            Case BasicCommunication.EzSQCommands.UpLoadReady
                ' The frame count comes as hex text (eight digits).
                data2 = Convert.ToInt32(result.ReceiveData, 16)
            Case BasicCommunication.EzSQCommands.UpLoadReq
                ' The frame's program data as hex text, as UploadProgramThread reads it.
                data2 = result.ReceiveData
            Case BasicCommunication.EzSQCommands.SetPassword
                data3 = CShort(Val(result.ReceiveData))
        End Select
        Return True
    End Function

    Public Function InvTraceCommandStartTraceA(ByVal unitSize As UInt16, ByVal bufferSize As UInt16, ByVal packSize As UInt16, ByVal mode As Byte, ByVal start As Byte, ByRef traceCount As UInt16) As Boolean
        Dim result As CommunicationResult = Run(BasicCommunication.InvTraceCommands.StartiTrcA, Nothing, unitSize.ToString(), bufferSize.ToString(), packSize.ToString(), mode.ToString())
        If result Is Nothing OrElse Not result.Success Then Return False
        traceCount = CUShort(Val(result.ReceiveData))
        Return True
    End Function

    Public Function InvTraceCommandStartTraceB(ByVal unitSize As UInt16, ByVal bufferSize As UInt16, ByVal packSize As UInt16, ByVal mode As Byte, ByVal start As Byte, ByRef evtype As UInt16) As Boolean
        Dim result As CommunicationResult = Run(BasicCommunication.InvTraceCommands.StartiTrcB, Nothing, unitSize.ToString(), bufferSize.ToString(), packSize.ToString(), mode.ToString())
        If result Is Nothing OrElse Not result.Success Then Return False
        evtype = CUShort(Val(result.ReceiveData))
        Return True
    End Function

    Public Function InvTraceCommandStopTrace(ByVal traceCount As UInt16) As Boolean
        Dim result As CommunicationResult = Run(BasicCommunication.InvTraceCommands.StopiTrc, Nothing, traceCount.ToString())
        Return result IsNot Nothing AndAlso result.Success
    End Function

    ''' <summary>Reads readSize bytes of trace data into data; ctrlField and readNum get the reply's control values.</summary>
    Public Function InvTraceCommandGetTraceData(ByVal readSize As UInt16, ByRef ctrlField As UInt16, ByRef readNum As UInt16, ByRef data As Byte()) As Boolean
        Dim result As CommunicationResult = Run(BasicCommunication.InvTraceCommands.GetiTrcB, Nothing, readSize.ToString())
        If result Is Nothing OrElse Not result.Success OrElse String.IsNullOrEmpty(result.ReceiveData) Then Return False
        Dim bytes(result.ReceiveData.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            bytes(i) = Convert.ToByte(result.ReceiveData.Substring(i * 2, 2), 16)
        Next
        If bytes.Length < 4 Then Return False
        ctrlField = CUShort(bytes(0) * 256 + bytes(1))
        readNum = CUShort(bytes(2) * 256 + bytes(3))
        data = New Byte(bytes.Length - 5) {}
        Array.Copy(bytes, 4, data, 0, data.Length)
        Return True
    End Function
#End Region

    Public Sub commTraceEvent(ByVal eventType As TraceEventType, ByVal id As Integer, ByVal message As String)
        SharedResource.trace.TraceEvent(eventType, id, message)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Online Then Online = False
        mInvSafetyWaitState.Close()
    End Sub
End Class

''' <summary>The two parameter transfers of the online parameter view (codes of BasicCommunication.Commands).</summary>
Public Enum DtmCommandRunType As Short
    WriteCommand = 1
    ReadCommand = 2
End Enum

''' <summary>Commands without data that the auto-tuning wizard runs (codes of BasicCommunication.Commands).</summary>
Friend NotInheritable Class CommandConst
    Public Const STATE_RESET As Integer = BasicCommunication.Commands.Reset
    Public Const WRITEPARAMETER_PERMANENT As Integer = BasicCommunication.Commands.Eeprom
End Class
