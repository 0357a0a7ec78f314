Imports System.Runtime.InteropServices

''' <summary>
''' The USB driver library of the drives (husbd.dll), as the USB channel calls it: a device opened
''' by vendor id, product id and serial number, frames sent and received in bulk transfers, vendor
''' requests and the background (trace) bulk-in. Here its stand-in in stubs/native (libhusbd.so, mapped in app.config).
''' </summary>
<ComVisible(False)> _
Friend NotInheritable Class UnsafeNativeMethods
    Private Sub New()
    End Sub

    ''' <summary>The device setup class of the driver's devices (matched by the USB scan).</summary>
    Friend Const UsbDriverClassGUID As String = "{dbde8126-33fe-48af-beae-c41e5cf52c6f}"

    ''' <summary>Returns the device handle, or -1.</summary>
    <DllImport("husbd.dll", CharSet:=CharSet.Ansi)> _
    Friend Shared Function UsbOpen(ByVal vendorId As UShort, ByVal productId As UShort, ByVal serial As String) As IntPtr
    End Function

    <DllImport("husbd.dll")> _
    Friend Shared Function UsbClose(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.Bool)> ByVal reset As Boolean) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    ''' <summary>Returns the number of bytes sent within timeout ms.</summary>
    <DllImport("husbd.dll")> _
    Friend Shared Function UsbSend(ByVal handle As IntPtr, ByVal buffer As Byte(), ByVal length As Integer, ByVal timeout As UInt32) As UInt32
    End Function

    ''' <summary>Returns the number of bytes received within timeout ms.</summary>
    <DllImport("husbd.dll")> _
    Friend Shared Function UsbReceive(ByVal handle As IntPtr, <[In](), Out()> ByVal buffer As Byte(), ByVal length As Integer, ByVal timeout As UInt32) As UInt32
    End Function

    ''' <summary>The number of bytes waiting in the driver.</summary>
    <DllImport("husbd.dll")> _
    Friend Shared Function UsbReceivedSize(ByVal handle As IntPtr) As UInt32
    End Function

    <DllImport("husbd.dll")> _
    Friend Shared Function UsbClearBuffer(ByVal handle As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("husbd.dll")> _
    Friend Shared Function UsbVendorRequest(ByVal handle As IntPtr, ByVal request As Byte) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("husbd.dll")> _
    Friend Shared Function UsbBulkStart(ByVal handle As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("husbd.dll")> _
    Friend Shared Function UsbBulkStop(ByVal handle As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("husbd.dll")> _
    Friend Shared Function Husbd_BulkStart(ByVal handle As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("husbd.dll")> _
    Friend Shared Function Husbd_BulkStop(ByVal handle As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function
End Class

''' <summary>The device setup class of the earlier driver generation, also matched by the USB scan.</summary>
<ComVisible(False)> _
Friend NotInheritable Class ObsoleteUnsafeMethods
    Private Sub New()
    End Sub

    Friend Const UsbDriverClassGUID As String = "{59dcaba3-e6b3-4274-9f84-bb64a7292409}"
End Class
