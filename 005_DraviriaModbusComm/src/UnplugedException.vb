''' <summary>
''' Exception type with default and message constructors and no members of its own.
''' </summary>
Public Class UnplugedException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
