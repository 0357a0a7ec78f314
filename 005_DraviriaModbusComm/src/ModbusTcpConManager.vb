Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' One Modbus TCP frame: the MBAP header fields and the PDU. The manager signals sendDoneEvent
''' once the frame went out and recvDoneEvent once the reply with the same unit and transaction id
''' came in.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class ModbusTcpFrame
    Friend transactionId As UInt16
    Friend protocolId As UInt16
    Friend followLength As UInt16
    Friend unitId As Byte
    Friend pdu As Byte()
    Friend sendDoneEvent As AutoResetEvent
    Friend recvDoneEvent As AutoResetEvent

    Friend Sub New(ByVal sendDone As AutoResetEvent, ByVal recvDone As AutoResetEvent)
        sendDoneEvent = sendDone
        recvDoneEvent = recvDone
    End Sub
End Class

''' <summary>
''' The TCP sessions of the Modbus TCP channel, one per ip/port, shared by the units (slave ids)
''' registered on it. Frames go out with a big-endian MBAP header (transaction id, protocol id,
''' length, unit); a reader thread per session hands each reply to the frame that waits for it.
''' Timeouts are in seconds, as the channel's parameters give them.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class ModbusTcpConManager
    Friend connectTimeout As Integer = 5
    Friend sendTimeout As Integer = 3
    Friend recvTimeout As Integer = 3
    Friend keepAliveEnable As Boolean = False
    Friend keepAliveInterval As Integer = 10

    Private mMaxConnection As Integer
    Private mSessions As New Dictionary(Of String, Session)

    Private Class Session
        Friend Ip As String
        Friend Port As UShort
        Friend RefCount As Integer
        Friend Client As TcpClient
        Friend Units As New List(Of Byte)
        Friend Waiting As New Dictionary(Of Integer, ModbusTcpFrame)
        Friend Received As New Dictionary(Of Integer, ModbusTcpFrame)
        Friend Connected As New ManualResetEvent(False)

        Friend ReadOnly Property IsConnected() As Boolean
            Get
                Return Client IsNot Nothing AndAlso Client.Connected
            End Get
        End Property
    End Class

    Friend Sub New(ByVal maxConnection As Integer)
        mMaxConnection = maxConnection
    End Sub

    Private Shared Function Key(ByVal ip As String, ByVal port As UShort) As String
        Return ip & "/" & port.ToString()
    End Function

    Private Shared Function FrameKey(ByVal unit As Byte, ByVal tid As UInt16) As Integer
        Return (CInt(unit) << 16) Or tid
    End Function

    Private Function Find(ByVal ip As String, ByVal port As UShort) As Session
        SyncLock mSessions
            Dim s As Session = Nothing
            mSessions.TryGetValue(Key(ip, port), s)
            Return s
        End SyncLock
    End Function

    ''' <summary>Takes (or shares) the session of ip/port; False when no more sessions are allowed.</summary>
    Friend Function EstablishConnection(ByVal ip As String, ByVal port As UShort) As Boolean
        SyncLock mSessions
            Dim s As Session = Nothing
            If Not mSessions.TryGetValue(Key(ip, port), s) Then
                If mSessions.Count >= mMaxConnection Then Return False
                s = New Session With {.Ip = ip, .Port = port}
                mSessions.Add(Key(ip, port), s)
            End If
            s.RefCount += 1
            Return True
        End SyncLock
    End Function

    ''' <summary>Gives the session back; the last user closes it.</summary>
    Friend Sub ReleaseConnection(ByVal ip As String, ByVal port As UShort)
        SyncLock mSessions
            Dim s As Session = Nothing
            If mSessions.TryGetValue(Key(ip, port), s) Then
                s.RefCount -= 1
                If s.RefCount <= 0 Then
                    CloseSession(s)
                    mSessions.Remove(Key(ip, port))
                End If
            End If
        End SyncLock
    End Sub

    Friend Sub ReleaseAllConnection()
        SyncLock mSessions
            For Each s As Session In mSessions.Values
                CloseSession(s)
            Next
            mSessions.Clear()
        End SyncLock
    End Sub

    Friend Function AddUnitID(ByVal ip As String, ByVal port As UShort, ByVal unit As Byte) As Boolean
        Dim s As Session = Find(ip, port)
        If s Is Nothing Then Return False
        SyncLock s
            If Not s.Units.Contains(unit) Then s.Units.Add(unit)
        End SyncLock
        Return True
    End Function

    Friend Function RemoveUnitID(ByVal ip As String, ByVal port As UShort, ByVal unit As Byte) As Boolean
        Dim s As Session = Find(ip, port)
        If s Is Nothing Then Return False
        SyncLock s
            Return s.Units.Remove(unit)
        End SyncLock
    End Function

    Friend Function IsConnectedUnitID(ByVal ip As String, ByVal port As UShort, ByVal unit As Byte) As Boolean
        Dim s As Session = Find(ip, port)
        If s Is Nothing Then Return False
        SyncLock s
            Return s.IsConnected AndAlso s.Units.Contains(unit)
        End SyncLock
    End Function

    ''' <summary>Connects the session within timeout ms (at once when it is connected already).</summary>
    Friend Function Connect(ByVal ip As String, ByVal port As UShort, ByVal timeout As Integer) As Boolean
        Dim handle As WaitHandle = BeginConnect(ip, port)
        If handle Is Nothing Then Return False
        Return handle.WaitOne(timeout, False)
    End Function

    ''' <summary>Starts connecting the session; the handle is signalled once it is connected.</summary>
    Friend Function BeginConnect(ByVal ip As String, ByVal port As UShort) As WaitHandle
        Dim s As Session = Find(ip, port)
        If s Is Nothing Then Return Nothing
        SyncLock s
            If s.Client Is Nothing Then
                s.Connected.Reset()
                s.Client = New TcpClient(If(ip.Contains(":"), AddressFamily.InterNetworkV6, AddressFamily.InterNetwork))
                Dim client As TcpClient = s.Client
                client.BeginConnect(ip, port, AddressOf ConnectDone, New Object() {s, client})
            End If
        End SyncLock
        Return s.Connected
    End Function

    Private Sub ConnectDone(ByVal ar As IAsyncResult)
        Dim state As Object() = DirectCast(ar.AsyncState, Object())
        Dim s As Session = DirectCast(state(0), Session)
        Dim client As TcpClient = DirectCast(state(1), TcpClient)
        Try
            client.EndConnect(ar)
            If keepAliveEnable Then
                client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, True)
            End If
            Dim reader As New Thread(AddressOf ReadLoop)
            reader.IsBackground = True
            reader.Start(New Object() {s, client})
            s.Connected.Set()
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Modbus TCP connect " & s.Ip & ": " & ex.Message)
            SyncLock s
                If s.Client Is client Then s.Client = Nothing
            End SyncLock
            client.Close()
        End Try
    End Sub

    ''' <summary>Closes the session's socket; its units stay registered.</summary>
    Friend Sub Disconnect(ByVal ip As String, ByVal port As UShort, ByVal timeout As Integer)
        Dim s As Session = Find(ip, port)
        If s IsNot Nothing Then
            SyncLock s
                CloseSession(s)
            End SyncLock
        End If
    End Sub

    Private Shared Sub CloseSession(ByVal s As Session)
        s.Connected.Reset()
        If s.Client IsNot Nothing Then
            s.Client.Close()
            s.Client = Nothing
        End If
    End Sub

    ''' <summary>Sends frame on the session of ip/port and signals its sendDoneEvent once it went out.</summary>
    Friend Sub BeginSendCommand(ByVal ip As String, ByVal port As UShort, ByVal frame As ModbusTcpFrame)
        Dim s As Session = Find(ip, port)
        If s Is Nothing OrElse Not s.IsConnected Then Exit Sub
        Dim buffer(7 + frame.pdu.Length - 1) As Byte
        buffer(0) = CByte(frame.transactionId >> 8)
        buffer(1) = CByte(frame.transactionId And &HFFUS)
        buffer(2) = CByte(frame.protocolId >> 8)
        buffer(3) = CByte(frame.protocolId And &HFFUS)
        buffer(4) = CByte(frame.followLength >> 8)
        buffer(5) = CByte(frame.followLength And &HFFUS)
        buffer(6) = frame.unitId
        Array.Copy(frame.pdu, 0, buffer, 7, frame.pdu.Length)
        Try
            SyncLock s
                s.Waiting(FrameKey(frame.unitId, frame.transactionId)) = frame
                Dim stream As NetworkStream = s.Client.GetStream()
                stream.WriteTimeout = sendTimeout * 1000
                stream.Write(buffer, 0, buffer.Length)
            End SyncLock
            frame.sendDoneEvent.Set()
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Modbus TCP send " & ip & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>The reply to the frame with this unit and transaction id, once it came in; else Nothing.</summary>
    Friend Function GetRecvFrame(ByVal ip As String, ByVal port As UShort, ByVal unit As Byte, ByVal tid As UInt16) As ModbusTcpFrame
        Dim s As Session = Find(ip, port)
        If s Is Nothing Then Return Nothing
        SyncLock s
            Dim frame As ModbusTcpFrame = Nothing
            If s.Received.TryGetValue(FrameKey(unit, tid), frame) Then
                s.Received.Remove(FrameKey(unit, tid))
            End If
            Return frame
        End SyncLock
    End Function

    Private Sub ReadLoop(ByVal arg As Object)
        Dim s As Session = DirectCast(DirectCast(arg, Object())(0), Session)
        Dim client As TcpClient = DirectCast(DirectCast(arg, Object())(1), TcpClient)
        Try
            Dim stream As NetworkStream = client.GetStream()
            Dim header(6) As Byte
            Do While ReadFully(stream, header, header.Length)
                Dim reply As New ModbusTcpFrame(Nothing, Nothing)
                reply.transactionId = CUShort((CInt(header(0)) << 8) Or header(1))
                reply.protocolId = CUShort((CInt(header(2)) << 8) Or header(3))
                reply.followLength = CUShort((CInt(header(4)) << 8) Or header(5))
                reply.unitId = header(6)
                If reply.followLength < 1 Then Exit Do
                ReDim reply.pdu(reply.followLength - 2)
                If Not ReadFully(stream, reply.pdu, reply.pdu.Length) Then Exit Do
                Dim waiting As ModbusTcpFrame = Nothing
                SyncLock s
                    Dim k As Integer = FrameKey(reply.unitId, reply.transactionId)
                    If s.Waiting.TryGetValue(k, waiting) Then
                        s.Waiting.Remove(k)
                        s.Received(k) = reply
                    End If
                End SyncLock
                If waiting IsNot Nothing Then waiting.recvDoneEvent.Set()
            Loop
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Information, 0, "Modbus TCP session " & s.Ip & " ended: " & ex.Message)
        End Try
        SyncLock s
            If s.Client Is client Then CloseSession(s)
        End SyncLock
    End Sub

    Private Shared Function ReadFully(ByVal stream As NetworkStream, ByVal buffer As Byte(), ByVal count As Integer) As Boolean
        Dim got As Integer = 0
        Do While got < count
            Dim n As Integer = stream.Read(buffer, got, count - got)
            If n <= 0 Then Return False
            got += n
        Loop
        Return True
    End Function
End Class
