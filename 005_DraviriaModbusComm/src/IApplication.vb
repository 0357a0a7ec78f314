''' <summary>
''' A window started by a DTM function, as DtmFunction tracks it; the same interface as
''' IItgApplication of part 004.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Public Interface IApplication
    Property InvokeId As String
    Property FunctionId As Integer
    Function RequestToClose() As Boolean
End Interface
