''' <summary>
''' The RunStatus ActiveX page of the DTM (function 2). Only its close notifications are here
''' (the DTM registers its handlers in Environment); the page itself comes with a later issue.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class RunStatus
    Public Delegate Sub ActiveXControlClosingDelegate(ByVal args As ApplicationEventArgs)
    Public Delegate Sub ApplicationClosedDelegate(ByVal args As ApplicationEventArgs)

    Friend Shared ActiveXControlClosingHandler As ActiveXControlClosingDelegate
    Friend Shared ApplicationClosedHandler As ApplicationClosedDelegate
End Class
