''' <summary>
''' What DeviceConnection and the settings controls need of a Modbus channel (serial, TCP, USB).
''' Written from the three channels that implement it.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Interface IChannel
    ReadOnly Property ProtocolId As String
    ReadOnly Property LinkedDtmList As IDictionary(Of String, DeviceConnection)
    Sub Init()
    Function Open() As Boolean
    Function Close() As Boolean
    Function Connect(ByVal conn As DeviceConnection, ByRef response As String) As Boolean
    Function Disconnect(ByVal conn As DeviceConnection, ByRef response As String, ByVal resetFlag As Boolean) As Boolean
    ''' <summary>Sends one frame: [USB header] unit, PDU, CRC low, CRC high.</summary>
    Function Send(ByVal conn As DeviceConnection, ByVal data As Byte(), ByRef errorResp As String) As Boolean
    ''' <summary>Receives one reply frame laid out as Send's frame.</summary>
    Function Receive(ByVal conn As DeviceConnection, ByRef data As Byte(), ByRef errorResp As String) As Boolean
    Function SendPrivate(ByVal conn As DeviceConnection, ByVal type As Integer, ByVal data As Object, ByRef errorResp As String) As Boolean
    Function ReceivePrivate(ByVal conn As DeviceConnection, ByVal size As UInteger, ByRef data As Byte(), ByRef errorResp As String) As Boolean
    Function ReceivePrivateForBackground(ByVal conn As DeviceConnection, ByVal size As UInteger, ByRef data As Byte(), ByRef errorResp As String) As Boolean
    Function MakeCommResponse(ByVal conn As DeviceConnection, ByVal respPdu As Byte(), ByVal reqPdu As PduData) As String
    Function MakeCommResponsePrivate(ByVal conn As DeviceConnection, ByVal respData As Byte()) As String
    Function MakeCommErrResponse(ByVal conn As DeviceConnection, ByVal type As Integer, Optional ByVal data As Byte() = Nothing) As String
    Sub ReadChildAddress(ByVal systemTag As String)
    Sub WriteChildAddress(ByVal systemTag As String, ByVal fieldbusFrame As String)
End Interface
