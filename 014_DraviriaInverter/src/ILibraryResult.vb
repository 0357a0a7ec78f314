''' <summary>
''' Empty marker interface, hidden from COM, with no members to implement.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Interface ILibraryResult

End Interface
