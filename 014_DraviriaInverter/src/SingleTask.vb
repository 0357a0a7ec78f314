Imports System.Threading
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class SingleTask
    Private mThreadLock As AutoResetEvent
    ''' <summary>ステータス利用に応じてスレッドの許可を出すロック手段</summary>
    ''' <remarks>状態（オフライン状態等）により有効になる</remarks>
    Public WriteOnly Property RunMutex() As AutoResetEvent
        Set(ByVal value As AutoResetEvent)
            ' Must be set before Start. The worker waits on it outside its Try, so a missing
            ' event is not caught there.
            mThreadLock = value
        End Set
    End Property
    ''' <summary>スレッド固有の識別子</summary>
    ''' <remarks></remarks>
    Private mInvokeId As String
    ''' <summary>スレッド固有の識別子</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>InvokeId であり Category とは異なる</remarks>
    Public Property InvokeId() As String
        Get
            Return mInvokeId
        End Get
        Set(ByVal Value As String)
            mInvokeId = Value
        End Set
    End Property
    Public Delegate Sub strategyFunction(ByVal invokeId As String, ByVal args As Object)
    ''' <summary>スレッドのキーと引数を受け取り pdnparser.DtmEvent のイベントを発生するデリゲート</summary>
    ''' <remarks></remarks>
    Private mStrategyDelegate As strategyFunction
    ''' <summary>スレッドのキーの設定</summary>
    ''' <remarks>デリゲートを設定する</remarks>
    Public WriteOnly Property StrategyDelegate() As strategyFunction
        Set(ByVal value As strategyFunction)
            mStrategyDelegate = value
        End Set
    End Property
    ''' <summary>スレッドのキーを引数とし thread を削除するデリゲート</summary>
    ''' <param name="returnValue">注 Category ではない</param>
    Public Delegate Sub callbackFunction(ByVal returnValue As String)
    ''' <summary>コールバックデリゲート定義</summary>
    Private mCallbackDelegate As callbackFunction
    ''' <summary>コールバックデリゲート設定</summary>
    ''' <remarks></remarks>
    Public WriteOnly Property CallbackDelegate() As callbackFunction
        Set(ByVal value As callbackFunction)
            mCallbackDelegate = value
        End Set
    End Property
    ''' <summary>イベントハンドラへの引数</summary>
    Private mArgument As Object
    ''' <summary>スレッド実行時引数の設定</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public WriteOnly Property Argument() As Object
        Set(ByVal value As Object)
            mArgument = value
        End Set
    End Property
    ''' <summary>スレッドの名前</summary>
    Private mCategory As String
    ''' <summary>スレッドの名前</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Category() As String
        Get
            Return mCategory
        End Get
    End Property
    ''' <summary>スレッドのID番号</summary>
    Private mThreadNumber As UInt32
    ''' <summary>スレッドのID番号</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Manabar での処理において mThreadNumber ごとの状態を識別するために利用される</remarks>
    Public Property ThreadNumber() As UInt32
        Get
            Return mThreadNumber
        End Get
        Set(ByVal Value As UInt32)
            mThreadNumber = Value
            If mWorker IsNot Nothing AndAlso mWorker.Name Is Nothing Then
                mWorker.Name = mThreadNumber.ToString()
            End If
        End Set
    End Property
    ''' <summary>キャンセル状態</summary>
    Private mAbort As Boolean
    ''' <summary>処理を実行するスレッド</summary>
    Private mWorker As Thread
    ''' <summary>スレッドの作成</summary>
    ''' <param name="name">スレッド名 Category に設定される</param>
    ''' <remarks>コンストラクタで Context が設定される。背景スレッドとして生成</remarks>
    Public Sub New(ByVal name As String)
        mCategory = name
        mWorker = New Thread(AddressOf WorkerThread)
        mWorker.IsBackground = True ' プロセス終了時にもアプリケーションにて終了
        ' The worker gets the application's UI culture, so resource strings it loads match the
        ' UI language.
        mWorker.CurrentUICulture = My.Application.UICulture
        ' The thread name is given when ThreadNumber is assigned, or at Start otherwise.
    End Sub
    Public Sub [Start]()
        ' A Thread can start only once, so calling Start a second time throws
        ' ThreadStateException.
        If mWorker.Name Is Nothing Then
            mWorker.Name = mThreadNumber.ToString()
        End If
        mWorker.Start()
    End Sub
    ''' <summary>スレッドのキャンセル</summary>
    ''' <remarks> クラス外部からの任意呼び出し</remarks> 
    Public Sub [Cancel]()
        mAbort = True
        ' A task still waiting gets the event in its turn, sees mAbort and exits without
        ' running.
    End Sub
    ''' <summary>スレッド処理</summary>
    ''' <remarks>mStrategyDelegate と mCallbackDelegate を処理する</remarks>
    Private Sub WorkerThread()
        ' Blocks until no other task holds the shared event.
        mThreadLock.WaitOne() ' オフライン時の排除用
        Try
            ' A cancelled task runs neither delegate. Cancel has already removed it from the
            ' queue.
            If mAbort = False Then
                ' 実体  
                mStrategyDelegate(mInvokeId, mArgument)
                ' スレッドデータの削除
                If mCallbackDelegate IsNot Nothing Then
                    ' Reached only if the strategy returns normally. If it throws, this
                    ' callback is skipped and the entry stays in the manager's queue.
                    mCallbackDelegate(mInvokeId)
                End If
            End If
        Catch ex As Exception
            ' Exceptions are only traced and never passed back to the caller.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
        Finally
            ' Always hands the event to the next waiting task, even after an abort or an
            ' exception.
            mThreadLock.Set()
        End Try
    End Sub
End Class
