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
End Class
