''' <summary>
''' Holds the outcome of one communication exchange as a plain record of ten read/write properties,
''' each stored in its own private field and returned unchanged. There is no validation, no
''' constructor logic and no link between fields, so setting Success does not touch ErrorCode or
''' CommunicationError. The ComVisible(False) attribute keeps the type out of COM type libraries
''' even if the assembly is exposed to COM.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CommunicationResult
    ''' <summary>
    ''' String fields start as Nothing rather than an empty string, so callers must check for
    ''' Nothing before using members such as Length.
    ''' </summary>
    Private mInvokeId As String
    Public Property InvokeId As String
        Get
            Return mInvokeId
        End Get
        Set(value As String)
            mInvokeId = value
        End Set
    End Property

    Private mTag As String
    Public Property Tag As String
        Get
            Return mTag
        End Get
        Set(value As String)
            mTag = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False, so a result whose Success is never assigned reads as a failure.
    ''' </summary>
    Private mSuccess As Boolean
    Public Property Success() As Boolean
        Get
            Return mSuccess
        End Get
        Set(ByVal value As Boolean)
            mSuccess = value
        End Set
    End Property

    Private mCommand As String
    Public Property Command() As String
        Get
            Return mCommand
        End Get
        Set(ByVal value As String)
            mCommand = value
        End Set
    End Property

    Private mReceiveData As String
    Public Property ReceiveData() As String
        Get
            Return mReceiveData
        End Get
        Set(ByVal value As String)
            mReceiveData = value
        End Set
    End Property

    Private mCommunicationError As String
    Public Property CommunicationError() As String
        Get
            Return mCommunicationError
        End Get
        Set(value As String)
            mCommunicationError = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to zero, so an unassigned code cannot be told apart from an explicit zero.
    ''' </summary>
    Private mErrorCode As Integer
    Public Property ErrorCode() As Integer
        Get
            Return mErrorCode
        End Get
        Set(value As Integer)
            mErrorCode = value
        End Set
    End Property

    Private mDescriptor As String
    Public Property Descriptor() As String
        Get
            Return mDescriptor
        End Get
        Set(value As String)
            mDescriptor = value
        End Set
    End Property

    Private mCommandType As String
    Public Property CommandType() As String
        Get
            Return mCommandType
        End Get
        Set(value As String)
            mCommandType = value
        End Set
    End Property

    Private mParameterID As String
    Public Property ParameterID() As String
        Get
            Return mParameterID
        End Get
        Set(value As String)
            mParameterID = value
        End Set
    End Property
End Class
