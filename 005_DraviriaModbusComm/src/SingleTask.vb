' Wraps one background thread that runs a strategy delegate with an invoke id and an argument,
' then calls an optional callback with the same invoke id. The manager sets the delegates, invoke
' id, thread number and mutex before calling Start, and Cancel aborts the thread. Exceptions in
' the worker are logged through SharedResource.TraceEvent rather than propagated.
Imports System
Imports System.Threading
Imports System.ComponentModel
Imports System.Diagnostics

''' <summary>
''' Class wrapping the thread class.
''' </summary>
<Runtime.InteropServices.ComVisibleAttribute(False)>
Class SingleTask
    ''' <summary>
    ''' Despite the parameter name, WorkerThread passes the invoke id here.
    ''' </summary>
    Public Delegate Sub callbackFunction(returnValue As String)
    Public Delegate Sub strategyFunction(invokeId As String, args As Object)

#Region "Variables"
    Private mMutex As Threading.Mutex

    Private mInvokeId As String
    Private mArgument As Object

    Private mStrategyDelegate As strategyFunction
    Private mCallbackDelegate As callbackFunction

    Private mWorker As Thread
    Private mCategory As String

    Private mThreadNumber As UInteger
    Private mAbort As Boolean = False
#End Region

#Region "Property"
    Friend WriteOnly Property RunMutex As Threading.Mutex
        Set(value As Threading.Mutex)
            mMutex = value
        End Set
    End Property

    Friend Property InvokeId As String
        Set(value As String)
            mInvokeId = value
        End Set
        Get
            Return mInvokeId
        End Get
    End Property

    Friend WriteOnly Property StrategyDelegate As strategyFunction
        Set(value As strategyFunction)
            mStrategyDelegate = value
        End Set
    End Property

    Friend WriteOnly Property CallbackDelegate As callbackFunction
        Set(value As callbackFunction)
            mCallbackDelegate = value
        End Set
    End Property

    Friend WriteOnly Property Argument As Object
        Set(value As Object)
            mArgument = value
        End Set
    End Property


    Friend ReadOnly Property Category As String
        Get
            Return mCategory
        End Get
    End Property

    Friend Property ThreadNumber As UInteger
        Set(value As UInteger)
            mThreadNumber = value
        End Set
        Get
            Return mThreadNumber
        End Get
    End Property
#End Region

#Region "Constructor"
    Friend Sub New(ByVal name As String)
        mCategory = name
        'Threadクラスを作成する
        'コンストラクタにThreadStartデリゲートを指定する
        mWorker = New Thread(New ThreadStart(AddressOf WorkerThread))

        'BackgroundプロパティをTrueにして、.NET Frameworkによって
        'スレッドが終了されるようにする
        mWorker.IsBackground = True

        ' The worker inherits the application's UI culture as it stood when the task was
        ' constructed.
        mWorker.CurrentUICulture = My.Application.UICulture
    End Sub

    Friend Sub Start()
        ' A thread can be started only once. A second Start throws ThreadStateException.
        ' The name is applied here so that it carries the assigned ThreadNumber.
        If mWorker.Name Is Nothing Then
            mWorker.Name = mThreadNumber.ToString
        End If
        mWorker.Start()
    End Sub

    Friend Sub Cancel()
        ' Thread.Abort raises ThreadAbortException inside WorkerThread, so the callback is
        ' skipped; each manager cancel method removes the entry itself before calling this.
        mWorker.Abort()
    End Sub
#End Region

#Region "Worker"
    Private Sub WorkerThread()
        Try
            SharedResource.TraceEvent(TraceEventType.Verbose, 0, "Thread start." & mWorker.Name)

            ' StrategyDelegate has to be set before Start; if it is Nothing, the resulting
            ' NullReferenceException is caught and logged below.
            mStrategyDelegate.Invoke(mInvokeId, mArgument)

            ' The callback runs only after the strategy returns normally, so when the strategy
            ' throws, the invoke id is not reported and the entry stays queued until a cancel
            ' removes it.
            If Not mCallbackDelegate Is Nothing Then
                mCallbackDelegate.Invoke(mInvokeId)
            End If
            SharedResource.TraceEvent(TraceEventType.Verbose, 0, "Thread end." & mWorker.Name)
        Catch ex As System.Exception
            ' A ThreadAbortException from Cancel is logged here too, and the runtime rethrows it
            ' at the end of the Catch, which ends the thread.
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
        Finally
        End Try
    End Sub
#End Region

End Class
