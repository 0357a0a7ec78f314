''' <summary>
''' Runs a DTM's window (About box) in a message loop of its own, on an STA thread, so that the
''' frame's call returns at once; MessageLoopExit is raised when the window has closed.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Public Class FormManager
    Public Event MessageLoopExit(ByVal sender As FormManager)

    Private mForm As Form

    Public Sub New(ByVal frm As Form)
        mForm = frm
        Dim worker As New Threading.Thread(AddressOf MessageLoop)
        worker.SetApartmentState(Threading.ApartmentState.STA)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Private Sub MessageLoop()
        Application.Run(mForm)
        RaiseEvent MessageLoopExit(Me)
    End Sub
End Class
