using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Draviria.DeviceSchema;
using Draviria.FdtChannelCollection;
using Jigfdt.COMInterop;
using Jigfdt.Fdt100;

namespace Draviria.DeviceContainer.Tests
{
    /// <summary>
    /// A DTM for the tests, made by the frame through its ProgId (its full name). Its device type
    /// "TestComm" may sit at the root and has one channel "Ch" for the test protocol; "TestDevice"
    /// requires that protocol; "OtherDevice" requires a protocol no channel has.
    /// </summary>
    [Guid("7d3c1e52-5a0b-4c1e-9b7a-2f6d8e9a0c11")]
    public class TestDtm : IDtm, IDtmInformation, IDtmChannel, IDtmParameter, UCOMIPersistStreamInit
    {
        public const string Protocol = "9e1f3a20-0000-4000-8000-00000000a001";
        const string Ns = "xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\"";

        public string SystemTag;
        public IFdtContainer Container;
        public string DeviceName;
        public ChannelCollection Channels = new ChannelCollection();

        public virtual string Vendor { get { return "Draviria"; } }

        public static string DeviceType(string name, string communicationType, string protocol)
        {
            return "<fdt:DtmDeviceType fdt:manufacturerId=\"1\" fdt:deviceTypeId=\"1\"><fdt:VersionInformation fdt:name=\"" + name
                + "\" fdt:vendor=\"Draviria\" fdt:version=\"1.0\"/><fdt:BusCategories><fdt:BusCategory fdt:busCategory=\"" + protocol
                + "\" fdt:busCategoryName=\"TestBus\"><fdt:CommunicationTypeEntry fdt:communicationType=\"" + communicationType
                + "\"/></fdt:BusCategory></fdt:BusCategories></fdt:DtmDeviceType>";
        }

        public static Fdt_DtmDeviceType Type(string name, string communicationType, string protocol)
        {
            DTMInitSchema init = new DTMInitSchema();
            init.Deserialize("<FDT xmlns=\"x-schema:DTMInitSchema.xml\" " + Ns + ">" + DeviceType(name, communicationType, protocol) + "</FDT>");
            return init.Items.DtmDeviceType[0];
        }

        public string GetInformation()
        {
            return "<FDT xmlns=\"x-schema:DTMInformationSchema.xml\" " + Ns + "><DtmInfo><FDTVersion major=\"1\" minor=\"2\"/>"
                + "<fdt:VersionInformation fdt:name=\"Test DTM\" fdt:vendor=\"" + Vendor + "\" fdt:version=\"1.0\"/><DtmDeviceTypes>"
                + DeviceType("TestComm", "supported", Protocol) + DeviceType("TestDevice", "required", Protocol)
                + "</DtmDeviceTypes></DtmInfo></FDT>";
        }

        public bool Environment(string systemTag, IFdtContainer container)
        {
            SystemTag = systemTag;
            Container = container;
            return true;
        }

        public string GetParameters(string parameterPath)
        {
            return "<FDT xmlns=\"x-schema:DTMParameterSchema.xml\" " + Ns + "><DtmDevice><ExportedVariables><fdt:DtmVariables fdt:name=\""
                + DeviceName + "\"/></ExportedVariables></DtmDevice></FDT>";
        }

        public bool SetParameters(string parameterPath, string xmlDocument) { return true; }

        public bool InitNew(string deviceType)
        {
            DTMInitSchema init = new DTMInitSchema();
            init.Deserialize(deviceType);
            DeviceName = init.Items.DtmDeviceType[0].VersionInformation[0].name;
            if (DeviceName == "TestComm") { Channels.Add(new TestChannel(this)); }
            return true;
        }

        public string GetFunctions(string operationState)
        {
            return "<FDT xmlns=\"x-schema:DTMFunctionsSchema.xml\" " + Ns + "><Functions/></FDT>";
        }

