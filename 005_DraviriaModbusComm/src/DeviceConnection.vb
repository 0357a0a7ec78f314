Imports Jigfdt.Fdt100

''' <summary>
''' One device on a Modbus channel: it connects and disconnects through its channel and turns each
''' request PDU into a frame ([USB header] unit, PDU, CRC low, CRC high), sends it, takes the PDU out
''' of the reply and answers the device DTM with the channel's response document.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class DeviceConnection
    Private mChannel As IChannel
    Private mTraceChannel As IHITInvTraceChannel
    Private mCommunicationReference As String
    Private mDeviceSystemTag As String
    Private mSlaveAddress As String
    Private mFdtCommunicationEvents As IFdtCommunicationEvents
    Private mMessageHeaderByte As Byte()
    Private mConnectedDtmParameter As DtmParameter
    ''' <summary>Held for one exchange; the channel's trace takes it too, before the channel's own lock.</summary>
    Private mTransResourceLock As New Threading.AutoResetEvent(True)
    Private mAbortRequested As Boolean

    Friend Sub New(ByVal channel As IChannel, ByVal traceChannel As IHITInvTraceChannel)
        mChannel = channel
        mTraceChannel = traceChannel
    End Sub

    Friend ReadOnly Property CommunicationReference() As String
        Get
            Return mCommunicationReference
        End Get
    End Property

    Friend Property DeviceSystemTag() As String
        Get
            Return mDeviceSystemTag
        End Get
        Set(ByVal value As String)
            mDeviceSystemTag = value
        End Set
    End Property

    ''' <summary>Serial: "address"; TCP: "ip/port/unit"; USB: "vid/pid/serial/unit".</summary>
    Friend Property SlaveAddress() As String
        Get
            Return mSlaveAddress
        End Get
        Set(ByVal value As String)
            mSlaveAddress = value
        End Set
    End Property

    Friend Property FdtCommunicationEvents() As IFdtCommunicationEvents
        Get
            Return mFdtCommunicationEvents
        End Get
        Set(ByVal value As IFdtCommunicationEvents)
            mFdtCommunicationEvents = value
        End Set
    End Property

    Friend Property MessageHeaderByte() As Byte()
        Get
            Return mMessageHeaderByte
        End Get
        Set(ByVal value As Byte())
            mMessageHeaderByte = value
        End Set
    End Property

    Friend Property ConnectedDtmParameter() As DtmParameter
        Get
            Return mConnectedDtmParameter
        End Get
        Set(ByVal value As DtmParameter)
            mConnectedDtmParameter = value
        End Set
    End Property

    Friend ReadOnly Property TransResourceLock() As Threading.AutoResetEvent
        Get
            Return mTransResourceLock
        End Get
    End Property

    Friend Sub Connect(ByVal invokeId As String, ByVal args As Object)
        mCommunicationReference = Guid.NewGuid().ToString()
        Dim rsp As String = Nothing
        mChannel.Connect(Me, rsp)
        mFdtCommunicationEvents.OnConnectResponse(invokeId, rsp)
    End Sub

    Friend Sub Disconnect(ByVal invokeId As String, ByVal args As Object)
        Dim rsp As String = Nothing
        mChannel.Disconnect(Me, rsp, False)
        mFdtCommunicationEvents.OnDisconnectResponse(invokeId, rsp)
    End Sub

    ''' <summary>Asks that the next exchange of this connection be refused.</summary>
    Friend Sub Abort()
        mAbortRequested = True
    End Sub

    ''' <summary>One request (args is its PduData) and its answer to the device DTM.</summary>
    Friend Sub Transaction(ByVal invokeId As String, ByVal args As Object)
        Dim rsp As String = Exchange(DirectCast(args, PduData))
        mFdtCommunicationEvents.OnTransactionResponse(invokeId, rsp)
    End Sub

    ''' <summary>A private request (args is its raw bytes): a trace request goes to the channel's trace, others are sent as the channel's data request.</summary>
    Friend Sub TransactionPrivate(ByVal invokeId As String, ByVal args As Object)
        Dim rsp As String = TraceRequest(invokeId, DirectCast(args, Byte()))
        Dim data As Byte() = Nothing
        If rsp IsNot Nothing Then
            ' answered by the channel's trace
        ElseIf Not mTransResourceLock.WaitOne(3000, False) Then
            rsp = mChannel.MakeCommErrResponse(Me, CommunicationErrorArgs.BusyError)
        Else
            Try
                If mChannel.SendPrivate(Me, 2, args, rsp) AndAlso mChannel.ReceivePrivate(Me, 64UI, data, rsp) Then
                    rsp = mChannel.MakeCommResponsePrivate(Me, data)
                End If
            Catch ex As UnplugedException
                If String.IsNullOrEmpty(rsp) Then rsp = mChannel.MakeCommErrResponse(Me, CommunicationErrorArgs.ConnectionLost)
            Finally
                mTransResourceLock.Set()
            End Try
        End If
        mFdtCommunicationEvents.OnTransactionResponse(invokeId, rsp)
    End Sub

    ''' <summary>The fixed prefixes of the device DTM's private trace requests StartiTrcA, StartiTrcB, StopiTrc, GetiTrcB, ReadiTrcSt.</summary>
    Private Shared ReadOnly cTracePrefixes As String() = { _
        "486974616368692E537461727469547263412020", "486974616368692E537461727469547263422020", _
        "486974616368692E53746F706954726320202020", "486974616368692E476574695472634220202020", _
        "486974616368692E526561646954726353742020"}

    ''' <summary>
    ''' A private trace request (its prefix compared byte for byte, then its numbers, two bytes each) done by the
    ''' channel's background trace; Nothing when the frame is no trace request. The answer is the unit, 0, the data's
    ''' length (low byte first) and the data: GetiTrcB's control field, byte count and samples; ReadiTrcSt's state,
    ''' readable size, pack count and control field.
    ''' </summary>
    Private Function TraceRequest(ByVal invokeId As String, ByVal req As Byte()) As String
        Dim kind As Integer = Array.FindIndex(cTracePrefixes, Function(p) (New PduData() + p).Compare(req, 0, p.Length \ 2))
        If kind < 0 OrElse mTraceChannel Is Nothing Then Return Nothing
        Dim n As Integer = cTracePrefixes(kind).Length \ 2
        Dim arg As Func(Of Integer, UShort) = Function(i) CUShort(req(n + 2 * i) * 256 + req(n + 2 * i + 1))
        Dim ok As Boolean
        Dim answer As New PduData
        Select Case kind
            Case 0
                ok = mTraceChannel.StatTraceA(Me, invokeId, arg(0), arg(1), arg(2), CByte(arg(3)), 0)
            Case 1
                ok = mTraceChannel.StatTraceB(Me, invokeId, arg(0), arg(1), arg(2), CByte(arg(3)), 0)
            Case 2
                ok = mTraceChannel.StopTrace(Me, invokeId)
            Case 3
                Dim samples As Byte() = Nothing, len As Integer = arg(0), more, endOfTrace As Boolean
                ok = mTraceChannel.GetTraceData(Me, invokeId, samples, len, more, endOfTrace)
                answer = answer + If(endOfTrace, 4US, 0US) + CUShort(len)
                If len > 0 Then answer = answer + BitConverter.ToString(samples, 0, len).Replace("-", "")
            Case Else
                Dim state As UShort, size, packs As Integer, control As Byte
                ok = mTraceChannel.ReadTraceState(Me, invokeId, state, size, packs, control)
                answer = answer + state + CUShort(size) + CUShort(packs) + control
        End Select
        If Not ok Then Return mChannel.MakeCommErrResponse(Me, CommunicationErrorArgs.CommunicationFailed)
        Dim body As Byte() = answer.ToArray()
        Dim frame As Byte() = (New PduData() + UnitId() + CByte(0) + CByte(body.Length And &HFF) + CByte(body.Length >> 8)).ToArray()
        Return mChannel.MakeCommResponsePrivate(Me, frame.Concat(body).ToArray())
    End Function

    ''' <summary>
    ''' Connects, sends each request and disconnects; gives one response document per request, or
    ''' Nothing when the connection fails.
    ''' </summary>
    Friend Function TransactionForScan(ByVal invokeId As String, ByVal requests As PduData()) As String()
        mCommunicationReference = Guid.NewGuid().ToString()
        Dim rsp As String = Nothing
        If Not mChannel.Connect(Me, rsp) Then
            Return Nothing
        End If
        Dim results As New List(Of String)
        Try
            For Each req As PduData In requests
                results.Add(Exchange(req))
            Next
        Finally
            mChannel.Disconnect(Me, rsp, False)
        End Try
        Return results.ToArray()
    End Function

    Private Function Exchange(ByVal reqPdu As PduData) As String
        If mAbortRequested Then
            mAbortRequested = False
            Return mChannel.MakeCommErrResponse(Me, CommunicationErrorArgs.CommunicationFailed)
        End If
        If Not mTransResourceLock.WaitOne(3000, False) Then
            Return mChannel.MakeCommErrResponse(Me, CommunicationErrorArgs.BusyError)
        End If
        Dim errorResp As String = Nothing
        Try
            Dim data As Byte() = Nothing
            If Not mChannel.Send(Me, MakeFrame(reqPdu), errorResp) Then
                Return errorResp
            End If
            If Not mChannel.Receive(Me, data, errorResp) Then
                Return errorResp
            End If
            Dim respPdu As Byte() = TakePdu(data)
            If respPdu Is Nothing Then
                Return mChannel.MakeCommErrResponse(Me, CommunicationErrorArgs.ReceiveFrameInvalid, data)
            End If
            Dim rsp As String = mChannel.MakeCommResponse(Me, respPdu, reqPdu)
            If String.IsNullOrEmpty(rsp) OrElse rsp = CStr(False) Then
                Return mChannel.MakeCommErrResponse(Me, CommunicationErrorArgs.UnsupportedMessageReceivedFromDevice, respPdu)
            End If
            Return rsp
        Catch ex As UnplugedException
            If String.IsNullOrEmpty(errorResp) Then
                errorResp = mChannel.MakeCommErrResponse(Me, CommunicationErrorArgs.ConnectionLost)
            End If
            Return errorResp
        Finally
            mTransResourceLock.Set()
        End Try
    End Function

    ''' <summary>The unit is the last part of SlaveAddress.</summary>
    Private Function UnitId() As Byte
        Dim parts As String() = mSlaveAddress.Split("/"c)
        Return Byte.Parse(parts(parts.Length - 1))
    End Function

    Private Function HeaderLength() As Integer
        If mMessageHeaderByte Is Nothing Then Return 0
        Return mMessageHeaderByte.Length
    End Function

    Friend Function MakeFrame(ByVal reqPdu As PduData) As Byte()
        Dim pdu As Byte() = reqPdu.ToArray()
        Dim h As Integer = HeaderLength()
        Dim frame(h + 1 + pdu.Length + 2 - 1) As Byte
        If h > 0 Then Array.Copy(mMessageHeaderByte, frame, h)
        frame(h) = UnitId()
        Array.Copy(pdu, 0, frame, h + 1, pdu.Length)
        Dim crc As Byte() = CalcCRC(frame, h, 1 + pdu.Length)
        frame(frame.Length - 2) = crc(0)
        frame(frame.Length - 1) = crc(1)
        Return frame
    End Function

    ''' <summary>
    ''' The PDU of a reply laid out as MakeFrame's frame, or Nothing when the unit or the CRC is
    ''' wrong. The TCP channel hands back two zero bytes where the CRC would be; a USB reply comes in
    ''' a longer buffer, so its end is where the CRC first fits.
    ''' </summary>
    Friend Function TakePdu(ByVal data As Byte()) As Byte()
        Dim h As Integer = HeaderLength()
        If data Is Nothing OrElse data.Length < h + 4 OrElse data(h) <> UnitId() Then
            Return Nothing
        End If
        Dim pduLength As Integer = -1
        If mChannel.ProtocolId = CommMainImpl.ModbusTCPUuid OrElse CrcFits(data, h, data.Length - h - 2) Then
            pduLength = data.Length - h - 3
        Else
            For n As Integer = 2 To data.Length - h - 2
                If CrcFits(data, h, n) Then
                    pduLength = n - 1
                    Exit For
                End If
            Next
        End If
        If pduLength < 1 Then
            Return Nothing
        End If
        Dim pdu(pduLength - 1) As Byte
        Array.Copy(data, h + 1, pdu, 0, pduLength)
        Return pdu
    End Function

    Private Shared Function CrcFits(ByVal data As Byte(), ByVal offset As Integer, ByVal count As Integer) As Boolean
        Dim crc As Byte() = CalcCRC(data, offset, count)
        Return data(offset + count) = crc(0) AndAlso data(offset + count + 1) = crc(1)
    End Function

    ''' <summary>The Modbus CRC-16 of data(offset..offset+count-1), low byte first.</summary>
    Friend Shared Function CalcCRC(ByVal data As Byte(), ByVal offset As Integer, ByVal count As Integer) As Byte()
        Dim crc As Integer = &HFFFF
        For i As Integer = offset To offset + count - 1
            crc = crc Xor data(i)
            For bit As Integer = 0 To 7
                If (crc And 1) <> 0 Then
                    crc = (crc >> 1) Xor &HA001
                Else
                    crc >>= 1
                End If
            Next
        Next
        Return New Byte() {CByte(crc And &HFF), CByte(crc >> 8)}
    End Function
End Class
