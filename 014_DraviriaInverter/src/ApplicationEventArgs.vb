''' <summary>
''' Event data carrying an invoke identifier string and a Jigfdt.Fdt100.IDtm reference.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ApplicationEventArgs
    Inherits EventArgs
    Public InvokeId As String
    Public IDtmPtr As Jigfdt.Fdt100.IDtm

End Class
