Imports Draviria.DeviceSchema
Imports Draviria.InverterOperatorComm
Imports Jigfdt.COMInterop
Imports Jigfdt.Fdt100
Imports Xunit

Public Class InverterOperatorCommTests
    Const OperatorUuid As String = "45680831-E2ED-4f7e-AC84-67C093307127"

    ''' <summary>The operator-link DTM made as the frame makes it: by its ProgId, then InitNew, Environment and InitNew(device type).</summary>
    Private Shared Function NewDtm(frame As FakeFrame) As Object
        Dim dtm As Object = CreateObject("Draviria.InverterOperatorComm.CommMainImpl")
        DirectCast(dtm, UCOMIPersistStreamInit).InitNew()
        Assert.True(DirectCast(dtm, IDtm).Environment("tag-1", frame))
        Assert.True(DirectCast(dtm, IDtm).InitNew(FakeFrame.InitDocument("Inverter Operator Communication", OperatorUuid)))
        Return dtm
    End Function

    <Fact>
    Public Sub ComPortIsConfiguredSavedAndLoadedOffline()
        Dim frame As New FakeFrame()
        Dim dtm As Object = NewDtm(frame)

        ' The catalog reads name, vendor, version and protocols from the information document.
        Dim info As New DTMInformationSchema()
        info.Deserialize(DirectCast(dtm, IDtmInformation).GetInformation())
        Dim dtmInfo As DTMInformationSchemaDtmInfo = DirectCast(info.Items(0), DTMInformationSchemaFDT).DtmInfo
        Assert.Equal("Draviria", dtmInfo.VersionInformation(0).vendor)
        Assert.Equal(OperatorUuid, dtmInfo.DtmDeviceTypes(0).DtmDeviceType(0).BusCategories(0).BusCategory(0).busCategory, ignoreCase:=True)

        ' The connection settings control: choose COM3 and set it.
        Using host As New Form()
            Dim control As New ConnectSettingControl()
            host.Controls.Add(control)
            host.Show()
            Assert.True(control.Init("invoke-1", FakeFrame.FunctionCall(1), DirectCast(dtm, IDtm)))
            Dim port As ComboBox = DirectCast(control.Controls.Find("ComNoCmb", True)(0), ComboBox)
            port.SelectedIndex = port.Items.Add("COM3")
            DirectCast(control.Controls.Find("SetBtn", True)(0), Button).PerformClick()
        End Using
        Assert.Contains("(COM3)", DirectCast(dtm, IDtmParameter).GetParameters("FDT"))

        Dim saved As New MemoryComStream()
        DirectCast(dtm, UCOMIPersistStreamInit).Save(saved, True)
        Dim loaded As Object = CreateObject("Draviria.InverterOperatorComm.CommMainImpl")
        DirectCast(loaded, UCOMIPersistStreamInit).Load(New MemoryComStream(saved.ToArray()))
        DirectCast(loaded, IDtm).Environment("tag-2", frame)
        Assert.Contains("(COM3)", DirectCast(loaded, IDtmParameter).GetParameters("FDT"))
    End Sub

    <Fact>
    Public Sub AutoPortAnswersATransactionWithTheVirtualOpenError()
        Dim frame As New FakeFrame()
        Dim dtm As Object = NewDtm(frame)
        Assert.True(DirectCast(dtm, IDtm).SetCommunication(Nothing))
        Dim channel As Object = DirectCast(dtm, IDtmChannel).GetChannels().Cast(Of IFdtChannel)().Single()
        DirectCast(channel, IFdtChannelSubTopology).OnAddChild("device-1")

        Dim communication As IFdtCommunication = DirectCast(channel, IFdtCommunication)
        Assert.True(communication.ConnectRequest(frame, "invoke-1", OperatorUuid, "<FDT><ConnectRequest fdt:systemTag=""device-1""/></FDT>"))
        Assert.True(frame.ResponseArrived.WaitOne(5000))
        Dim reference As String = Text.RegularExpressions.Regex.Match(frame.Responses(0), "communicationReference=""([^""]+)""").Groups(1).Value

        ' AUTO opens no port, so every try fails with status 10 and that code is answered.
        Assert.True(communication.TransactionRequest("invoke-2", "<FDT><TransactionRequest communicationReference=""" & reference & """ headerByte=""0122020020"" textByte=""0200000000""/></FDT>"))
        Assert.True(frame.ResponseArrived.WaitOne(5000))
        Assert.Contains("errorCode=""10""", frame.Responses(1))
    End Sub

    ''' <summary>The DTM set to COMn in its settings control, online, with device-1 connected; reference gets its communication reference.</summary>
    Private Shared Function ConnectDevice(frame As FakeFrame, comNo As Integer, ByRef online As Boolean, ByRef reference As String) As IFdtCommunication
        Dim dtm As Object = NewDtm(frame)
        Using host As New Form()
            Dim control As New ConnectSettingControl()
            host.Controls.Add(control)
            host.Show()
            Assert.True(control.Init("invoke-1", FakeFrame.FunctionCall(1), DirectCast(dtm, IDtm)))
            Dim port As ComboBox = DirectCast(control.Controls.Find("ComNoCmb", True)(0), ComboBox)
            port.SelectedIndex = port.Items.Add("COM" & comNo)
            DirectCast(control.Controls.Find("SetBtn", True)(0), Button).PerformClick()
        End Using
        online = DirectCast(dtm, IDtm).SetCommunication(Nothing)
        Dim channel As Object = DirectCast(dtm, IDtmChannel).GetChannels().Cast(Of IFdtChannel)().Single()
        DirectCast(channel, IFdtChannelSubTopology).OnAddChild("device-1")
        Dim communication As IFdtCommunication = DirectCast(channel, IFdtCommunication)
        Assert.True(communication.ConnectRequest(frame, "invoke-connect", OperatorUuid, "<FDT><ConnectRequest fdt:systemTag=""device-1""/></FDT>"))
        Dim response As String = WaitResponse(frame, 0)
        reference = Text.RegularExpressions.Regex.Match(response, "communicationReference=""([^""]+)""").Groups(1).Value
        Return communication
    End Function

    Private Shared Function WaitResponse(frame As FakeFrame, index As Integer) As String
        Do While frame.Responses.Count <= index
            Assert.True(frame.ResponseArrived.WaitOne(10000), "no response")
        Loop
        Return frame.Responses(index)
    End Function

    ''' <summary>One command (header and text in hex) and the channel's response document.</summary>
    Private Shared Function Transact(frame As FakeFrame, communication As IFdtCommunication, reference As String, header As String, text As String) As String
        Dim index As Integer = frame.Responses.Count
        Assert.True(communication.TransactionRequest("invoke-" & index, "<FDT><TransactionRequest communicationReference=""" & reference & """ headerByte=""" & header & """ textByte=""" & text & """/></FDT>"))
        Return WaitResponse(frame, index)
    End Function

    ' READ (22h) of register 1201h (A001): header SOH 22 0002 BCC, text STX 01 12 BCC.
    Const ReadA001Header As String = "0122020020", ReadA001Text As String = "02011213"

    <Fact>
    Public Sub ValueWrittenOverTheOperatorLinkReadsBack()
        Using drive As New DriveSimProcess("--operator", "COM41")
            Dim frame As New FakeFrame()
            Dim online As Boolean, reference As String = Nothing
            Dim communication As IFdtCommunication = ConnectDevice(frame, 41, online, reference)
            Assert.True(online)
            Assert.NotEmpty(reference)
            ' The drive answers with its header (ACK, status 0, length 2) and the value 2 low byte first.
            Dim response As String = Transact(frame, communication, reference, ReadA001Header, ReadA001Text)
            Assert.Contains("headerByte=""0600020002""", response)
            Assert.Contains("textByte=""02020002""", response)
            ' COPY (21h): register 1201h := 3, then read back.
            Assert.Contains("TransactionResponse", Transact(frame, communication, reference, "0121040025", "020112030010"))
            Assert.Contains("textByte=""02030003""", Transact(frame, communication, reference, ReadA001Header, ReadA001Text))
        End Using
    End Sub

    <Fact>
    Public Sub UnansweredOrBrokenHeaderGivesTheLinkErrorAfterThreeTries()
        Using drive As New DriveSimProcess("--operator", "COM42")
            Dim frame As New FakeFrame()
            Dim online As Boolean, reference As String = Nothing
            Dim communication As IFdtCommunication = ConnectDevice(frame, 42, online, reference)
            ' No ACK to the header: 102 (TxHedResTimeout).
            drive.Command("silent 3")
            Assert.Contains("errorCode=""102""", Transact(frame, communication, reference, ReadA001Header, ReadA001Text))
            ' A reply header whose BCC is wrong: 204 (RxHedBccError).
            drive.Command("badcheck 3")
            Assert.Contains("errorCode=""204""", Transact(frame, communication, reference, ReadA001Header, ReadA001Text))
            ' The link works again afterwards.
            Assert.Contains("textByte=""02020002""", Transact(frame, communication, reference, ReadA001Header, ReadA001Text))
        End Using
    End Sub

    <Fact>
    Public Sub ScanFindsTheDrivesModelOnTheLink()
        Using drive As New DriveSimProcess("--operator", "COM71")
            Dim frame As New FakeFrame()
            Dim online As Boolean, reference As String = Nothing
            Dim channel As Object = ConnectDevice(frame, 71, online, reference)
            Assert.True(DirectCast(channel, IFdtChannelSubTopology).ScanRequest("scan-1"))
            Dim report As String = frame.WaitReport("scan scan-1")
            Assert.Contains("fdt:manufacturerId=""999"" fdt:deviceTypeId=""1"" fdt:subDeviceType=""WJ200""", report)
            ' The drive DTM takes its model, region, capacity and voltage from these variants.
            Assert.Contains("orderCode=""d105"" deviceTypeVariant=""0001""", report)
            Assert.Contains("orderCode=""d103"" deviceTypeVariant=""0001""", report)
        End Using
    End Sub

    <Fact>
    Public Sub SettingAVariableTheDocumentLacksFailsWithAMessage()
        Dim frame As New FakeFrame()
        Dim dtm As Object = NewDtm(frame)
        Dim document As String = DirectCast(dtm, IDtmParameter).GetParameters("FDT")
        Assert.False(DirectCast(dtm, IDtmParameter).SetParameters("FDT/DtmDevice/ExportedVariables/fdt:DtmVariables[@name='Other']", document))
        Assert.Contains(frame.Messages, Function(m) m.Contains("Incorrect name"))
    End Sub

    <Fact>
    Public Sub WithoutTheDriveThePortDoesNotOpenAndConnectFails()
        Dim frame As New FakeFrame()
        Dim online As Boolean, reference As String = Nothing
        ConnectDevice(frame, 49, online, reference)
        Assert.False(online)
        Assert.Contains("connectionFailed", frame.Responses(0))
    End Sub
End Class
