using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using Draviria.DeviceSchema;
using Xunit;

public class DeviceSchemaTests
{
    const string Ns = " xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\"";

    static DeviceSchemaTests()
    {
        // The part's own Schemas folder is copied beside the test assembly.
        XdrSchemaXmlDocument.SchemaPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schemas") + Path.DirectorySeparatorChar;
    }

    [Fact]
    public void InitDocumentCarriesTheDeviceTypeToTheNewDtm()
    {
        // As the frame writes it when adding a DTM, and as the DTM reads it in InitNew.
        Fdt_DtmDeviceType type = new Fdt_DtmDeviceType();
        type.manufacturerId = 7; type.manufacturerIdSpecified = true;
        type.VersionInformation = new[] { new Fdt_VersionInformation { name = "INV-A" } };
        type.BusCategories = new[] { new Fdt_BusCategories { BusCategory = new[] { new Fdt_BusCategory { busCategory = "0b5d7b4e" } } } };
        DTMInitSchema init = new DTMInitSchema();
        init.Items = new DTMInitSchemaFDT();
        init.Items.DtmDeviceType = new[] { type };

        DTMInitSchema read = new DTMInitSchema();
        read.Deserialize(init.SerializeXdr());

        Fdt_DtmDeviceType got = Assert.Single(read.Items.DtmDeviceType);
        Assert.Equal(7u, got.manufacturerId);
        Assert.Equal("INV-A", got.VersionInformation[0].name);
        Assert.Equal("0b5d7b4e", got.BusCategories[0].BusCategory[0].busCategory);
    }

    [Fact]
    public void InformationDocumentGivesVersionsAndDeviceTypes()
    {
        DTMInformationSchema info = new DTMInformationSchema();
        info.Deserialize("<FDT xmlns=\"x-schema:DTMInformationSchema.xml\"" + Ns + "><DtmInfo>"
            + "<FDTVersion major=\"1\" minor=\"2\"/><fdt:VersionInformation fdt:name=\"Inverter\" fdt:vendor=\"Draviria\"/>"
            + "<DtmDeviceTypes><fdt:DtmDeviceType fdt:deviceTypeId=\"12\"/><fdt:DtmDeviceType fdt:deviceTypeId=\"13\"/></DtmDeviceTypes>"
            + "</DtmInfo></FDT>");

        DTMInformationSchemaDtmInfo dtm = ((DTMInformationSchemaFDT)Assert.Single(info.Items)).DtmInfo;
        Assert.True(dtm.FDTVersion[0].majorSpecified && dtm.FDTVersion[0].major == 1 && dtm.FDTVersion[0].minor == 2);
        Assert.False(dtm.FDTVersion[0].releaseSpecified);
        Assert.Equal("Draviria", dtm.VersionInformation[0].vendor);
        Assert.Equal(new uint[] { 12, 13 }, Array.ConvertAll(dtm.DtmDeviceTypes[0].DtmDeviceType, t => t.deviceTypeId));
    }

    [Fact]
    public void ParameterDocumentFlattensNestedVariablesAndReadsTheirValues()
    {
        DTMParameterSchema parameters = new DTMParameterSchema();
        parameters.Deserialize("<FDT xmlns=\"x-schema:DTMParameterSchema.xml\"" + Ns + ">"
            + "<fdt:DtmDeviceType fdt:deviceTypeId=\"5\"/><DtmDevice><ExportedVariables>"
            + "<fdt:DtmVariables fdt:name=\"all\"><fdt:DtmVariables fdt:name=\"drive\">"
            + "<fdt:DtmVariable fdt:name=\"accel\"><fdt:Value><fdt:Variant fdt:dataType=\"int\" fdt:byteLength=\"2\"><fdt:NumberData fdt:number=\"-5\"/></fdt:Variant></fdt:Value></fdt:DtmVariable>"
            + "</fdt:DtmVariables></fdt:DtmVariables>"
            + "</ExportedVariables></DtmDevice></FDT>");

        Assert.Equal(5u, parameters.CurrentDeviceType.deviceTypeId);
        Assert.Equal(new[] { "all", "drive" }, parameters.VariablesList.Keys);
        Fdt_Variant accel = (Fdt_Variant)parameters.VariableList["accel"].Value.GroupInValue;
        Assert.Equal((short)-5, accel.ToValue());
        Assert.True(accel.ValueEquals((short)-5));
        Assert.False(accel.ValueEquals(-5));   // an int is not the 2-byte value held
        Assert.True(accel.SetValue(40));
        Assert.Equal((short)40, accel.ToValue());
    }

