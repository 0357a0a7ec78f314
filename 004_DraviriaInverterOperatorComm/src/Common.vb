' Runs one delegate on a dedicated background thread, serialized with other work through a shared
' Mutex, and holds the data that pairs a command with such a task. A caller constructs SingleTask,
' sets RunMutex, StrategyDelegate, Argument, InvokeId and an optional CallbackDelegate, and then
' calls Start. The worker waits for the mutex, runs the strategy with the invoke ID and the
' argument, then runs the callback with the invoke ID, and logs start, end or any exception to the
' shared trace. CommandInfo groups an invoke ID, the SingleTask that carries it out and the
' command strings.
Imports System.Runtime.InteropServices
''' <summary>
''' スレッド操作用クラス
''' </summary>
<ComVisible(False)> _
Public Class SingleTask
    ''' <summary>
    ''' Must be assigned before Start, because the worker waits on it first; tasks that share one
    ''' Mutex instance run one at a time.
    ''' </summary>
    Private mMutex As System.Threading.Mutex

    ''' <summary>
    ''' mutex
    ''' </summary>
    Public WriteOnly Property RunMutex() As System.Threading.Mutex
        Set(ByVal value As System.Threading.Mutex)
            mMutex = value
        End Set
    End Property
    Private mInvokeId As String
    ''' <summary>
    ''' 呼び出しID
    ''' </summary>
    Public Property InvokeId() As String
        Get
            Return mInvokeId
        End Get
        Set(ByVal value As String)
            mInvokeId = value
        End Set
    End Property
    ''' <summary>
    ''' The strategy receives the invoke ID and the argument; the callback receives only the invoke
    ''' ID, as its returnValue.
    ''' </summary>
    Public Delegate Sub strategyFunction(ByVal invokeId As String, ByVal args As Object)
    Private mStrategyDelegate As strategyFunction
    Private mCallbackDelegate As callbackFunction
    Private mArgument As Object
    Private mWorker As Threading.Thread
    Public Delegate Sub callbackFunction(ByVal returnValue As String)

#Region " mStrategyFunction "
    ''' <summary>
    ''' strategyFunciton
    ''' </summary>
    Public WriteOnly Property StrategyDelegate() As strategyFunction
        Set(ByVal value As strategyFunction)
            mStrategyDelegate = value
        End Set
    End Property
#End Region

#Region " mCallbackDelegate "
    ''' <summary>
    ''' コールバック関数
    ''' </summary>
    Public WriteOnly Property CallbackDelegate() As callbackFunction
        Set(ByVal value As callbackFunction)
            mCallbackDelegate = value
        End Set
    End Property
#End Region

#Region " Argument "
    ''' <summary>
    ''' 引数
    ''' </summary>
    Public WriteOnly Property Argument() As Object
        Set(ByVal value As Object)
            mArgument = value
        End Set
    End Property
#End Region

#Region " Category "
    ''' <summary>
    ''' Set only by the constructor, from its name argument.
    ''' </summary>
    Dim mCategory As String
    ''' <summary>
    ''' カテゴリ
    ''' </summary>
    Public ReadOnly Property Category() As String
        Get
            Return mCategory
        End Get
    End Property
#End Region

    Public Sub New(ByVal name As String)
        Me.mCategory = name

        ' The thread is created here but starts only in Start; a Thread can be started once, so
        ' each SingleTask runs its work at most one time.
        mWorker = New Threading.Thread(New Threading.ThreadStart(AddressOf WorkerThread))
        ' スレッドの名前を設定する
        mWorker.IsBackground = True
        ' The UI culture is copied now, so resource lookups inside the strategy use the culture in
        ' effect at construction, not a later change.
        mWorker.CurrentUICulture = My.Application.UICulture
        ' The name uses mThreadNumber's value at this moment; a later ThreadNumber assignment does
        ' not rename the thread.
        mWorker.Name = mThreadNumber.ToString()
    End Sub

#Region " Start(args) "
    ''' <summary>
    ''' スレッドを開始します。
    ''' </summary>
    Public Sub Start()

        mWorker.Start()

    End Sub
#End Region

#Region " Cancel(args) "
    ''' <summary>
    ''' スレッドを終了します。
    ''' </summary>
    Public Sub Cancel()
        ' Abort raises ThreadAbortException in the worker; the Catch below logs it, and Finally
        ' releases the mutex if it was held.
        mWorker.Abort()
    End Sub
#End Region

    ' スレッドが先頭から実行する関数
    Private Sub WorkerThread()
        ' The wait sits before Try so that Finally calls ReleaseMutex only after the mutex is
        ' actually owned.
        Me.mMutex.WaitOne()
        Try
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "Thread start." & mWorker.Name)

            ' If the strategy throws, the Catch logs the exception and the callback is skipped.
            mStrategyDelegate(mInvokeId, mArgument)

            ' The callback is optional and runs on the worker thread while the mutex is still
            ' held.
            If Not mCallbackDelegate Is Nothing Then
                mCallbackDelegate(mInvokeId)
            End If

            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "Thread end." & mWorker.Name)

        Catch exc As Exception
            ' Exceptions are logged and not rethrown, so the code that called Start never sees
            ' them.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, exc.Message & vbCr & exc.StackTrace)
        Finally
            ' Runs on the same thread that called WaitOne, which is required, since a Mutex can be
            ' released only by its owning thread.
            Me.mMutex.ReleaseMutex()
        End Try
    End Sub

    Private mThreadNumber As UInteger
#Region " ThreadNumber "
    ''' <summary>
    ''' スレッド番号
    ''' </summary>
    ''' <value>設定値</value>
    ''' <returns>値</returns>
    Public Property ThreadNumber() As UInteger
        Get
            Return mThreadNumber
        End Get
        Set(ByVal value As UInteger)
            mThreadNumber = value
        End Set
    End Property
#End Region
End Class
''' <summary>
''' コマンドの実行に必要な情報を保持します。
''' </summary>
<ComVisible(False)> _
Public Class CommandInfo

#Region " mInvokeId "
    Dim mInvokeId As String = Nothing
#End Region

#Region " mTransactionTask "
    ''' <summary>
    ''' The task that executes this command; it starts as Nothing until the caller assigns it.
    ''' </summary>
    Dim mTransactionTask As SingleTask = Nothing
#End Region

#Region " mCommandStrs "
    Dim mCommandStrs As String() = Nothing
#End Region

#Region " InvokeId "
    ''' <summary>
    ''' 呼び出しID
    ''' </summary>
    Friend Property InvokeId() As String
        Get
            Return mInvokeId
        End Get
        Set(ByVal value As String)
            mInvokeId = value
        End Set
    End Property
#End Region

#Region " TransactionTask "
    ''' <summary>
    ''' トランザクションを利用するシングルタスク
    ''' </summary>
    Friend Property TransactionTask() As SingleTask
        Get
            Return mTransactionTask
        End Get
        Set(ByVal value As SingleTask)
            mTransactionTask = value
        End Set
    End Property
#End Region

#Region " mCommandStrs "
    ''' <summary>
    ''' 処理コマンド
    ''' </summary>
    Friend Property CommandStrs() As String()
        Get
            Return mCommandStrs
        End Get
        Set(ByVal value As String())
            mCommandStrs = value
        End Set
    End Property
#End Region
End Class
