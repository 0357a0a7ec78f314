''' <summary>
''' A queued transaction of ModbusSerialCommunication / ModbusTCPCommunication: the command code
''' and its data as text, the callback for the decoded reply and when it was queued.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class TransactionRequestInfo
    Public invokeId As String
    Public command As String
    Public dataId As String
    Public data As String
    Public data2 As String
    Public data3 As String
    Public data4 As String
    Public data5 As String
    Public callBack As DtmCommunication.callbackFunction
    Public timeStamp As DateTime
End Class