    [Fact]
    public void QueryFunctionFindsTheFunctionById()
    {
        DTMFunctionsSchema functions = new DTMFunctionsSchema();
        functions.Deserialize("<FDT xmlns=\"x-schema:DTMFunctionsSchema.xml\"" + Ns + "><Functions>"
            + "<Function functionId=\"2\" hasGUI=\"1\"/><Function functionId=\"3\" hasGUI=\"0\"/>"
            + "</Functions></FDT>");

        DTMFunctionsSchemaFunction found = Assert.IsType<DTMFunctionsSchemaFunction>(functions.QueryFunction("3"));
        Assert.Equal(0, found.hasGUI);
        Assert.Null(functions.QueryFunction("9"));
    }

    [Fact]
    public void ChannelFunctionsDocumentReadsStatusAndIcon()
    {
        DTMChannelFunctionsSchema channel = new DTMChannelFunctionsSchema();
        channel.Deserialize("<FDT xmlns=\"x-schema:DTMChannelFunctionsSchema.xml\"" + Ns + "><Functions>"
            + "<Function functionId=\"4\"><Icon path=\"scan.ico\"/><Status enabled=\"0\"/></Function>"
            + "</Functions></FDT>");

        DTMChannelFunctionsSchemaFunctions list = ((DTMChannelFunctionsSchemaFDT)channel.Items[0]).Functions[0];
        DTMChannelFunctionsSchemaFunction function = (DTMChannelFunctionsSchemaFunction)Assert.Single(list.GroupSingle);
        Assert.Equal("scan.ico", function.Icon[0].path);
        Assert.True(function.Status[0].enabledSpecified);
        Assert.Equal(0, function.Status[0].enabled);
    }

    [Fact]
    public void FunctionCallDocumentGivesTheCalledFunctionId()
    {
        DTMFunctionCallSchema call = new DTMFunctionCallSchema();
        call.Deserialize("<FDT xmlns=\"x-schema:DTMFunctionCallSchema.xml\"" + Ns + "><FDTFunctionCall functionId=\"6\"/></FDT>");

        Assert.True(call.Items[0].FDTFunctionCall[0].functionIdSpecified);
        Assert.Equal(6, call.Items[0].FDTFunctionCall[0].functionId);
    }

    [Fact]
    public void ReadTemplateListsTheRequestedItems()
    {
        DTMItemListSchema request = new DTMItemListSchema();
        request.MakeReadTemplate(new[] { "speed", "torque" });

        DTMItemListSchema read = new DTMItemListSchema();
        read.Deserialize(request.SerializeXdr());

        DTMItemListSchemaDtmItemSelectionList list = Assert.IsType<DTMItemListSchemaDtmItemSelectionList>(read.Items.groupInFDT);
        Assert.Equal(new[] { "speed", "torque" }, Array.ConvertAll(list.DtmItemSelection, s => s.id));
    }

    [Fact]
    public void WriteTemplateCarriesEachValue()
    {
        Fdt_Variant value = new Fdt_Variant { dataType = "unsigned", byteLength = 2, byteLengthSpecified = true };
        value.GroupInVariant = new Fdt_NumberData();
        value.SetValue(300);
        DTMItemListSchema request = new DTMItemListSchema();
        request.MakeWriteTemplate(new Dictionary<string, Fdt_Variant> { { "speed", value } });

        DTMItemListSchema read = new DTMItemListSchema();
        read.Deserialize(request.SerializeXdr());

        DTMItemListSchemaDtmItem item = Assert.Single(Assert.IsType<DTMItemListSchemaDtmItemList>(read.Items.groupInFDT).DtmItem);
        Assert.Equal("speed", item.id);
        Assert.Equal((ushort)300, ((Fdt_Variant)item.GroupInDtmItem).ToValue());
    }

