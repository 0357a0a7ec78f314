Imports System.Xml

''' <summary>
''' XmlTemplate\UsbIdTranslationTable.xml: per USB product (VID_xxxx&amp;PID_yyyy) its message header,
''' the identification registers read by the USB scan and the patterns that name the device found.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class UsbIdTranslationTable
    Private mItems As UsbIdTranslationTable_UsbDevice() = New UsbIdTranslationTable_UsbDevice(-1) {}

    Friend ReadOnly Property Items() As UsbIdTranslationTable_UsbDevice()
        Get
            Return mItems
        End Get
    End Property

    Friend Sub Deserialize(ByVal infoXml As String)
        Dim doc As New XmlDocument()
        doc.LoadXml(infoXml)
        Dim list As New List(Of UsbIdTranslationTable_UsbDevice)
        For Each node As XmlElement In doc.DocumentElement.SelectNodes("UsbDevice")
            Dim device As New UsbIdTranslationTable_UsbDevice With {.UsbId = node.GetAttribute("usbId"), .UsbHeader = node.GetAttribute("usbHeader")}
            device.IdRegisters = TcpIdTranslationTable_IdRegisters.Read(node)
            Dim scans As New List(Of UsbIdTranslationTable_ScanDevice)
            For Each scan As XmlElement In node.SelectNodes("ScanDevice")
                Dim item As New UsbIdTranslationTable_ScanDevice With {.Name = scan.GetAttribute("name"), .ManufactureId = scan.GetAttribute("manufactureId"), .DeviceTypeId = scan.GetAttribute("deviceTypeId"), .SubDeviceType = scan.GetAttribute("subDeviceType"), .Caution = scan.GetAttribute("caution")}
                Dim regs As New List(Of UsbIdTranslationTable_ModbusRegister)
                For Each reg As XmlElement In scan.SelectNodes("Register")
                    regs.Add(New UsbIdTranslationTable_ModbusRegister With {.Idref = reg.GetAttribute("idref"), .Value = reg.GetAttribute("value")})
                Next
                item.Items = regs.ToArray()
                scans.Add(item)
            Next
            device.ScanDevices = scans.ToArray()
            list.Add(device)
        Next
        mItems = list.ToArray()
    End Sub
End Class

<Runtime.InteropServices.ComVisible(False)> _
Friend Class UsbIdTranslationTable_UsbDevice
    Friend UsbId As String
    ''' <summary>Hex digits of the header put before each frame, or empty.</summary>
    Friend UsbHeader As String
    Friend IdRegisters As TcpIdTranslationTable_IdRegisters
    Friend ScanDevices As UsbIdTranslationTable_ScanDevice()
End Class

<Runtime.InteropServices.ComVisible(False)> _
Friend Class UsbIdTranslationTable_ScanDevice
    Friend Name As String
    Friend ManufactureId As String
    Friend DeviceTypeId As String
    Friend SubDeviceType As String
    ''' <summary>Name of a resource text shown when the device is found, or empty.</summary>
    Friend Caution As String
    Friend Items As UsbIdTranslationTable_ModbusRegister()
    Friend ResultUsbId As String
    Friend ResultModbusAddress As Integer

    Friend Function Clone() As UsbIdTranslationTable_ScanDevice
        Dim copy As UsbIdTranslationTable_ScanDevice = DirectCast(MemberwiseClone(), UsbIdTranslationTable_ScanDevice)
        copy.Items = Array.ConvertAll(Items, Function(r) New UsbIdTranslationTable_ModbusRegister With {.Idref = r.Idref, .Value = r.Value})
        Return copy
    End Function
End Class

<Runtime.InteropServices.ComVisible(False)> _
Friend Class UsbIdTranslationTable_ModbusRegister
    Friend Idref As String
    Friend Value As String
End Class
