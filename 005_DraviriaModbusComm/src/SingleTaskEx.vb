Imports System.Threading

''' <summary>
''' A SingleTask that can be asked to stop (AbortRequest) and that tells when it has stopped
''' (ExtStStopEvent, set by the task itself), with the state of its work.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class SingleTaskEx
    Inherits SingleTask

    Private mAbortRequestEvent As New AutoResetEvent(False)
    Private mExtStStopEvent As New ManualResetEvent(False)
    Private mTaskState As UInt16

    Friend Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend ReadOnly Property AbortRequestEvent() As AutoResetEvent
        Get
            Return mAbortRequestEvent
        End Get
    End Property

    Friend ReadOnly Property ExtStStopEvent() As ManualResetEvent
        Get
            Return mExtStStopEvent
        End Get
    End Property

    Friend ReadOnly Property TaskState() As UInt16
        Get
            SyncLock Me
                Return mTaskState
            End SyncLock
        End Get
    End Property

    Friend Sub SetTaskState(ByVal state As UInt16)
        SyncLock Me
            mTaskState = state
        End SyncLock
    End Sub

    Friend Sub AbortRequest()
        mAbortRequestEvent.Set()
    End Sub
End Class
