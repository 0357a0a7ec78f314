''' <summary>
''' Flat copy of one function entry's id, name, label and status flags, used to exchange them
''' with the client.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class FunctionAttribute
    Friend Property Type() As [String]
        Get
            Return mType
        End Get
        Set(ByVal value As [String])
            mType = value
        End Set
    End Property
    Private mType As [String] = Nothing

    ''' <summary>
    ''' Stays 0 when the entry has no function id. SetFunctionAttribute still writes the value
    ''' and marks the id as specified.
    ''' </summary>
    Friend Property FunctionId() As Integer
        Get
            Return mFunctionId
        End Get
        Set(ByVal value As Integer)
            mFunctionId = value
        End Set
    End Property
    Private mFunctionId As Integer = 0

    Friend Property Name() As [String]
        Get
            Return mName
        End Get
        Set(ByVal value As [String])
            mName = value
        End Set
    End Property
    Private mName As [String] = Nothing

    Friend Property Label() As [String]
        Get
            Return mLabel
        End Get
        Set(ByVal value As [String])
            mLabel = value
        End Set
    End Property
    Private mLabel As [String] = Nothing

    ''' <summary>
    ''' True only when the entry had a status element. GetFunctionAttribute leaves the flag
    ''' fields at their defaults otherwise. SetFunctionAttribute writes the flags only when this
    ''' is True.
    ''' </summary>
    Friend Property StatusSpecified() As Boolean
        Get
            Return mStatusSpecified
        End Get
        Set(ByVal value As Boolean)
            mStatusSpecified = value
        End Set
    End Property
    Private mStatusSpecified As Boolean = False

    Friend Property Toggle() As Integer
        Get
            Return mToggle
        End Get
        Set(ByVal value As Integer)
            mToggle = value
        End Set
    End Property
    ''' <summary>
    ''' Every flag defaults to 1, so a fresh attribute reads as toggled, checked, enabled,
    ''' hidden and separated until a status is copied in.
    ''' </summary>
    Private mToggle As Integer = 1

    Friend Property Checked() As Integer
        Get
            Return mChecked
        End Get
        Set(ByVal value As Integer)
            mChecked = value
        End Set
    End Property
    Private mChecked As Integer = 1

    Friend Property Enabled() As Integer
        Get
            Return mEnabled
        End Get
        Set(ByVal value As Integer)
            mEnabled = value
        End Set
    End Property
    Private mEnabled As Integer = 1

    Friend Property Hidden() As Integer
        Get
            Return mHidden
        End Get
        Set(ByVal value As Integer)
            mHidden = value
        End Set
    End Property
    Private mHidden As Integer = 1

    Friend Property Separator() As Integer
        Get
            Return mSeparator
        End Get
        Set(ByVal value As Integer)
            mSeparator = value
        End Set
    End Property
    Private mSeparator As Integer = 1

    ''' <summary>
    ''' Only 1 reads as True, so 0, 2 or any other value counts as off. Writing stores exactly 1
    ''' or 0. The other Bool properties below follow the same rule.
    ''' </summary>
    Friend Property ToggleBool() As Boolean
        Get
            If mToggle = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mToggle = 1
            Else
                mToggle = 0
            End If
        End Set
    End Property

    Friend Property CheckedBool() As Boolean
        Get
            If mChecked = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mChecked = 1
            Else
                mChecked = 0
            End If
        End Set
    End Property

    Friend Property EnabledBool() As Boolean
        Get
            If mEnabled = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mEnabled = 1
            Else
                mEnabled = 0
            End If
        End Set
    End Property

    Friend Property HiddenBool() As Boolean
        Get
            If mHidden = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mHidden = 1
            Else
                mHidden = 0
            End If
        End Set
    End Property
    Friend Property SeparatorBool() As Boolean
        Get
            If mSeparator = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mSeparator = 1
            Else
                mSeparator = 0
            End If
        End Set
    End Property
End Class
