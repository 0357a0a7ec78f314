''' <summary>
''' Plain data holder with no behaviour, grouping two response flags, serial settings, an address
''' and identity fields; it is hidden from COM.
''' </summary>
<Runtime.InteropServices.ComVisibleAttribute(False)>
Class ScanResult

    Friend anyResponse As Boolean
    Friend goodResponse As Boolean
    Friend baudrate As Integer
    Friend parity As Integer
    Friend address As Integer
    ''' <summary>
    ''' String fields start as String.Empty, so they are not Nothing unless a caller assigns
    ''' Nothing.
    ''' </summary>
    Friend vendorName As String = String.Empty
    Friend productCode As String = String.Empty
    Friend majorMinorRevision As String = String.Empty
    Friend manufactureId As Integer
    Friend productId As Integer
    Friend subDeviceType As String = String.Empty


End Class
