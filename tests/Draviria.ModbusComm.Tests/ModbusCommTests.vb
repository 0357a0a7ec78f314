Imports Draviria.DeviceSchema
Imports Draviria.ModbusComm
Imports Jigfdt.COMInterop
Imports Jigfdt.Fdt100
Imports Xunit

Public Class ModbusCommTests
    Const SerialUuid As String = "59629a40-285f-11db-a98b-0800200c9a66"

    ''' <summary>A Modbus DTM made as the frame makes it: by its ProgId, then InitNew, Environment and InitNew(device type).</summary>
    Private Shared Function NewDtm(frame As FakeFrame, busCategory As String) As Object
        Dim dtm As Object = CreateObject("Draviria.ModbusComm.CommMainImpl")
        DirectCast(dtm, UCOMIPersistStreamInit).InitNew()
        Assert.True(DirectCast(dtm, IDtm).Environment("tag-1", frame))
        Assert.True(DirectCast(dtm, IDtm).InitNew(FakeFrame.InitDocument("Modbus", busCategory)))
        Return dtm
    End Function

    <Fact>
    Public Sub SerialSettingIsConfiguredSavedAndLoadedOffline()
        Dim frame As New FakeFrame()
        Dim dtm As Object = NewDtm(frame, SerialUuid)

        ' The catalog reads name, vendor, version and protocols from the information document.
        Dim info As New DTMInformationSchema()
        info.Deserialize(DirectCast(dtm, IDtmInformation).GetInformation())
        Dim dtmInfo As DTMInformationSchemaDtmInfo = DirectCast(info.Items(0), DTMInformationSchemaFDT).DtmInfo
        Assert.Equal("Draviria", dtmInfo.VersionInformation(0).vendor)
        Assert.Equal(2, dtmInfo.FDTVersion(0).minor)
        Assert.Contains(SerialUuid, dtmInfo.DtmDeviceTypes(0).DtmDeviceType.SelectMany(Function(t) t.BusCategories(0).BusCategory).Select(Function(b) b.busCategory))

        ' The serial settings control: pick 19200 baud and set it.
        Using host As New Form()
            Dim control As New SerialParamSetting()
            host.Controls.Add(control)
            host.Show()
            Assert.True(control.Init("invoke-1", FakeFrame.FunctionCall(1), DirectCast(dtm, IDtm)))
            Dim port As ComboBox = DirectCast(control.Controls.Find("ComboBoxSerialPort", True)(0), ComboBox)
            If port.SelectedIndex < 0 Then port.SelectedIndex = port.Items.Add("COM1")
            DirectCast(control.Controls.Find("ComboBoxBaudrate", True)(0), ComboBox).SelectedItem = "19200"
            DirectCast(control.Controls.Find("ButtonSet", True)(0), Button).PerformClick()
        End Using

        Dim saved As New MemoryComStream()
        DirectCast(dtm, UCOMIPersistStreamInit).Save(saved, True)
        Dim loaded As Object = CreateObject("Draviria.ModbusComm.CommMainImpl")
        DirectCast(loaded, UCOMIPersistStreamInit).Load(New MemoryComStream(saved.ToArray()))
        DirectCast(loaded, IDtm).Environment("tag-2", frame)

        Dim parameters As New DTMParameterSchema()
        parameters.Deserialize(DirectCast(loaded, IDtmParameter).GetParameters("FDT"))
        Assert.Equal("19200", DirectCast(parameters.VariableList("Baudrate").Value.GroupInValue, Fdt_Variant).ToValue())
        Assert.Single(DirectCast(loaded, IDtmChannel).GetChannels().Cast(Of IFdtChannel)())
    End Sub

    <Fact>
    Public Sub SerialRequestWithAddressZeroIsRefused()
        Dim frame As New FakeFrame()
        Dim dtm As Object = NewDtm(frame, SerialUuid)
        Dim channel As IFdtCommunication = DirectCast(dtm, IDtmChannel).GetChannels().Cast(Of IFdtCommunication)().Single()
        Const Head As String = "<FDT xmlns=""x-schema:FDTModbusCommunicationSchema.xml""><ReadHoldingRegistersReq communicationReference=""0a1b-2c3d"" "
        ' Addresses in the request are 1-based: 0 is a malformed frame, 1 a good one for a device not connected.
        Assert.Throws(Of ArgumentException)(Function() channel.TransactionRequest("invoke-1", Head & "startAddress=""0"" quantity=""1""/></FDT>"))
        Assert.False(channel.TransactionRequest("invoke-2", Head & "startAddress=""1"" quantity=""1""/></FDT>"))
    End Sub

    <Fact>
    Public Sub ParameterOfAnotherTypeIsRefusedAndReported()
        Dim frame As New FakeFrame()
        Dim dtm As Object = NewDtm(frame, SerialUuid)
        Dim parameters As String = DirectCast(dtm, IDtmParameter).GetParameters("FDT")
        Dim wrongType As String = parameters.Replace("dataType=""float"" byteLength=""4""", "dataType=""double"" byteLength=""8""")
        Assert.False(DirectCast(dtm, IDtmParameter).SetParameters("FDT", wrongType))
        Assert.Contains("SilentInterval", Assert.Single(frame.Messages))
    End Sub

    <Fact>
    Public Sub TcpSettingsControlDoesNotOpenOnASerialDtm()
        Dim frame As New FakeFrame()
        Dim dtm As Object = NewDtm(frame, SerialUuid)
        Using control As New TcpParamSetting()
            Assert.False(control.Init("invoke-1", FakeFrame.FunctionCall(2), DirectCast(dtm, IDtm)))
        End Using
    End Sub
End Class
