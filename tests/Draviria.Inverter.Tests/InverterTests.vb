Imports Draviria.Inverter

Public Class InverterTests

    Private Shared Function LoadWJ200() As INVInfoClass
        Dim inv As New INVInfoClass(Nothing)
        inv.SetPath(Path.Combine(AppContext.BaseDirectory, "Data", "WJ200.isf"))
        Assert.True(inv.Read())
        inv.InitValue_EX()
        Return inv
    End Function

    <Fact>
    Public Sub ReadsDeviceDefinitionIntoTables()
        Dim inv As INVInfoClass = LoadWJ200()
        Assert.Equal("WJ200", inv.INVInfo.InvClass)
        Dim a004 As INVInfoClass.ParamInfoTbl = inv.INVInfo.ParamInfo(inv.GetParamInfoIndex("A004"))
        ' Region 1 (d109 default) selects the first DefCondition line: 50 Hz.
        Assert.Equal(50.0, a004.DefaultValue)
        Assert.Equal(400.0, a004.MaxValue)
        Assert.Equal("002LF", inv.GetInvType(1, 2))
        Dim c001 As INVInfoClass.ParamInfoTbl = inv.INVInfo.ParamInfo(inv.GetParamInfoIndex("C001"))
        Assert.Equal("0:FW", c001.GetUserValueStringCulture())
        Assert.Equal(-1, inv.GetParamInfoIndex("X999"))
    End Sub

    <Fact>
    Public Sub MaxValueFollowsTheParameterItRefersTo()
        Dim inv As INVInfoClass = LoadWJ200()
        Dim i As Integer = inv.GetParamInfoIndex("F001")
        inv.INVInfo.ParamInfo(inv.GetParamInfoIndex("A004")).UserValue = 120
        Assert.Equal(120.0, inv.GetMaxValue(i, 0))
        Assert.True(inv.INVInfo.ParamInfo(i).ValidateValue(120))
        Assert.False(inv.INVInfo.ParamInfo(i).ValidateValue(120.5 + 1))
    End Sub

    <Fact>
    Public Sub ConvertsRegisterTextAndEditedText()
        Dim inv As INVInfoClass = LoadWJ200()
        Dim value As Double
        ' F001: 4 bytes, two decimal places.
        Assert.True(inv.ChangeReadData("F001", "00001770", 4, value, False))
        Assert.Equal(60.0, value)
        Dim p As INVInfoClass.ParamInfoTbl = inv.INVInfo.ParamInfo(inv.GetParamInfoIndex("A001"))
        Dim parsed As Double
        Assert.True(p.SetUserValueCulture("Modbus", parsed))
        Assert.Equal(3.0, parsed)
        Assert.False(p.SetUserValueCulture("not a value", parsed))
    End Sub

    <Fact>
    Public Sub BrokenDefinitionIsRefused()
        Dim file As String = Path.GetTempFileName()
        System.IO.File.WriteAllText(file, "[Inverter]" & vbCrLf & "Class = X" & vbCrLf & "[parameter]" & vbCrLf & "Identifier = P1" & vbCrLf & "AccessType = Sometimes" & vbCrLf, System.Text.Encoding.Unicode)
        Dim inv As New INVInfoClass(Nothing)
        inv.SetPath(file)
        Assert.False(inv.Read())
        inv.SetPath(file & ".missing")
        Assert.False(inv.Read())
    End Sub

    <Fact>
    Public Sub TraceFormulaIsComputed()
        Dim parameters As Dictionary(Of String, String) = Nothing
        Dim formula As String = "fver00 = ([UC-97] == 1) ? 400 : 200;return (([dA-30] * fver00 * 10) / 16384);"
        PdnParser.PdnParser.CollectParameter(formula, parameters)
        Assert.Equal(New String() {"UC-97", "dA-30"}, parameters.Keys)
        parameters("UC-97") = "1"
        parameters("dA-30") = "8192"
        Dim value As Double
        Assert.Equal(0, PdnParser.PdnParser.Interpret(PdnParser.PdnParser.ReplaceParameter(formula, parameters), value))
        Assert.Equal(2000.0, value)
        Assert.Equal(1, PdnParser.PdnParser.Interpret("return unknown + 1;", value))
        Assert.Throws(Of DivideByZeroException)(Function() PdnParser.PdnParser.Interpret("return 1 / 0;", value))
    End Sub

    <Fact>
    Public Sub OfflineChannelRefusesCommands()
        Dim channel As New DtmCommunication(Nothing, Nothing, "59629a40-285f-11db-a98b-0800200c9a66", Nothing)
        Dim value As Double
        Assert.False(channel.CommandRun(BasicCommunication.Commands.Reset))
        Assert.False(channel.CommandRun(BasicCommunication.Commands.GetData, "F001", value))
        Assert.Equal("Offline", channel.communicationError)
    End Sub

    <Fact>
    Public Sub DtmIsCreatedByItsProgId()
        Dim dtm As Object = CreateObject("Draviria.Inverter.FdtInterfaceImpl")
        Assert.IsAssignableFrom(Of Jigfdt.Fdt100.IDtm)(dtm)
        Assert.IsAssignableFrom(Of Draviria.DtmCustomInterface.IUserTemplate)(dtm)
        Assert.IsAssignableFrom(Of Draviria.MotorProgrammingInfo.IMotorProgrammingInfo)(dtm)
    End Sub

    <Fact>
    Public Sub ThirtyConfiguredModelsAreAllInTheInformation()
        ' Setting.ini with thirty models (the first one's keys under 02 .. 30, each named apart): the document passes 32767
        ' characters.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        My.Computer.FileSystem.CopyDirectory(Path.Combine(AppContext.BaseDirectory, "XmlTemplate"), Path.Combine(dir, "XmlTemplate"))
        Directory.CreateDirectory(Path.Combine(dir, "Data"))
        File.Copy(Path.Combine(AppContext.BaseDirectory, "Data", "WJ200.isf"), Path.Combine(dir, "Data", "WJ200.isf"))
        Dim ini As String = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Data", "Setting.ini")).Replace("INVCount=1", "INVCount=30")
        Dim first As String() = ini.Split(ControlChars.Lf).Where(Function(l) l.Contains("_01=")).ToArray()
        For n As Integer = 2 To 30
            ini &= String.Join(ControlChars.Lf, first.Select(Function(l) l.Replace("_01=", "_" & n.ToString("00") & "=") & If(l.StartsWith("INV_"), " " & n, ""))) & ControlChars.Lf
        Next
        File.WriteAllText(Path.Combine(dir, "Data", "Setting.ini"), ini)
        Dim installPath As String = SharedResource.installPath
        SharedResource.installPath = dir & "\"
        Try
            Dim info As String = DirectCast(New FdtInterfaceImpl(), Jigfdt.Fdt100.IDtmInformation).GetInformation()
            Assert.Equal(30, info.Split(New String() {"<fdt:DtmDeviceType "}, StringSplitOptions.None).Length - 1)
        Finally
            SharedResource.installPath = installPath
        End Try
    End Sub

    <Fact>
    Public Sub AValueIsShownAsItsDefault()
        ' Parameters of a drive added offline under Modbus-TCP, at their defaults: the value's text and the default's
        ' match, so Compare to default value finds no difference. F002 has two decimal places.
        Dim frame As New FakeFrame()
        DriveOnlineTests.NewModbusDtm(frame, "59629a41-285f-11db-a98b-0800200c9a66")
        Dim drive As Object = DriveOnlineTests.NewDriveDtm(frame, "59629a41-285f-11db-a98b-0800200c9a66", 502)
        Dim parameters As New Draviria.DeviceSchema.DTMParameterSchema()
        parameters.Deserialize(DirectCast(drive, Jigfdt.Fdt100.IDtmParameter).GetParameters("FDT"))
        Dim f002 = parameters.VariableList("F002")
        Assert.Equal("%12.2lf", DirectCast(f002.Value.GroupInValue, Draviria.DeviceSchema.Fdt_Variant).displayFormat)
        Assert.EndsWith("[default=10.00]", f002.descriptor)
        ' A001 (a menu, at its default): its entry and its default text have the same name.
        Dim a001 = parameters.VariableList("A001")
        Dim entry = DirectCast(DirectCast(a001.Value.GroupInValue, Draviria.DeviceSchema.Fdt_Variant).GroupInVariant, Draviria.DeviceSchema.Fdt_EnumeratorVariable).Variable.EnumeratorEntry
        Assert.EndsWith("[default=" & entry.name & "]", a001.descriptor)
    End Sub

    <Fact>
    Public Sub ListWithAnUnclosedQuoteIsStillSplit()
        ' A list value whose opening quote is never closed is split at its comma; reading it must end.
        Dim file As String = Path.GetTempFileName()
        System.IO.File.WriteAllText(file, "[Inverter]" & vbCrLf & "Class = X" & vbCrLf & "InvTypeList = ""002LF,004LF" & vbCrLf, System.Text.Encoding.Unicode)
        Dim inv As New INVInfoClass(Nothing)
        inv.SetPath(file)
        Dim reading As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() inv.Read())
        Assert.True(reading.Wait(TimeSpan.FromSeconds(20)))
        Assert.Equal(New String() {"002LF", "004LF"}, inv.INVInfo.InvTypeList)
    End Sub

    <Fact>
    Public Sub PercentUnitIsShownAsText()
        ' The unit is appended to the value's format; a percent sign in it must not scale the value.
        Dim p As New INVInfoClass.ParamInfoTbl()
        p.DecimalPlaces = 1
        p.Unit = "%"
        Assert.Equal("12.5%", (12.5).ToString(p.GetStringFormat(True), Globalization.CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub ATemplateSavedToTheProjectKeepsItsValueWhenLaterEditsAreClosedUnsaved()
        Dim frame As New FakeFrame()
        DriveOnlineTests.NewModbusDtm(frame, "59629a41-285f-11db-a98b-0800200c9a66")
        Dim templates = DirectCast(DriveOnlineTests.NewDriveDtm(frame, "59629a41-285f-11db-a98b-0800200c9a66", 502), Draviria.DtmCustomInterface.IUserTemplate)
        Dim id As String = Guid.NewGuid().ToString()
        Assert.Equal(Draviria.DtmCustomInterface.UserTmplResult.OK, templates.OpenTemplate(id))
        Assert.Equal(Draviria.DtmCustomInterface.UserTmplResult.OK, templates.AddTemplateItem(New String() {"F002"}, False))
        Assert.Equal(Draviria.DtmCustomInterface.UserTmplResult.OK, templates.WriteTemplateValue("F002", "15"))
        Assert.Equal(Draviria.DtmCustomInterface.UserTmplResult.OK, templates.SaveTemplate())
        ' Edited again, then closed without saving: the project keeps the saved 15.
        Assert.Equal(Draviria.DtmCustomInterface.UserTmplResult.OK, templates.WriteTemplateValue("F002", "20"))
        templates.CloseTemplate(id)
        Assert.Equal("15", templates.GetTemplateItems(id).Single().TemplateValue.Trim().Split("."c)(0))
    End Sub
End Class
