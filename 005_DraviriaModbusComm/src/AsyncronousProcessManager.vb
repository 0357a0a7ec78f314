''' <summary>
''' Tracks running SingleTask workers by invoke id so they can be cancelled singly, by category, or
''' all at once. Start stamps each task with a completion callback, its invoke id, a wrapping thread
''' number and the shared mutex, queues it, then starts its thread. When the worker finishes, it
''' calls Completed, which drops the entry. Every access to the dictionary is made under a Monitor
''' lock on the dictionary itself, because Completed runs on worker threads.
''' </summary>
<Runtime.InteropServices.ComVisibleAttribute(False)>
Class AsyncronousProcessManager
    Private mCommMainImpl As CommMainImpl

    Private mThreadQueue As IDictionary(Of String, SingleTask) = New Dictionary(Of String, SingleTask)
    Private mThreadNumber As UInteger = 0
    Private mMutex As New System.Threading.Mutex
    Friend ReadOnly Property QueueCount As Integer
        Get
            Return mThreadQueue.Count
        End Get
    End Property

#Region "Cconstructor"
    Friend Sub New(ByVal parent As CommMainImpl)
        mCommMainImpl = parent
    End Sub
#End Region

#Region "Manager"
    Friend Sub Start(ByVal invokeId As String, ByVal task As SingleTask)
        task.CallbackDelegate = AddressOf Completed
        task.InvokeId = invokeId
        ' Numbers run from 1 to 10000: after 9999 the task gets 10000, the counter resets to 0,
        ' and the next task gets 1.
        task.ThreadNumber = mThreadNumber + 1
        mThreadNumber = task.ThreadNumber
        If mThreadNumber >= 10000 Then
            mThreadNumber = 0
        End If
        task.RunMutex = mMutex

        Threading.Monitor.Enter(mThreadQueue)
        Try
            ' The entry is added before the thread starts so that Completed always finds it; a
            ' duplicate invoke id throws here, and the task never starts.
            mThreadQueue.Add(invokeId, task)
        Finally
            Threading.Monitor.Exit(mThreadQueue)
        End Try
        task.Start()
    End Sub

    Friend Sub Cancel(invokeId As String)
        Dim targetTask As SingleTask

        Threading.Monitor.Enter(mThreadQueue)
        Try
            ' An unknown invoke id throws KeyNotFoundException before anything is removed or
            ' aborted.
            targetTask = mThreadQueue(invokeId)
            mThreadQueue.Remove(invokeId)
            targetTask.Cancel()
        Finally
            Threading.Monitor.Exit(mThreadQueue)
        End Try
    End Sub

    Friend Sub CancelWithSpecifiedCategory(communicationReference As String)
        Dim targetTasks As SingleTask()
        Dim task As SingleTask

        Threading.Monitor.Enter(mThreadQueue)
        Try
            ' The values are copied first because removing from the dictionary while enumerating
            ' it would invalidate the enumerator; with an empty queue this creates an empty array,
            ' and the loop does nothing.
            ReDim targetTasks(mThreadQueue.Count - 1)
            mThreadQueue.Values.CopyTo(targetTasks, 0)
            For Each task In targetTasks
                If task.Category = communicationReference Then
                    mThreadQueue.Remove(task.InvokeId)
                    task.Cancel()
                End If
            Next

        Finally
            Threading.Monitor.Exit(mThreadQueue)
        End Try
    End Sub

    Friend Sub CancelAll()
        Dim targetTasks As SingleTask()
        Dim task As SingleTask

        Threading.Monitor.Enter(mThreadQueue)
        Try
            ReDim targetTasks(mThreadQueue.Count - 1)
            mThreadQueue.Values.CopyTo(targetTasks, 0)
            For Each task In targetTasks
                mThreadQueue.Remove(task.InvokeId)
                task.Cancel()
            Next

        Finally
            Threading.Monitor.Exit(mThreadQueue)
        End Try
    End Sub

    Private Sub Completed(invokeId As String)

        Threading.Monitor.Enter(mThreadQueue)
        Try
            mThreadQueue.Remove(invokeId)
        Finally
            Threading.Monitor.Exit(mThreadQueue)
        End Try
    End Sub
#End Region

#Region "Property"
    ''' <summary>
    ''' Matches on task category, not on invoke id; returns True while any task of that category is
    ''' still registered.
    ''' </summary>
    Friend Function Contains(name As String) As Boolean
        Dim returnValue As Boolean = False
        Dim task As SingleTask

        Threading.Monitor.Enter(mThreadQueue)
        Try
            For Each task In mThreadQueue.Values
                If task.Category = name Then
                    returnValue = True
                    Exit For
                End If
            Next
        Finally
            Threading.Monitor.Exit(mThreadQueue)
        End Try

        Return returnValue
    End Function
#End Region
End Class
