' One row of a translation definition, mapping a parameter on one device to a parameter on
' another. Each row also states the conversion method, limit handling, fixed values and a quality
' rating. TranslationFile.Load fills the fields from CSV columns in declaration order. Clone lets
' a row be reversed without altering the original.
Namespace Trans
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class TransItem
    ''' <summary>
    ''' With One, TranslationFile keeps a row whose DevID1 is the destination only if it is Both;
    ''' rows reached through DevID2 are reversed whatever their direction.
    ''' </summary>
    Public Enum DirectionType As Integer
        One = 0
        Both
    End Enum
    Public Enum MethodType As Integer
        NoConvert = 0
        Fix = 1
        Linear = 2
        Special = 3
        Script = 4
    End Enum
    Public Enum LimitType As Integer
        NoLimit = 0
        Limit = 1
        SetDefault = 2
    End Enum
    Friend DevID1 As String         'mapping in
    Friend ParID1 As String         'mapping in
    Friend DevID2 As String         'mapping out
    Friend ParID2 As String         'mapping out
    Friend Direction As DirectionType = DirectionType.One
    ''' <summary>
    ''' Method, Limit and Quality are cast from integer CSV columns with no range check, so they may
    ''' hold values outside their enums.
    ''' </summary>
    Friend Method As MethodType
    Friend Limit As LimitType = LimitType.NoLimit
    Friend FixVal1 As String
    Friend FixVal2 As String
    Friend Valid As Boolean         '有効かどうか
    Public Enum QualityLevel As Integer
        Good = 0
        Confirmation = 1
        Warning = 2
        Bad = 3
        UnSupported = 4
    End Enum
    Friend Quality As QualityLevel = QualityLevel.Good
    Friend Func As String         '処理
    Friend FuncArg As String         '処理の引数
    ''' <summary>
    ''' Field-by-field copy; the string fields are shared, which is harmless because strings are
    ''' immutable.
    ''' </summary>
    Friend Function Clone() As Object
        Dim obj As New TransItem
        obj.DevID1 = Me.DevID1
        obj.ParID1 = Me.ParID1
        obj.DevID2 = Me.DevID2
        obj.ParID2 = Me.ParID2
        obj.Direction = Me.Direction
        obj.Method = Me.Method
        obj.Limit = Me.Limit
        obj.FixVal1 = Me.FixVal1
        obj.FixVal2 = Me.FixVal2
        obj.Valid = Me.Valid
        obj.Quality = Me.Quality
        obj.Func = Me.Func
        obj.FuncArg = Me.FuncArg
        Return obj
    End Function
End Class
End Namespace
