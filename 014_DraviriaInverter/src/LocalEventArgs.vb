''' <summary>
''' Event data tagging a notification with one of four kinds, plus optional description and string
''' parameters.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class LocalEventArgs
    Inherits EventArgs

    Public Enum EventNames As Integer
        Uploaded = 1
        Dowinloaded = 2
        Connected = 3
        Disconnected = 4
    End Enum

    Public type As LocalEventArgs.EventNames
    Public description As String
    Public params As String()

    ''' <summary>
    ''' Leaves description and params as Nothing.
    ''' </summary>
    Public Sub New(ByVal eventType As LocalEventArgs.EventNames)
        MyBase.New()
        Me.type = eventType
    End Sub
End Class
