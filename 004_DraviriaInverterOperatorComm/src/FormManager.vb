''' <summary>
''' Shows a DTM's window (About box) modeless on the frame's thread, so that the frame's call returns
''' at once; MessageLoopExit is raised when the window has closed. Under Mono, GDI+ and the window
''' system take one UI thread: a window run in a message loop of a thread of its own drew beside the
''' main window and broke both.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Public Class FormManager
    Public Event MessageLoopExit(ByVal sender As FormManager)

    Private mForm As Form

    Public Sub New(ByVal frm As Form)
        mForm = frm
        AddHandler mForm.FormClosed, AddressOf OnFormClosed
        mForm.Show()
    End Sub

    Private Sub OnFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        RaiseEvent MessageLoopExit(Me)
    End Sub
End Class