        public IFdtChannelCollection GetChannels() { return Channels; }

        public bool PrepareToRelease()
        {
            ((IDtmEvents)Container).OnPreparedToRelease(SystemTag);
            return true;
        }

        public bool PrepareToDelete() { return true; }
        public bool Config(string userInfo) { return true; }
        public bool InvokeFunctionRequest(string invokeId, string functionCall) { throw new NotImplementedException(); }
        public bool PrivateDialogEnabled(bool enabled) { return true; }
        public bool PrepareToReleaseCommunication() { return true; }
        public bool ReleaseCommunication() { return true; }
        public bool SetCommunication(IFdtCommunication communication) { return true; }
        public bool SetLanguage(int languageId) { return true; }

        // The private data is the device name.
        public void InitNew() { }
        public void Load(UCOMIStream pStm)
        {
            STATSTG stat;
            pStm.Stat(out stat, 0);
            byte[] data = new byte[stat.cbSize];
            pStm.Read(data, data.Length, IntPtr.Zero);
            DeviceName = Encoding.UTF8.GetString(data);
        }
        public void Save(UCOMIStream pStm, bool fClearDirty)
        {
            byte[] data = Encoding.UTF8.GetBytes(DeviceName);
            pStm.Write(data, data.Length, IntPtr.Zero);
        }
        public void GetClassID(ref Guid pClassID) { pClassID = GetType().GUID; }
        public void GetSizeMax(ref long pcbSize) { pcbSize = 0; }
        public int IsDirty() { return 0; }
    }

    /// <summary>A DTM of another vendor, which the catalog leaves out.</summary>
    [Guid("7d3c1e52-5a0b-4c1e-9b7a-2f6d8e9a0c12")]
    public class OtherVendorDtm : TestDtm
    {
        public override string Vendor { get { return "Other"; } }
    }

    public class TestChannel : IFdtChannel, IFdtCommunication, IFdtChannelSubTopology
    {
        private TestDtm dtm;
        public int Children;

        public TestChannel(TestDtm dtm) { this.dtm = dtm; }

        public string GetChannelPath() { return dtm.SystemTag + "/Ch"; }

        public string GetSupportedProtocols()
        {
            return "<FDT xmlns=\"x-schema:DTMProtocolsSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\"><fdt:BusCategories>"
                + "<fdt:BusCategory busCategory=\"" + TestDtm.Protocol + "\" busCategoryName=\"TestBus\"><fdt:CommunicationTypeEntry communicationType=\"supported\"/>"
                + "</fdt:BusCategory></fdt:BusCategories></FDT>";
        }

        public bool ValidateAddChild(string childSystemTag) { return true; }
        public void OnAddChild(string childSystemTag) { Children++; }
        public bool ValidateRemoveChild(string childSystemTag) { return true; }
        public void OnRemoveChild(string childSystemTag) { Children--; }
        public bool ScanRequest(string invokeId) { throw new NotImplementedException(); }

        public string GetChannelParameters(string parameterPath, string protocolId) { throw new NotImplementedException(); }
        public bool SetChannelParameters(string parameterPath, string protocolId, string xmlDocument) { throw new NotImplementedException(); }
        public void Abort(string fieldbusFrame) { throw new NotImplementedException(); }
        public bool ConnectRequest(IFdtCommunicationEvents callBack, string invokeId, string protocolId, string fieldbusFrame) { throw new NotImplementedException(); }
        public bool DisconnectRequest(string invokeId, string fieldbusFrame) { throw new NotImplementedException(); }
        public bool SequenceBegin(string fieldbusFrame) { throw new NotImplementedException(); }
        public bool SequenceEnd(string fieldbusFrame) { throw new NotImplementedException(); }
        public bool SequenceStart(string fieldbusFrame) { throw new NotImplementedException(); }
        public bool TransactionRequest(string invokeId, string fieldbusFrame) { throw new NotImplementedException(); }
    }
}
