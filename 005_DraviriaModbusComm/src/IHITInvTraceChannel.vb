''' <summary>
''' The background trace of a channel (inverter trace data read in packs). Written from the three
''' channels that implement it.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Interface IHITInvTraceChannel
    ReadOnly Property UnitSize As Integer
    ReadOnly Property BuffSize As Integer
    ReadOnly Property PackSize As Integer
    ReadOnly Property TraceMode As Byte
    ReadOnly Property DispMode As Byte
    ReadOnly Property RetryCountMax As Integer
    Function GetTraceData(ByVal conn As DeviceConnection, ByVal InvokeId As String, ByRef traceData As Byte(), ByRef len As Integer, ByRef moreData As Boolean, ByRef endOfTrace As Boolean) As Boolean
    Function GetTracePackData(ByVal conn As DeviceConnection, ByVal InvokeId As String, ByRef traceData As Byte(), ByRef len As Integer, ByRef moreData As Boolean) As Boolean
    Function StatTraceA(ByVal conn As DeviceConnection, ByVal InvokeId As String, ByVal unitSize As UInt16, ByVal buffSize As UInt16, ByVal packSize As UInt16, ByVal traceMode As Byte, ByVal dispMode As Byte) As Boolean
    Function StatTraceB(ByVal conn As DeviceConnection, ByVal InvokeId As String, ByVal unitSize As UInt16, ByVal buffSize As UInt16, ByVal packSize As UInt16, ByVal traceMode As Byte, ByVal dispMode As Byte) As Boolean
    Function StopTrace(ByVal conn As DeviceConnection, ByVal InvokeId As String) As Boolean
    Function ReadTraceState(ByVal conn As DeviceConnection, ByVal InvokeId As String, ByRef state As UInt16, ByRef readableTraceSize As Integer, ByRef readablePackCount As Integer, ByRef controlField As Byte) As Boolean
End Interface
