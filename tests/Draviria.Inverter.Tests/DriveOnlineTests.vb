Imports System.Text.RegularExpressions
Imports Draviria.DeviceSchema
Imports Jigfdt.COMInterop
Imports Jigfdt.Fdt100

' The test classes answer and close the windows they find open, so they run one after another, never side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The drive DTM online through the Modbus DTM's TCP (or RTU) channel to the stand-in drive (bin/DriveSim.exe), both
''' made as the frame makes them: by ProgId, InitNew, Environment and InitNew with the device type.
''' </summary>
Public Class DriveOnlineTests
    Const TcpUuid As String = "59629a41-285f-11db-a98b-0800200c9a66"
    Const SerialUuid As String = "59629a40-285f-11db-a98b-0800200c9a66"
    Const UsbUuid As String = "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2"
    Const A001 As String = "FDT/DtmDevice/ExportedVariables/fdt:DtmVariables[@name='A']/fdt:DtmVariable[@name='A001']"

    ''' <summary>The Modbus DTM with its channel for protocol, opened; a serial one on portName.</summary>
    Friend Shared Function NewModbusDtm(frame As FakeFrame, protocol As String, Optional portName As String = Nothing) As Object
        Dim dtm As Object = CreateObject("Draviria.ModbusComm.CommMainImpl")
        DirectCast(dtm, UCOMIPersistStreamInit).InitNew()
        Assert.True(DirectCast(dtm, IDtm).Environment("comm", frame))
        Assert.True(DirectCast(dtm, IDtm).InitNew(FakeFrame.InitDocument("Modbus", protocol)))
        If portName IsNot Nothing Then
            ' The serial settings: the port of the stand-in drive.
            Dim doc As String = DirectCast(dtm, IDtmParameter).GetParameters("FDT")
            doc = Regex.Replace(doc, "(name=""PortName""[\s\S]*?string="")[^""]*""", "${1}" & portName & """")
            Assert.True(DirectCast(dtm, IDtmParameter).SetParameters("FDT", doc))
        End If
        Assert.True(DirectCast(dtm, IDtm).SetCommunication(Nothing))
        Return dtm
    End Function

    ''' <summary>
    ''' The WJ200 DTM as the scan's AUTO adding makes it (type, region, capacity and voltage from the variants the scan
    ''' read, so no type dialog), its bus address set to the stand-in on this machine.
    ''' </summary>
    Friend Shared Function NewDriveDtm(frame As FakeFrame, protocol As String, port As Integer) As Object
        Dim dtm As Object = CreateObject("Draviria.Inverter.FdtInterfaceImpl")
        DirectCast(dtm, UCOMIPersistStreamInit).InitNew()
        Assert.True(DirectCast(dtm, IDtm).Environment("drive", frame))
        ' GetParameters rewrites the path of the device type's first icon, so the type carries one.
        Dim init As String = FakeFrame.InitDocument("WJ200(Ver.3.x,3.xE)", protocol).Replace("</fdt:BusCategories>",
            "</fdt:BusCategories><fdt:DeviceIcon fdt:path=""HostPC.ico""/><fdt:DeviceTypeVariants>" &
            "<fdt:DeviceTypeVariant orderCode=""d105"" deviceTypeVariant=""0001""/><fdt:DeviceTypeVariant orderCode=""d109"" deviceTypeVariant=""0001""/>" &
            "<fdt:DeviceTypeVariant orderCode=""d104"" deviceTypeVariant=""0001""/><fdt:DeviceTypeVariant orderCode=""d103"" deviceTypeVariant=""0001""/>" &
            "</fdt:DeviceTypeVariants>")
        Assert.True(DirectCast(dtm, IDtm).InitNew(init))
        Dim bus As String = DirectCast(dtm, IDtmParameter).GetParameters("FDT")
        bus = Regex.Replace(bus, "tcpAddress=""[^""]*""", "tcpAddress=""127.0.0.1""")
        bus = Regex.Replace(bus, "tcpPort=""[^""]*""", "tcpPort=""" & port & """")
        bus = Regex.Replace(bus, "(<SlaveAddress[^>]*slaveAddress="")[^""]*""", "${1}1""")
        Assert.True(DirectCast(dtm, IDtmParameter).SetParameters("FDT/DtmDevice/BusInformation", bus))
        frame.Child = DirectCast(dtm, IDtm)
        Return dtm
    End Function

    ''' <summary>The drive DTM under the Modbus DTM's channel, connected (Configuration > Connect).</summary>
    Friend Shared Function Connect(frame As FakeFrame, port As Integer, ByRef drive As Object, Optional serialPort As String = Nothing) As Boolean
        Dim comm As Object = NewModbusDtm(frame, If(serialPort Is Nothing, TcpUuid, SerialUuid), serialPort)
        drive = NewDriveDtm(frame, If(serialPort Is Nothing, TcpUuid, SerialUuid), port)
        Dim channel As Object = DirectCast(comm, IDtmChannel).GetChannels().Cast(Of IFdtChannel)().Single()
        DirectCast(channel, IFdtChannelSubTopology).OnAddChild("drive")
        Return DirectCast(drive, IDtm).SetCommunication(DirectCast(channel, IFdtCommunication))
    End Function

    Friend Shared Function ValueOf(drive As Object, id As String) As String
        Dim parameters As New DTMParameterSchema()
        parameters.Deserialize(DirectCast(drive, IDtmParameter).GetParameters("FDT"))
        Return CStr(DirectCast(parameters.VariableList(id).Value.GroupInValue, Fdt_Variant).ToValue())
    End Function

    <Fact>
    Public Sub ConnectAndUploadAllReadTheDrivesValues()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            sim.Command("set 1201 3")
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(Connect(frame, port, drive))
            Assert.True(DirectCast(drive, IDtmOnlineParameter).UploadRequest("up", "FDT"))
            Assert.Equal("upload up True", frame.WaitReport("upload up"))
            Assert.Equal("3:Modbus", ValueOf(drive, "A001"))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadedValueIsOnTheDrive()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(Connect(frame, port, drive))
            ' A003 (base frequency, register 1203h) edited to 45 Hz (at most A004, 50 Hz in region 1), then downloaded alone.
            Const a003 As String = "FDT/DtmDevice/ExportedVariables/fdt:DtmVariables[@name='A']/fdt:DtmVariable[@name='A003']"
            Dim doc As String = DirectCast(drive, IDtmParameter).GetParameters("FDT")
            doc = Regex.Replace(doc, "(<fdt:DtmVariable name=""A003""[\s\S]*?<fdt:NumberData number="")[^""]*""", "${1}45""")
            Assert.True(DirectCast(drive, IDtmParameter).SetParameters(a003, doc))
            Assert.True(DirectCast(drive, IDtmOnlineParameter).DownloadRequest("down", a003))
            Assert.Equal("download down True", frame.WaitReport("download down"))
            ' On the drive in RAM; its EEPROM still holds the old value.
            Assert.Equal("45 60", sim.Command("get 1203"))
        End Using
    End Sub

    <Fact>
    Public Sub ADownloadOfASelectionNamingAParameterTwiceReportsItsFailure()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(Connect(frame, port, drive))
            Assert.True(DirectCast(drive, IDtmOnlineParameter).DownloadRequest("twice", A001 & "|" & A001))
            Assert.Equal("download twice False", frame.WaitReport("download twice"))
        End Using
    End Sub

    <Fact>
    Public Sub OverModbusRtuAValueIsReadAndABrokenCrcFailsTheRead()
        Using sim As New DriveSimProcess("--rtu", "COM44", "--unit", "1")
            sim.Command("set 1201 3")
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(Connect(frame, 0, drive, "/tmp/draviria-COM44"))
            Assert.True(DirectCast(drive, IDtmOnlineParameter).UploadRequest("up", A001))
            Assert.Equal("upload up True", frame.WaitReport("upload up"))
            Assert.Equal("3:Modbus", ValueOf(drive, "A001"))
            ' Every answer with a wrong CRC: the read fails.
            sim.Command("badcheck 100")
            Assert.True(DirectCast(drive, IDtmOnlineParameter).UploadRequest("bad", A001))
            Assert.Equal("upload bad False", frame.WaitReport("upload bad"))
        End Using
    End Sub

    <Fact>
    Public Sub OverModbusUsbTheDrivesSafetyReplyComesBack()
        Dim serial As Integer = New Random().Next(100, 1000)
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & DriveSimProcess.FreePort(), "--usb", "USB" & serial)
            Dim frame As New FakeFrame()
            Dim comm As Object = NewModbusDtm(frame, UsbUuid)
            Dim drive As Object = NewDriveDtm(frame, UsbUuid, 0)
            ' The drive's USB address: the stand-in's link of this serial number.
            Dim bus As String = DirectCast(drive, IDtmParameter).GetParameters("FDT")
            bus = Regex.Replace(bus, "slaveId=""1188/141/\d+""", "slaveId=""1188/141/" & serial & """")
            Assert.True(DirectCast(drive, IDtmParameter).SetParameters("FDT/DtmDevice/BusInformation", bus))
            Dim channel As Object = DirectCast(comm, IDtmChannel).GetChannels().Cast(Of IFdtChannel)().Single()
            DirectCast(channel, IFdtChannelSubTopology).OnAddChild("drive")
            Assert.True(DirectCast(drive, IDtm).SetCommunication(DirectCast(channel, IFdtCommunication)))
            ' The safety tool's first frame (PC access start) through the drive DTM's safety transaction: finished
            ' only when the drive's reply has come back to it.
            Dim safety As New Draviria.InvSafetyParameter.SafetyTransferChannel(DirectCast(drive, Draviria.InvSafetyTransaction.IInvSafetyTransaction))
            Dim accessStart As Reflection.MethodInfo = GetType(Draviria.InvSafetyParameter.SafetyTransferChannel).GetMethod("FsCmdPcAccessStart", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Assert.True(CBool(accessStart.Invoke(safety, New Object() {False, CByte(0)})))
        End Using
    End Sub

    ''' <summary>
    ''' Invokes a function of the drive DTM as the frame's menu does. Its modal dialog is answered as a user would: OK
    ''' once it is enabled, then closed when the function has reported back. Returns that report, and in dialogText
    ''' the type names and control texts of the dialogs seen.
    ''' </summary>
    Friend Shared Function RunWithDialogs(frame As FakeFrame, run As Func(Of Boolean), ByRef dialogText As String, Optional reportPrefix As String = Nothing) As Boolean
        Dim seen As New Text.StringBuilder()
        Dim clicked As New HashSet(Of Form)
        Dim limit As DateTime = DateTime.Now.AddSeconds(30)
        Dim result As Boolean
        Using answer As New Timer() With {.Interval = 200}
            AddHandler answer.Tick,
                Sub()
                    For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                        seen.Append(dialog.GetType().Name).Append("|")
                        For Each c As Control In dialog.Controls
                            seen.Append(c.Text).Append("|")
                        Next
                        Dim ok As Button = dialog.Controls.Find("ButtonOK", True).OfType(Of Button)().FirstOrDefault()
                        If ok Is Nothing Then ok = dialog.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK)
                        Dim reported As Boolean = reportPrefix IsNot Nothing AndAlso frame.Reports.ToArray().Any(Function(r) r.StartsWith(reportPrefix))
                        If reported OrElse DateTime.Now > limit OrElse ok Is Nothing Then
                            dialog.Close()
                        ElseIf ok.Enabled AndAlso clicked.Add(dialog) Then
                            ok.PerformClick()
                        End If
                    Next
                End Sub
            answer.Start()
            result = run()
        End Using
        dialogText = seen.ToString()
        Return result
    End Function

    <Fact>
    Public Sub StoreToEepromKeepsTheDrivesValues()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(Connect(frame, port, drive))
            sim.Command("set 1201 3")
            Dim text As String = Nothing
            ' Function 3: Store (RAM to EEPROM).
            RunWithDialogs(frame, Function() DirectCast(drive, IDtm).InvokeFunctionRequest("store", FakeFrame.FunctionCall(3)), text, "function store")
            Assert.Equal("function store True", frame.WaitReport("function store"))
            Assert.Equal("3 3", sim.Command("get 1201"))
        End Using
    End Sub

    <Fact>
    Public Sub ResetIsAcknowledgedByTheDrive()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(Connect(frame, port, drive))
            Dim text As String = Nothing
            ' Function 4: Reset, confirmed with OK.
            RunWithDialogs(frame, Function() DirectCast(drive, IDtm).InvokeFunctionRequest("reset", FakeFrame.FunctionCall(4)), text, "function reset")
            Assert.Equal("function reset True", frame.WaitReport("function reset"))
        End Using
    End Sub

    <Fact>
    Public Sub DisconnectTakesTheDriveOffline()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(Connect(frame, port, drive))
            Assert.True(DirectCast(drive, IDtm).PrepareToReleaseCommunication())
            Assert.NotNull(frame.WaitReport("released drive"))
            Assert.False(DirectCast(drive, IDtmOnlineParameter).UploadRequest("after", A001))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithoutTheDriveShowsTheConnectErrorAndReturns()
        Dim frame As New FakeFrame()
        Dim drive As Object = Nothing
        Dim text As String = Nothing
        Dim started As DateTime = DateTime.Now
        Assert.False(RunWithDialogs(frame, Function() Connect(frame, DriveSimProcess.FreePort(), drive), text))
        ' The code's message box (its text is drawn, not held by a control).
        Assert.Contains("MessageBox", text)
        Assert.True(DateTime.Now < started.AddSeconds(20))
    End Sub

    <Fact>
    Public Sub AfterARefusedConnectTheCorrectedAddressConnects()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim comm As Object = NewModbusDtm(frame, TcpUuid)
            Dim drive As Object = NewDriveDtm(frame, TcpUuid, port)
            Dim channel As Object = DirectCast(comm, IDtmChannel).GetChannels().Cast(Of IFdtChannel)().Single()
            ' Not yet the channel's child: its ConnectRequest throws, and the connect is refused.
            Assert.False(DirectCast(drive, IDtm).SetCommunication(DirectCast(channel, IFdtCommunication)))
            DirectCast(channel, IFdtChannelSubTopology).OnAddChild("drive")
            ' A mistyped IP address: the channel refuses the connect.
            Dim bus As String = DirectCast(drive, IDtmParameter).GetParameters("FDT")
            Assert.True(DirectCast(drive, IDtmParameter).SetParameters("FDT/DtmDevice/BusInformation", bus.Replace("tcpAddress=""127.0.0.1""", "tcpAddress=""127.0.0.300""")))
            Assert.False(DirectCast(drive, IDtm).SetCommunication(DirectCast(channel, IFdtCommunication)))
            ' Corrected, the next connect goes online.
            Assert.True(DirectCast(drive, IDtmParameter).SetParameters("FDT/DtmDevice/BusInformation", bus))
            Assert.True(DirectCast(drive, IDtm).SetCommunication(DirectCast(channel, IFdtCommunication)))
            Assert.True(DirectCast(drive, IDtmOnlineParameter).UploadRequest("up", A001))
            Assert.Equal("upload up True", frame.WaitReport("upload up"))
        End Using
    End Sub

    <Fact>
    Public Sub MonitorReadsShowLiveValues()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(Connect(frame, port, drive))
            Const selection As String = "<FDT xmlns=""x-schema:DTMItemListSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><DtmItemSelectionList><DtmItemSelection id=""A003""/></DtmItemSelectionList></FDT>"
            Assert.True(DirectCast(drive, IDtmSingleDeviceDataAccess).ReadRequest("read-1", selection))
            Assert.Contains("number=""60""", frame.WaitReport("read read-1"))
            ' Changed at the drive: the next read shows it.
            sim.Command("set 1203 40")
            Assert.True(DirectCast(drive, IDtmSingleDeviceDataAccess).ReadRequest("read-2", selection))
            Assert.Contains("number=""40""", frame.WaitReport("read read-2"))
        End Using
    End Sub
End Class