    [Fact]
    public void SystemTagListCarriesChildTagsFromFrameToDtm()
    {
        DTMSystemTagListSchema written = new DTMSystemTagListSchema();
        DTMSystemTagListSchemaDtmChildList child = new DTMSystemTagListSchemaDtmChildList();
        written.Items.GroupInDTMSystemTagListSchemaFDT = new object[] { child };
        child.DtmSystemTagList = new[] { new DTMSystemTagListSchemaDtmSystemTagList() };
        child.DtmSystemTagList[0].DtmSystemTag = new[] { new DTMSystemTagListSchemaDtmSystemTag { systemTag = "tag-1" } };

        DTMSystemTagListSchema read = new DTMSystemTagListSchema();
        read.Deserialize(written.SerializeXdr());

        DTMSystemTagListSchemaDtmChildList got = Assert.IsType<DTMSystemTagListSchemaDtmChildList>(Assert.Single((object[])read.Items.GroupInDTMSystemTagListSchemaFDT));
        Assert.Equal("tag-1", got.DtmSystemTagList[0].DtmSystemTag[0].systemTag);
    }

    [Fact]
    public void OnlineCompareDocumentGivesTheResult()
    {
        DTMOnlineCompareSchema compare = new DTMOnlineCompareSchema();
        compare.Deserialize("<FDT xmlns=\"x-schema:DTMOnlineCompareSchema.xml\"" + Ns + "><CompareResult fdt:statusFlag=\"notEqual\"/></FDT>");

        Assert.Equal("notEqual", Assert.IsType<DTMOnlineCompareSchemaCompareResult>(compare.Items.groupInFDT).statusFlag);
    }

    [Fact]
    public void UserInformationReachesTheDtmAsWritten()
    {
        FDTUserInformationSchema user = new FDTUserInformationSchema();
        user.Items = new[] { new FDTUserInformationSchemaFDT() };
        user.Items[0].FDTUserInformation = new[] { new FDTUserInformationSchemaFDTUserInformation { projectName = "P1", userLevel = "planningEngineer", administrator = 1, administratorSpecified = true } };

        FDTUserInformationSchema read = new FDTUserInformationSchema();
        read.Deserialize(user.SerializeXdr());

        FDTUserInformationSchemaFDTUserInformation got = Assert.Single(Assert.Single(read.Items).FDTUserInformation);
        Assert.Equal("P1", got.projectName);
        Assert.Equal("planningEngineer", got.userLevel);
        Assert.True(got.administratorSpecified && got.administrator == 1);
        Assert.False(got.oemServiceSpecified);
    }

    [Fact]
    public void BrokenXmlAndMissingSchemaFail()
    {
        Assert.Throws<XmlException>(() => new DTMInitSchema().Deserialize("<FDT xmlns=\"x-schema:DTMInitSchema.xml\">"));
        Assert.ThrowsAny<IOException>(() => new XdrSchemaXmlDocument(new[,] { { "", "NoSuchSchema.xml" } }));
    }

    [Fact]
    public void BinaryDataReadsAsHexWithTwoDigitsAByte()
    {
        Fdt_Variant value = new Fdt_Variant { dataType = "hexString" };
        value.GroupInVariant = new Fdt_BinaryVariable { binData = new byte[] { 0x0a, 0x05, 0xff } };
        Assert.Equal("0a05ff", value.ToValue());
    }

    [Fact]
    public void SixByteUnsignedBinaryDataReadsAsItsNumber()
    {
        Fdt_Variant value = new Fdt_Variant { dataType = "unsigned", byteLength = 6, byteLengthSpecified = true };
        value.GroupInVariant = new Fdt_BinaryVariable { binData = new byte[] { 1, 0, 0, 0, 0, 1 } };
        Assert.Equal(0x010000000001UL, value.ToValue());
    }

    [Fact]
    public void RangeWithoutLowerOrUpperRangeCopies()
    {
        Fdt_Range range = new Fdt_Range { nodeId = "r1" };
        Fdt_Range copy = new Fdt_Range();
        range.CopyTo(copy);
        Assert.Equal("r1", copy.nodeId);
        Assert.Null(copy.LowerRange);
    }
}
