' Runs SingleTask work items on background threads and keeps a registry of them, keyed by invoke
' id. Start gives each task the completion callback, its id, a wrapping sequence number and the
' single AutoResetEvent that every task shares, then registers the task and starts its thread. The
' event starts signalled and resets itself, so a worker that gets past its wait blocks the others
' until it sets the event again. As a result, tasks run one at a time. Cancel and Completed remove
' entries under a lock on the dictionary, and Contains searches by category rather than by key.
Imports System.Threading

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class AsyncronousProcessManager
    Private mThreadQueue As IDictionary(Of String, SingleTask) = New Dictionary(Of String, SingleTask)
    Private mThreadNumber As UInt32 = 0
    ''' <summary>
    ''' Created signalled so that the first task started can run at once; each worker sets it again
    ''' when it finishes.
    ''' </summary>
    Private mThreadLock As New AutoResetEvent(True)
    Public Sub New(ByVal parent As FdtInterfaceImpl)
        mFdtInterfaceImpl = parent
    End Sub
    Public Sub [Start](ByVal invokeId As String, ByVal task As SingleTask)

        task.CallbackDelegate = AddressOf Completed
        task.InvokeId = invokeId
        ' スレッドの作成
        mThreadNumber = CUInt(mThreadNumber + 1L)
        task.ThreadNumber = mThreadNumber
        ' The check comes after the assignment, so numbers run from 1 to 10000 and then start
        ' again at 1.
        If mThreadNumber >= 10000 Then
            mThreadNumber = 0
        End If
        ' スレッドにロックを設定
        task.RunMutex = mThreadLock
        ' スレッドキューへの追加（排他）
        SyncLock mThreadQueue
            ' Dictionary.Add throws if the invoke id is already registered, and in that case the
            ' task is never started.
            mThreadQueue.Add(invokeId, task)
        End SyncLock
        ' 起動
        task.Start()
    End Sub
    ''' <summary>
    ''' スレッドのキャンセル
    ''' </summary>
    ''' <param name="invokeId">キャンセル対象のスレッドID</param>
    ''' <remarks>該当するスレッドが無い、または動作中の場合何もしない</remarks>
    Public Sub Cancel(ByVal invokeId As String)
        Dim task As SingleTask = Nothing
        ' スレッドキューへのアクセス（排他）
        SyncLock mThreadQueue
            If mThreadQueue.TryGetValue(invokeId, task) Then
                ' キューから削除
                mThreadQueue.Remove(invokeId)
                ' キャンセル
                task.Cancel()
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' スレッド終了時のキュー操作（削除）
    ''' </summary>
    ''' <param name="invokeId">終了するスレッドID</param>
    ''' <remarks>Startで登録された callbackFunction に指定された関数からコールされる</remarks>
    Private Sub Completed(ByVal invokeId As String)
        ' キューから削除
        SyncLock mThreadQueue
            mThreadQueue.Remove(invokeId)
        End SyncLock
    End Sub
    ''' <summary>
    ''' スレッドマネージャに指定された名前のスレッドが登録されているか
    ''' </summary>
    ''' <param name="name">チェック対象の[Category]</param>
    ''' <returns>登録されている場合にはTrueを返す</returns>
    ''' <remarks>[mThreadQueue]をロックする</remarks>
    Public Function Contains(ByVal name As String) As Boolean
        Dim resutl As Boolean = False
        SyncLock mThreadQueue
            For Each task As SingleTask In mThreadQueue.Values
                If task.Category = name Then
                    resutl = True
                    Exit For
                End If
            Next
        End SyncLock
        Return resutl
    End Function
End Class
