Imports System.Management
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

''' <summary>One address of a network adapter, as the TCP settings control lists it.</summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class NICItem
    Friend No As Integer
    Friend IPAddress As String
    ''' <summary>The subnet mask (IPv4) or the prefix length (IPv6).</summary>
    Friend Subnet As String
    Friend Nic As String
    Friend Type As AddressFamily
End Class

''' <summary>The adapters' addresses and the IP address helpers of the Modbus TCP channel.</summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend NotInheritable Class IpNetworkProps
    Private Sub New()
    End Sub

    ''' <summary>The IPv4 addresses of the enabled adapters, through WMI; False where WMI gives nothing.</summary>
    Friend Shared Function GetNICListByWMI(ByVal list As List(Of NICItem)) As Boolean
        Try
            Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True")
            For Each adapter As ManagementObject In searcher.Get()
                Dim addresses As String() = DirectCast(adapter("IPAddress"), String())
                Dim subnets As String() = DirectCast(adapter("IPSubnet"), String())
                For i As Integer = 0 To addresses.Length - 1
                    Dim ip As IPAddress = Nothing
                    If IPAddress.TryParse(addresses(i), ip) AndAlso ip.AddressFamily = AddressFamily.InterNetwork Then
                        list.Add(New NICItem With {.No = list.Count + 1, .IPAddress = addresses(i), .Subnet = subnets(i), .Nic = CStr(adapter("Description")), .Type = ip.AddressFamily})
                    End If
                Next
            Next
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Information, 0, "WMI: " & ex.Message)
            list.Clear()
        End Try
        Return list.Count > 0
    End Function

    ''' <summary>The IPv4 addresses of the adapters that are up, loopback excluded.</summary>
    Friend Shared Function GetNICListByNetworkInterface(ByVal list As List(Of NICItem)) As Boolean
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If nic.OperationalStatus <> OperationalStatus.Up OrElse nic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then
                Continue For
            End If
            For Each address As UnicastIPAddressInformation In nic.GetIPProperties().UnicastAddresses
                If address.Address.AddressFamily = AddressFamily.InterNetwork AndAlso address.IPv4Mask IsNot Nothing Then
                    list.Add(New NICItem With {.No = list.Count + 1, .IPAddress = address.Address.ToString(), .Subnet = address.IPv4Mask.ToString(), .Nic = nic.Description, .Type = AddressFamily.InterNetwork})
                End If
            Next
        Next
        Return list.Count > 0
    End Function

    ''' <summary>The first and last host address of the item's IPv4 subnet.</summary>
    Friend Shared Function CalcScanRange(ByVal item As NICItem, ByRef startIp As String, ByRef endIp As String) As Boolean
        Dim ip As IPAddress = Nothing
        Dim mask As IPAddress = Nothing
        If item Is Nothing OrElse item.Type <> AddressFamily.InterNetwork OrElse Not IPAddress.TryParse(item.IPAddress, ip) OrElse Not IPAddress.TryParse(item.Subnet, mask) Then
            Return False
        End If
        Dim a As Byte() = ip.GetAddressBytes()
        Dim m As Byte() = mask.GetAddressBytes()
        Dim network As UInteger = 0
        Dim hostMask As UInteger = 0
        For i As Integer = 0 To 3
            network = (network << 8) Or CUInt(a(i) And m(i))
            hostMask = (hostMask << 8) Or CUInt(Not m(i) And &HFF)
        Next
        If hostMask < 2 Then
            Return False
        End If
        startIp = ToIPv4(network + 1UI)
        endIp = ToIPv4((network Or hostMask) - 1UI)
        Return True
    End Function

    Private Shared Function ToIPv4(ByVal value As UInteger) As String
        Return String.Format("{0}.{1}.{2}.{3}", value >> 24, (value >> 16) And &HFFUI, (value >> 8) And &HFFUI, value And &HFFUI)
    End Function

    ''' <summary>An IPv4 address in dotted form, an IPv6 address with all eight groups; other text unchanged.</summary>
    Friend Shared Function GetFullIpAddressString(ByVal text As String) As String
        Dim ip As IPAddress = Nothing
        If String.IsNullOrEmpty(text) OrElse Not IPAddress.TryParse(text, ip) Then
            Return text
        End If
        If ip.AddressFamily = AddressFamily.InterNetworkV6 Then
            Dim b As Byte() = ip.GetAddressBytes()
            Dim groups(7) As String
            For i As Integer = 0 To 7
                groups(i) = (CInt(b(i * 2)) * 256 + b(i * 2 + 1)).ToString("x4")
            Next
            Return String.Join(":", groups)
        End If
        Return ip.ToString()
    End Function

    ''' <summary>True for an address a device can have (not the any or broadcast address).</summary>
    Friend Shared Function IsValidIpAddr(ByVal text As String) As Boolean
        Dim ip As IPAddress = Nothing
        If Not IPAddress.TryParse(text, ip) Then
            Return False
        End If
        Return Not (ip.Equals(IPAddress.Any) OrElse ip.Equals(IPAddress.Broadcast) OrElse ip.Equals(IPAddress.IPv6Any))
    End Function
End Class
