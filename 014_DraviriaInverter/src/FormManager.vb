Imports System.Threading

''' <summary>
''' Runs a form of the DTM modeless in a message loop of its own thread (FdtInterfaceImpl.StartForm)
''' and tells when that loop has ended.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FormManager
    Public Event MessageLoopExit(ByVal sender As FormManager)

    Private mForm As Form

    Public Sub New(ByVal frm As Form)
        mForm = frm
        Dim t As New Thread(AddressOf RunLoop)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub RunLoop()
        Application.Run(mForm)
        RaiseEvent MessageLoopExit(Me)
    End Sub
End Class
