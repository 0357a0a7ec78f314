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

    Const TcpUuid As String = "59629a41-285f-11db-a98b-0800200c9a66"
    ''' <summary>The system tag the channels give a connection made for a scan (no device DTM behind it).</summary>
    Const ScanTag As String = "00000000-0000-0000-0000-000000000000"
    Const TcpNamespaces As String = "xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" xmlns:mb=""x-schema:HITModbusAddressSchema.xml"""

    ''' <summary>Sets a text setting of the DTM (ScanStartIP, PortName ...) as its settings controls write it.</summary>
    Private Shared Sub SetSetting(dtm As Object, name As String, value As String)
        Dim doc As String = DirectCast(dtm, IDtmParameter).GetParameters("FDT")
        doc = Text.RegularExpressions.Regex.Replace(doc, "(name=""" & name & """[\s\S]*?string="")[^""]*""", "${1}" & value & """")
        Assert.True(DirectCast(dtm, IDtmParameter).SetParameters("FDT", doc))
    End Sub

    Private Shared Function WaitResponse(frame As FakeFrame, index As Integer) As String
        Do While frame.Responses.Count <= index
            Assert.True(frame.ResponseArrived.WaitOne(15000), "no response")
        Loop
        Return frame.Responses(index)
    End Function

    ''' <summary>The online TCP channel of a new DTM with a connection to unit 1 at 127.0.0.1:port; reference gets its reference or Nothing.</summary>
    Private Shared Function TcpConnect(frame As FakeFrame, port As Integer, ByRef reference As String) As IFdtCommunication
        Dim dtm As Object = NewDtm(frame, TcpUuid)
        Assert.True(DirectCast(dtm, IDtm).SetCommunication(Nothing))
        Dim channel As IFdtCommunication = DirectCast(dtm, IDtmChannel).GetChannels().Cast(Of IFdtCommunication)().Single()
        Assert.True(channel.ConnectRequest(frame, "connect", TcpUuid, "<FDT " & TcpNamespaces & "><ConnectRequest fdt:systemTag=""" & ScanTag & """>" &
            "<mb:ModbusTCP tcpAddress=""127.0.0.1"" tcpPort=""" & port & """ slaveAddress=""1""/></ConnectRequest></FDT>"))
        Dim response As String = WaitResponse(frame, 0)
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(response, "<ConnectResponse[^>]*communicationReference=""([^""]+)""")
        reference = If(m.Success, m.Groups(1).Value, Nothing)
        Return channel
    End Function

    Private Shared Function Transact(frame As FakeFrame, channel As IFdtCommunication, request As String) As String
        Dim index As Integer = frame.Responses.Count
        Assert.True(channel.TransactionRequest("invoke-" & index, "<FDT " & TcpNamespaces & ">" & request & "</FDT>"))
        Return WaitResponse(frame, index)
    End Function

    <Fact>
    Public Sub TcpScanFindsTheDrivesModel()
        ' The scan asks port 502 of every address in the range: the stand-in listens on one loopback address of its own.
        Dim ip As String = "127.0.0." & New Random().Next(2, 250)
        Using sim As New DriveSimProcess("--tcp", ip & ":502")
            Dim frame As New FakeFrame()
            Dim dtm As Object = NewDtm(frame, TcpUuid)
            SetSetting(dtm, "ScanStartIP", ip)
            SetSetting(dtm, "ScanEndIP", ip)
            Assert.True(DirectCast(dtm, IDtm).SetCommunication(Nothing))
            Dim channel As Object = DirectCast(dtm, IDtmChannel).GetChannels().Cast(Of IFdtChannel)().Single()
            Assert.True(DirectCast(channel, IFdtChannelSubTopology).ScanRequest("scan-1"))
            Dim report As String = frame.WaitReport("scan scan-1")
            Assert.Contains("fdt:manufacturerId=""999"" fdt:deviceTypeId=""1"" fdt:subDeviceType=""WJ200""", report)
            Assert.Contains("tcpAddress=""" & ip & """ tcpPort=""502""", report)
            ' The drive DTM takes its model, region, capacity and voltage from these variants.
            Assert.Contains("orderCode=""d105"" deviceTypeVariant=""0001""", report)
            Assert.Contains("orderCode=""d103"" deviceTypeVariant=""0001""", report)
        End Using
    End Sub

    <Fact>
    Public Sub TcpScanOfAnIpv6RangeFindsTheDrive()
        Using sim As New DriveSimProcess("--tcp", "::1:502")
            Dim frame As New FakeFrame()
            Dim dtm As Object = NewDtm(frame, TcpUuid)
            SetSetting(dtm, "ScanStartIP", "::1")
            SetSetting(dtm, "ScanEndIP", "::1")
            Assert.True(DirectCast(dtm, IDtm).SetCommunication(Nothing))
            Dim channel As Object = DirectCast(dtm, IDtmChannel).GetChannels().Cast(Of IFdtChannel)().Single()
            Assert.True(DirectCast(channel, IFdtChannelSubTopology).ScanRequest("scan-6"))
            Assert.Contains("fdt:subDeviceType=""WJ200""", frame.WaitReport("scan scan-6"))
        End Using
    End Sub

    <Fact>
    Public Sub TcpScanOfMoreThan256AddressesStopsOnTheRepeatedRequest()
        ' 968 addresses: the first request asks whether to go on (OK); a second prompt would be answered Cancel.
        Dim prompts As Integer = 0
        Dim answering As New Timer With {.Interval = 100}
        AddHandler answering.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           prompts += 1
                                           Dim answer As String = If(prompts = 1, "OK", "Cancel")
                                           box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = answer).PerformClick()
                                       Next
                                   End Sub
        answering.Start()
        Try
            Dim frame As New FakeFrame()
            Dim dtm As Object = NewDtm(frame, TcpUuid)
            SetSetting(dtm, "ScanStartIP", "127.0.0.1")
            SetSetting(dtm, "ScanEndIP", "127.0.3.200")
            Assert.True(DirectCast(dtm, IDtm).SetCommunication(Nothing))
            Dim channel As Object = DirectCast(dtm, IDtmChannel).GetChannels().Cast(Of IFdtChannel)().Single()
            Assert.True(DirectCast(channel, IFdtChannelSubTopology).ScanRequest("scan-7"))
            Dim scanning As Reflection.FieldInfo = channel.GetType().GetField("mScaning", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim limit As DateTime = DateTime.Now.AddSeconds(10)
            Do While CStr(scanning.GetValue(channel)) <> "scan-7" AndAlso DateTime.Now < limit
                Threading.Thread.Sleep(10)
            Loop
            ' The frame repeats the request with the scan's invokeId to stop it: no new prompt, and the scan reports at once.
            Assert.True(DirectCast(channel, IFdtChannelSubTopology).ScanRequest("scan-7"))
            Assert.Equal(1, prompts)
            Assert.NotNull(frame.WaitReport("scan scan-7", 8000))
        Finally
            answering.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TcpDiagnosticsWithOnlyTheSubFunctionIsAnswered()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim reference As String = Nothing
            Dim channel As IFdtCommunication = TcpConnect(frame, port, reference)
            Assert.Contains("DiagnosticsRsp", Transact(frame, channel, "<DiagnosticsReq communicationReference=""" & reference & """ diagnosticsSubFct=""0000""/>"))
        End Using
    End Sub

    <Fact>
    Public Sub TcpRegisterWrittenReadsBackAndFaultsAreReported()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim reference As String = Nothing
            Dim channel As IFdtCommunication = TcpConnect(frame, port, reference)
            Assert.NotNull(reference)
            ' Register 1201h (4609) := 3 and read back.
            Assert.Contains("WriteSingleRegisterRsp", Transact(frame, channel, "<WriteSingleRegisterReq communicationReference=""" & reference & """ outputAddress=""4609"" singleRegister=""0003""/>"))
            Assert.Contains("registerValues=""0003""", Transact(frame, channel, "<ReadHoldingRegistersReq communicationReference=""" & reference & """ startAddress=""4609"" quantity=""1""/>"))
            ' A register the drive does not have: its exception 02 (illegal data address).
            Dim absent As String = Transact(frame, channel, "<ReadHoldingRegistersReq communicationReference=""" & reference & """ startAddress=""20481"" quantity=""1""/>")
            Assert.Contains("ModbusExceptionRsp", absent)
            Assert.Contains("modbusExceptionCode=""02""", absent)
            ' No answer within the receive timeout (3 s).
            sim.Command("silent 1")
            Assert.Contains("communicationError=""DeviceTimeout""", Transact(frame, channel, "<ReadHoldingRegistersReq communicationReference=""" & reference & """ startAddress=""4609"" quantity=""1""/>"))
        End Using
    End Sub

    <Fact>
    Public Sub TcpConnectWithoutTheDriveFails()
        Dim frame As New FakeFrame()
        Dim reference As String = Nothing
        TcpConnect(frame, DriveSimProcess.FreePort(), reference)
        Assert.Null(reference)
        Assert.Contains("communicationError=""DeviceDisconnected""", frame.Responses(0))
    End Sub

    <Fact>
    Public Sub TcpDriveProgramDownloadedUploadsAgain()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim reference As String = Nothing
            Dim channel As IFdtCommunication = TcpConnect(frame, port, reference)
            Dim ref As String = "communicationReference=""" & reference & """ "
            ' The drive program's private requests (functions 64h, 41h, 42h, 43h, 46h, 67h) as the drive DTM sends them.
            Assert.Contains("EzsqDownLoadReadyRsp", Transact(frame, channel, "<EzsqDownLoadReadyReq " & ref & "requestCode=""1"" frameCount=""00000001""/>"))
            Assert.Contains("EzsqDownLoadReqRsp", Transact(frame, channel, "<EzsqDownLoadReqReq " & ref & "programData=""0102030405060708""/>"))
            Assert.Contains("EzsqEepromReqRsp", Transact(frame, channel, "<EzsqEepromReqReq " & ref & "requestCode=""1"" requestParam=""1""/>"))
            Assert.Contains("frameCount=""00000001""", Transact(frame, channel, "<EzsqUpLoadReadyReq " & ref & "requestCode=""1""/>"))
            Assert.Contains("programData=""0102030405060708""", Transact(frame, channel, "<EzsqUpLoadReqReq " & ref & "requestCode=""1""/>"))
            ' A password set is reported as set.
            Assert.Contains("monitorState=""0001""", Transact(frame, channel, "<EzsqSetPasswordReq " & ref & "pwCtrlCode=""1"" password=""4142000000000000""/>"))
        End Using
    End Sub
End Class
