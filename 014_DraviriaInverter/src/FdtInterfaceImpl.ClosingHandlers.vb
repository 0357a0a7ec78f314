' Forwards the application-closed and ActiveX-closing notices to the FDT container, but only when
' the event's IDtmPtr equals this instance, and declares two events that carry LocalEventArgs.
Imports System
Imports System.Windows.Forms

Imports Jigfdt.Fdt100

Partial Public Class FdtInterfaceImpl

    Friend Sub ActiveXControlClosing(ByVal args As ApplicationEventArgs)
        ' Notices for any other instance are ignored.
        If Equals(args.IDtmPtr) Then
            Dim bResult As Boolean = CType(mIFdtContainer, IFdtActiveX).CloseActiveXControlRequest(args.InvokeId)
        End If
    End Sub

    Friend Sub ApplicationClosed(ByVal args As ApplicationEventArgs)
        If Equals(args.IDtmPtr) Then
            CType(mIFdtContainer, IDtmEvents).OnApplicationClosed(args.InvokeId)
        End If
    End Sub
  
    Public Event ParameterRealValueChanged As EventHandler(Of LocalEventArgs)
    Public Event OnlineChanged As EventHandler(Of LocalEventArgs)


End Class
