Imports System.Threading

''' <summary>What a channel's trace thread is started with: its task, the device connection and the trace settings.</summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class InvTraceArguments
    Friend UnitSize As Integer
    Friend BuffSize As Integer
    Friend PackSize As Integer
    Friend TraceMode As Byte
    Friend DispMode As Byte
    ''' <summary>0: samples (StatTraceA), 1: packs (StatTraceB).</summary>
    Friend ReadMode As Integer
    Friend RetryCountMax As Integer
    Friend TaskObj As SingleTaskEx
    Friend Conn As DeviceConnection
    Friend TransResourceLock As AutoResetEvent

    Friend Sub New(ByVal task As SingleTaskEx, ByVal conn As DeviceConnection, ByVal transResourceLock As AutoResetEvent)
        TaskObj = task
        Me.Conn = conn
        Me.TransResourceLock = transResourceLock
    End Sub
End Class
