' Two unrelated classes are defined here. FunctionRunning keeps an invoke id and a function id,
' always agrees to close, and on Dispose raises the handler it was built with.
' OnlineParameterAttribute is a plain holder of one parameter's description: identity, types,
' access values, label, unit, numeric range and a map from text to unsigned codes. Neither class
' validates or converts what it stores.
Imports System
Imports System.Collections.Generic
Imports Draviria.DeviceSchema.Base
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Public Class FunctionRunning
    Implements IItgApplication, IDisposable

    'private members.
    Private msInvokeId As String
    Private mnFunctionId As Integer
    ''' <summary>
    ''' Set only by the constructor and invoked by Dispose, with this instance as sender and an
    ''' empty EventArgs.
    ''' </summary>
    Private moClosedHandler As EventHandler

    ''' <summary>
    ''' Stores the three arguments as given; both ids can later be replaced through their
    ''' properties.
    ''' </summary>
    Public Sub New(ByVal sInvokeId As String, ByVal nFunctionId As Integer, ByVal oEventHandler As EventHandler)
        msInvokeId = sInvokeId
        mnFunctionId = nFunctionId
        moClosedHandler = oEventHandler
    End Sub

    Public Property InvokeId() As String Implements IItgApplication.InvokeId

        Get
            Return msInvokeId
        End Get

        Set(ByVal Value As String)
            msInvokeId = Value
        End Set

    End Property

    Public Property FunctionId() As Integer Implements IItgApplication.FunctionId

        Get
            Return mnFunctionId
        End Get

        Set(ByVal Value As Integer)
            mnFunctionId = Value
        End Set

    End Property

    ''' <summary>
    ''' Always returns True and changes no state, so a caller asking this object whether it may
    ''' close is never refused.
    ''' </summary>
    Public Function RequestToClose() As Boolean Implements IItgApplication.RequestToClose

        Return True

    End Function

    ''' <summary>
    ''' Releases nothing itself; it only raises the closed handler, and each call raises it again,
    ''' so disposing twice notifies twice.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        moClosedHandler(Me, New EventArgs())

    End Sub

End Class


<ComVisible(False)> _
Public Class OnlineParameterAttribute
    Private mId As String = Nothing
    Private mName As String = Nothing
    Private mDataType As String = Nothing
    Private mItemType As String = Nothing
    ''' <summary>
    ''' Starts as an empty list, so reading ItemKind before any assignment gives an empty list
    ''' instead of Nothing.
    ''' </summary>
    Private mItemKind As IList(Of String) = New List(Of String)
    Private mDescriptor As String = Nothing
    Private mModuleName As String = Nothing
    ''' <summary>
    ''' Read and Write start at 0 and are kept as plain integers; no meaning or range is enforced
    ''' here.
    ''' </summary>
    Private mRead As Integer = 0
    Private mWrite As Integer = 0
    Private mLabel As String = Nothing
    Private mUnit As String = Nothing
    ''' <summary>
    ''' In Visual Basic, assigning Nothing to a Decimal gives 0, so both bounds start at 0, and
    ''' nothing checks that the lower bound is at most the upper bound.
    ''' </summary>
    Private mLowerRange As Decimal = Nothing
    Private mUpperRange As Decimal = Nothing
    ''' <summary>
    ''' Starts empty and maps text keys to unsigned codes; dictionary keys are unique, so adding an
    ''' existing key fails.
    ''' </summary>
    Private mValueList As IDictionary(Of String, UInteger) = New Dictionary(Of String, UInteger)

    Public Property Id() As String

        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set

    End Property

    Public Property Name() As String

        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set

    End Property

    Public Property DataType() As String

        Get
            Return mDataType
        End Get
        Set(ByVal value As String)
            mDataType = value
        End Set

    End Property

    Public Property ItemType() As String

        Get
            Return mItemType
        End Get
        Set(ByVal value As String)
            mItemType = value
        End Set

    End Property

    ''' <summary>
    ''' The getter returns the stored list itself, so a caller's edits change this object, and the
    ''' setter replaces the reference outright.
    ''' </summary>
    Public Property ItemKind() As IList(Of String)

        Get
            Return mItemKind
        End Get
        Set(ByVal value As IList(Of String))
            mItemKind = value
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

    Public Property ModuleName() As String

        Get
            Return mModuleName
        End Get
        Set(ByVal value As String)
            mModuleName = value
        End Set

    End Property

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

    Public Property Label() As String

        Get
            Return mLabel
        End Get
        Set(ByVal value As String)
            mLabel = value
        End Set

    End Property

    Public Property Unit() As String

        Get
            Return mUnit
        End Get
        Set(ByVal value As String)
            mUnit = value
        End Set

    End Property

    Public Property LowerRange() As Decimal

        Get
            Return mLowerRange
        End Get
        Set(ByVal value As Decimal)
            mLowerRange = value
        End Set

    End Property

    Public Property UpperRange() As Decimal

        Get
            Return mUpperRange
        End Get
        Set(ByVal value As Decimal)
            mUpperRange = value
        End Set

    End Property

    ''' <summary>
    ''' As with ItemKind, the live dictionary is returned, so edits made through it show up here.
    ''' </summary>
    Public Property ValueList() As IDictionary(Of String, UInteger)

        Get
            Return mValueList
        End Get
        Set(ByVal value As IDictionary(Of String, UInteger))
            mValueList = value
        End Set

    End Property

End Class
