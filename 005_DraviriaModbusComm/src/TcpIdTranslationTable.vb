Imports System.Xml

''' <summary>
''' XmlTemplate\TcpIdTranslationTable.xml: per device family the identification registers read by
''' the TCP scan and the patterns ("*" matches any character) that name the device found. The
''' sibling of part 004's Rs422TranslationTable.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class TcpIdTranslationTable
    Private mItems As TcpIdTranslationTable_TcpDevice() = New TcpIdTranslationTable_TcpDevice(-1) {}

    Friend ReadOnly Property Items() As TcpIdTranslationTable_TcpDevice()
        Get
            Return mItems
        End Get
    End Property

    Friend Sub Deserialize(ByVal infoXml As String)
        Dim doc As New XmlDocument()
        doc.LoadXml(infoXml)
        Dim list As New List(Of TcpIdTranslationTable_TcpDevice)
        For Each node As XmlElement In doc.DocumentElement.SelectNodes("TcpDevice")
            Dim device As New TcpIdTranslationTable_TcpDevice
            device.IdRegisters = TcpIdTranslationTable_IdRegisters.Read(node)
            Dim scans As New List(Of TcpIdTranslationTable_ScanDevice)
            For Each scan As XmlElement In node.SelectNodes("ScanDevice")
                scans.Add(TcpIdTranslationTable_ScanDevice.Read(scan))
            Next
            device.ScanDevices = scans.ToArray()
            list.Add(device)
        Next
        mItems = list.ToArray()
    End Sub
End Class

<Runtime.InteropServices.ComVisible(False)> _
Friend Class TcpIdTranslationTable_TcpDevice
    Friend IdRegisters As TcpIdTranslationTable_IdRegisters
    Friend ScanDevices As TcpIdTranslationTable_ScanDevice()
End Class

''' <summary>The registers read from every device probed: id, hex address (1-based), count.</summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class TcpIdTranslationTable_IdRegisters
    Friend Items As TcpIdTranslationTable_IdRegister()

    Friend Shared Function Read(ByVal parent As XmlElement) As TcpIdTranslationTable_IdRegisters
        Dim regs As New List(Of TcpIdTranslationTable_IdRegister)
        For Each reg As XmlElement In parent.SelectNodes("IdRegisters/Register")
            regs.Add(New TcpIdTranslationTable_IdRegister With {.Id = reg.GetAttribute("id"), .Address = reg.GetAttribute("address"), .Count = reg.GetAttribute("count")})
        Next
        Return New TcpIdTranslationTable_IdRegisters With {.Items = regs.ToArray()}
    End Function
End Class

<Runtime.InteropServices.ComVisible(False)> _
Friend Class TcpIdTranslationTable_IdRegister
    Friend Id As String
    Friend Address As String
    Friend Count As String
End Class

''' <summary>A device family member and the register values that identify it.</summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class TcpIdTranslationTable_ScanDevice
    Friend Name As String
    Friend ManufactureId As String
    Friend DeviceTypeId As String
    Friend SubDeviceType As String
    Friend Items As TcpIdTranslationTable_ModbusRegister()
    ''' <summary>Slave addresses (ip/port/unit) where the scan found this device.</summary>
    Friend resultTcpIpSlave As New List(Of String)

    Friend Shared Function Read(ByVal node As XmlElement) As TcpIdTranslationTable_ScanDevice
        Dim device As New TcpIdTranslationTable_ScanDevice With {.Name = node.GetAttribute("name"), .ManufactureId = node.GetAttribute("manufactureId"), .DeviceTypeId = node.GetAttribute("deviceTypeId"), .SubDeviceType = node.GetAttribute("subDeviceType")}
        Dim regs As New List(Of TcpIdTranslationTable_ModbusRegister)
        For Each reg As XmlElement In node.SelectNodes("Register")
            regs.Add(New TcpIdTranslationTable_ModbusRegister With {.Idref = reg.GetAttribute("idref"), .Value = reg.GetAttribute("value")})
        Next
        device.Items = regs.ToArray()
        Return device
    End Function

    Friend Function Clone() As TcpIdTranslationTable_ScanDevice
        Dim copy As TcpIdTranslationTable_ScanDevice = DirectCast(MemberwiseClone(), TcpIdTranslationTable_ScanDevice)
        copy.Items = Array.ConvertAll(Items, Function(r) New TcpIdTranslationTable_ModbusRegister With {.Idref = r.Idref, .Value = r.Value})
        copy.resultTcpIpSlave = New List(Of String)
        Return copy
    End Function
End Class

<Runtime.InteropServices.ComVisible(False)> _
Friend Class TcpIdTranslationTable_ModbusRegister
    Friend Idref As String
    Friend Value As String
End Class
