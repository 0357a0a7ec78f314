' Holds the descriptive metadata of one parameter: its identity and status, access levels, current
' value, allowed ranges, unit and value choices, and its type and format. Each property only reads
' or writes its own private backing field, with no validation or cross-checking between them, so
' callers must keep related values consistent themselves. Values fall back to the field
' initializers until a caller assigns them. Strict, explicit and non-inferred options force every
' conversion and declaration to be written out.
Option Strict On
Option Explicit On 
Option Infer Off

''' <summary>
''' Keeping COM visibility off stops the class and its members from being exposed to COM clients.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ParameterAttribute

#Region "Property"

    ''' <summary>A.1 Parameter name．</summary>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property Descriptor() As String
        Get
            Return mDescriptor
        End Get
        Set(ByVal value As String)
            mDescriptor = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return mStatus
        End Get
        Set(ByVal value As String)
            mStatus = value
        End Set
    End Property

    ''' <summary>A.3 Read-access level．</summary>
    Public Property Read() As Integer
        Get
            Return mRead
        End Get
        Set(ByVal value As Integer)
            mRead = value
        End Set
    End Property

    Public Property Write() As Integer
        Get
            Return mWrite
        End Get
        Set(ByVal value As Integer)
            mWrite = value
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 until assigned, because the backing Decimal has no initializer.
    ''' </summary>
    Public Property UserValue() As Decimal
        Get
            Return mUserValue
        End Get
        Set(ByVal value As Decimal)
            mUserValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, so callers must assign a list before enumerating it. The setter keeps the
    ''' given list reference, so later changes to that list show through this property.
    ''' </summary>
    Public Property Ranges() As System.Collections.Generic.IList(Of RangeTbl)
        Get
            Return mRanges
        End Get
        Set(ByVal value As System.Collections.Generic.IList(Of RangeTbl))
            mRanges = value
        End Set
    End Property

    ''' <summary>dialog input parameter Unit</summary>
    Public Property Unit() As String
        Get
            Return mUnit
        End Get
        Set(ByVal value As String)
            mUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty dictionary rather than Nothing, so lookups work right away unless a
    ''' caller sets it to Nothing.
    ''' </summary>
    Public Property UnitList() As System.Collections.Generic.IDictionary(Of String, UInt32)
        Get
            Return mUnitList
        End Get
        Set(ByVal value As System.Collections.Generic.IDictionary(Of String, UInt32))
            mUnitList = value
        End Set
    End Property

    Public Property ValueType() As String
        Get
            Return mValueType
        End Get
        Set(ByVal value As String)
            mValueType = value
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 until set; nothing ties it to ValueType.
    ''' </summary>
    Public Property ByteLength() As Integer
        Get
            Return mByteLength
        End Get
        Set(ByVal value As Integer)
            mByteLength = value
        End Set
    End Property

    Public Property DisplayFormat() As String
        Get
            Return mDisplayFormat
        End Get
        Set(ByVal value As String)
            mDisplayFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Like UnitList, each instance starts with its own empty name-to-UInt32 dictionary.
    ''' </summary>
    Public Property ValueList() As System.Collections.Generic.IDictionary(Of String, UInt32)
        Get
            Return mValueList
        End Get
        Set(ByVal value As System.Collections.Generic.IDictionary(Of String, UInt32))
            mValueList = value
        End Set
    End Property

    ''' <summary> this parameter is composed by some parameters or very complex, For exsample correnlation parameters </summary>
    ''' <remarks> Requires to modify the design of the application </remarks>
    Public Property IsVariant() As Boolean
        Get
            Return mIsVariant
        End Get
        Set(ByVal value As Boolean)
            mIsVariant = value
        End Set
    End Property

#End Region

#Region "Declare Variable"
    ''' <summary>
    ''' String fields start as Nothing, not an empty string, so readers must check for Nothing.
    ''' </summary>
    Private mName As String = Nothing
    Private mDescriptor As String = Nothing
    Private mStatus As String = Nothing
    Private mRead As Integer = 0
    Private mWrite As Integer = 0

    ''' <summary>
    ''' With no initializer, this Decimal field defaults to 0.
    ''' </summary>
    Private mUserValue As Decimal
    Private mRanges As System.Collections.Generic.IList(Of RangeTbl) = Nothing
    Private mUnit As String = Nothing
    ''' <summary>
    ''' Created per instance, so two ParameterAttribute objects never share a unit dictionary unless
    ''' a caller assigns the same one to both.
    ''' </summary>
    Private mUnitList As System.Collections.Generic.IDictionary(Of String, UInt32) = New System.Collections.Generic.Dictionary(Of String, UInt32)
    Private mValueType As String = Nothing
    Private mByteLength As Integer = 0
    Private mDisplayFormat As String = Nothing
    Private mValueList As System.Collections.Generic.IDictionary(Of String, UInt32) = New System.Collections.Generic.Dictionary(Of String, UInt32)
    Private mIsVariant As Boolean = False
#End Region

    ''' <summary>
    ''' As a value type, a RangeTbl is copied on assignment. Nothing here enforces Lower &lt;=
    ''' Upper.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Structure RangeTbl
        Public Lower As Decimal
        Public Upper As Decimal
    End Structure
End Class
