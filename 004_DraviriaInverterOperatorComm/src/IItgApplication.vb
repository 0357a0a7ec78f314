''' <summary>
''' Hidden from COM, so only .NET code can implement or call it.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Interface IItgApplication
  ''' <summary>
  ''' インボークId
  ''' </summary>
  Property InvokeId As String

  ''' <summary>
  ''' 機能ID
  ''' </summary>
  Property FunctionId As Integer

  Function RequestToClose() As Boolean
End Interface
