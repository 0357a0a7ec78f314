' Holds the description of one parameter as a property bag: name, descriptor, status, read and
' write values, a decimal range, unit and value-type data, byte length, display format and a
' variant flag. No property validates its input or relates to another property; each getter
' returns the stored field, and each setter replaces it. The constructor sets strings to Nothing,
' numbers to zero and both dictionaries to new empty instances.
Imports System.Runtime.InteropServices
<ComVisibleAttribute(False)> _
Public Class ParameterAttribute

    Private mName As String
    Private mDescriptor As String
    Private mStatus As String
    ''' <summary>
    ''' Read and Write are plain Integers; this class gives them no fixed set of values.
    ''' </summary>
    Private mRead As Integer
    Private mWrite As Integer

    ''' <summary>
    ''' Both bounds start at zero, so a range that was never set reads as 0 to 0, and nothing checks
    ''' that the lower bound is not above the upper one.
    ''' </summary>
    Private mLowerRange As Decimal
    Private mUpperRange As Decimal

    Private mUnit As String
    ''' <summary>
    ''' Maps a string to an unsigned code; the constructor creates it empty.
    ''' </summary>
    Private mUnitList As IDictionary(Of String, UInteger)


    Private mValueType As String
    Private mByteLength As Integer
    Private mDisplayFormat As String
    ''' <summary>
    ''' Like mUnitList, a string-to-UInteger map that starts empty.
    ''' </summary>
    Private mValueList As IDictionary(Of String, UInteger)
    Private mIsVariant As Boolean

    Public Property Name() As String
        Get
            Return mName
        End Get

        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public Property Descriptor() As String
        Get
            Return mDescriptor
        End Get
        Set(ByVal Value As String)
            mDescriptor = Value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return mStatus
        End Get

        Set(ByVal Value As String)
            mStatus = Value
        End Set
    End Property

    Public Property Read() As Integer
        Get
            Return mRead
        End Get
        Set(ByVal Value As Integer)
            mRead = Value
        End Set
    End Property

    Public Property Write() As Integer
        Get
            Return mWrite
        End Get
        Set(ByVal Value As Integer)
            mWrite = Value
        End Set
    End Property

    Public Property LowerRange() As Decimal
        Get
            Return mLowerRange
        End Get
        Set(ByVal Value As Decimal)
            mLowerRange = Value
        End Set
    End Property

    Public Property UpperRange() As Decimal
        Get
            Return mUpperRange
        End Get
        Set(ByVal Value As Decimal)
            mUpperRange = Value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return mUnit
        End Get
        Set(ByVal Value As String)
            mUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' UInt32 and UInteger are the same type, so this property matches its field exactly.
    ''' </summary>
    Public Property UnitList() As IDictionary(Of String, UInt32)
        Get
            Return mUnitList
        End Get
        Set(ByVal Value As IDictionary(Of String, UInt32))
            ' The setter replaces the whole dictionary reference, including with Nothing, which
            ' removes the empty default from the constructor.
            mUnitList = Value
        End Set
    End Property

    Public Property ValueType() As String
        Get
            Return mValueType
        End Get
        Set(ByVal Value As String)
            mValueType = Value
        End Set
    End Property

    Public Property ByteLength() As Integer
        Get
            Return mByteLength
        End Get
        Set(ByVal Value As Integer)
            mByteLength = Value
        End Set
    End Property

    Public Property DisplayFormat() As String
        Get
            Return mDisplayFormat
        End Get
        Set(ByVal Value As String)
            mDisplayFormat = Value
        End Set
    End Property

    Public Property ValueList() As IDictionary(Of String, UInt32)
        Get
            Return mValueList
        End Get
        Set(ByVal Value As IDictionary(Of String, UInt32))
            mValueList = Value
        End Set
    End Property

    Public Property IsVariant() As Boolean
        Get
            Return mIsVariant
        End Get
        Set(ByVal Value As Boolean)
            mIsVariant = Value
        End Set
    End Property

    Sub New()
        mName = Nothing
        mDescriptor = Nothing
        mStatus = Nothing
        mRead = 0
        mWrite = 0
        ' New Decimal() is zero.
        mLowerRange = New Decimal()
        mUpperRange = New Decimal()
        mUnit = Nothing
        ' The dictionaries are created here so that callers can add entries without first checking
        ' for Nothing.
        mUnitList = New Dictionary(Of String, UInt32)
        mValueType = Nothing
        mByteLength = 0
        mDisplayFormat = Nothing
        mValueList = New Dictionary(Of String, UInt32)
        mIsVariant = False
    End Sub

End Class
