Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

''' <summary>
''' Each declaration returns its raw HRESULT or pointer, because PreserveSig defaults to True and no
''' exception is raised on failure.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class UnsafeNativeMethods

    ''' <summary>
    ''' Resolves a ProgID to its CLSID, and a zero return means success.
    ''' </summary>
    <DllImport("ole32.dll")> _
    Friend Shared Function CLSIDFromProgID( _
                                <MarshalAs(UnmanagedType.LPWStr)> ByVal lpszProgID As String, _
                                <Out()> ByRef pclsid As System.Guid) As Integer
    End Function

    ''' <summary>
    ''' Passing IntPtr.Zero allocates a new memory block, and True frees that block when the stream
    ''' is released.
    ''' </summary>
    <DllImport("ole32.dll")> _
    Friend Shared Function CreateStreamOnHGlobal(ByVal hGlobal As IntPtr, _
                                        ByVal fDeleteOnRelease As Boolean, _
                                        <Out()> ByRef ppstm As IStream) As Integer
    End Function

    ''' <summary>
    ''' Returns the memory handle behind such a stream, and GlobalLock turns it into a readable
    ''' pointer.
    ''' </summary>
    <DllImport("ole32.dll")> _
    Friend Shared Function GetHGlobalFromStream( _
                                ByVal pstm As IStream, _
                                <Out()> ByRef phglobal As IntPtr) As Integer
    End Function

    <DllImport("kernel32.dll")> _
    Friend Shared Function GlobalLock(ByVal handle As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Each GlobalLock must be matched by a GlobalUnlock.
    ''' </summary>
    <DllImport("kernel32.dll")> _
    Friend Shared Function GlobalUnlock(ByVal handle As IntPtr) As IntPtr
    End Function

End Class
