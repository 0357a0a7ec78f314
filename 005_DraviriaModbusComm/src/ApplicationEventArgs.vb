' Event data pairing an invoke identifier string with an IDtm interface reference, kept out of
' COM.
Imports System.Runtime.InteropServices

<ComVisibleAttribute(False)> _
Public Class ApplicationEventArgs
    Inherits EventArgs
    Public InvokeId As String
    Public IDtmPtr As Jigfdt.Fdt100.IDtm
End Class
