using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;
using Draviria.Inverter;
using Draviria.InvSafetyParameter;
using Draviria.InvSafetyTransaction;
using Jigfdt.COMInterop;
using Jigfdt.Fdt100;
using Xunit;

// The tests' progress windows and message boxes are open forms of the one process: the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// The safety frames through the Modbus DTM's real USB channel (part 005, ChannelUsbImpl), the USB driver library's
/// stand-in and the stand-in drive's USB link, as PrivateModbusReq transactions of the channel.
/// </summary>
public class UsbChannelTests
{
    private const string UsbUuid = "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2";
    private const string Namespaces = "xmlns=\"x-schema:HITModbusCommunicationSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\" xmlns:mb=\"x-schema:HITModbusAddressSchema.xml\"";

    /// <summary>The frame side of the channel: container, events, topology, communication events.</summary>
    private class Frame : IFdtContainer, IDtmEvents, IFdtTopology, IFdtCommunicationEvents
    {
        public readonly Dictionary<string, string> Responses = new Dictionary<string, string>();

        public string Wait(string invokeId)
        {
            lock (Responses)
            {
                string response;
                DateTime limit = DateTime.Now.AddSeconds(10);
                while (!Responses.TryGetValue(invokeId, out response) && DateTime.Now < limit) Monitor.Wait(Responses, 100);
                return response;
            }
        }
        private void Respond(string invokeId, string response) { lock (Responses) { Responses[invokeId] = response; Monitor.PulseAll(Responses); } }
        public void OnConnectResponse(string invokeId, string response) { Respond(invokeId, response); }
        public void OnDisconnectResponse(string invokeId, string response) { Respond(invokeId, response); }
        public void OnTransactionResponse(string invokeId, string response) { Respond(invokeId, response); }
        public void OnAbort(string communicationReference) { }

        public string GetXmlSchemaPath() { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schemas") + Path.DirectorySeparatorChar; }
        public bool LockDataSet(string systemTag) { return true; }
        public bool SaveRequest(string systemTag) { return true; }
        public bool UnlockDataSet(string systemTag) { return true; }
        public string GetParentNodes(string systemTag)
        {
            return "<FDT xmlns=\"x-schema:DTMSystemTagListSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\"><DtmParentList><DtmSystemTagList/></DtmParentList></FDT>";
        }
        public string CreateChild(string deviceType, string channelPath) { return null; }
        public bool DeleteChild(string systemTag, string channelPath) { return false; }
        public string GetChildNodes(string systemTag, string channelPath) { return null; }
        public IDtm GetDtmForSystemTag(string systemTag) { return null; }
        public string GetDtmInfoList() { return null; }
        public bool MoveChild(string systemTag, string destinationchannelPath) { return false; }
        public bool ReleaseDtmForSystemTag(string systemTag) { return true; }
        public void OnApplicationClosed(string invokeId) { }
        public void OnChannelFunctionChanged(string systemTag, string channelPath) { }
        public void OnDownloadFinished(string invokeId, bool success) { }
        public void OnErrorMessage(string systemTag, string errorMessage) { }
        public void OnFunctionChanged(string systemTag) { }
        public void OnInvokedFunctionFinished(string invokeId, bool success) { }
        public void OnNavigation(string systemTag) { }
        public void OnOnlineStateChanged(string systemTag, bool onlineState) { }
        public void OnParameterChanged(string systemTag, string parameter) { }
        public void OnPreparedToRelease(string systemTag) { }
        public void OnPreparedToReleaseCommunication(string systemTag) { }
        public void OnPrint(string systemTag, string functionCall) { }
        public void OnProgress(string systemTag, string title, short percent, bool show) { }
        public void OnScanResponse(string invokeId, string response) { }
        public void OnUploadFinished(string invokeId, bool success) { }
    }

    /// <summary>The safety transaction as a PrivateModbusReq of the USB channel: the 64-byte frame out, the 64-byte reply back.</summary>
    private class UsbSafetyTransaction : IInvSafetyTransaction
    {
        public IFdtCommunication Channel;
        public Frame Frame;
        public string Reference;
        private int mCount;

        public bool SafetyTransaction(string sendHexText, ref string recvHexText, int millisecondsTimeout = 6000)
        {
            string invokeId = "safety-" + Interlocked.Increment(ref mCount);
            Channel.TransactionRequest(invokeId, "<FDT " + Namespaces + "><PrivateModbusReq communicationReference=\"" + Reference + "\" privateRequest=\"" + sendHexText + "\"/></FDT>");
            Match m = Regex.Match(Frame.Wait(invokeId) ?? "", "privateResponse=\"([0-9A-F]*)\"");
            if (!m.Success || m.Groups[1].Value.Length != 128) return false;
            recvHexText = m.Groups[1].Value;
            return true;
        }
        public string GetDeviceName() { return "Drive1"; }
        public bool ChannelConnect() { return true; }
        public bool ChannelDisconnect() { return true; }
        public long GetChannelState() { return 1; }
        public int SFTCheck(byte[] lockTgt, byte[] sftflag, bool rte) { return 0; }
        public int SFTCheckMultiSJP1(string[] sLockTargetMultiArr, byte[] nSFTFlagArr, bool bRTE) { return 0; }
        public bool IsSpecifiedType(InvType type) { return false; }
        public bool IsSupportSafety() { return true; }
    }

    private static Process StartDriveSim(string usb)
    {
        string root = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."));
        TcpListener free = new TcpListener(IPAddress.Loopback, 0);
        free.Start();
        int port = ((IPEndPoint)free.LocalEndpoint).Port;
        free.Stop();
        Process sim = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(root, "bin", "DriveSim.exe") + "\" --data \"" +
            Path.Combine(root, "014_DraviriaInverter", "src", "Data") + "\" --tcp 127.0.0.1:" + port + " --usb " + usb)
        { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true });
        Assert.StartsWith("ready", sim.StandardOutput.ReadLine());
        return sim;
    }

    [Fact]
    public void SafetyFramesGoThroughTheUsbChannelToTheDrive()
    {
        int serial = new Random().Next(100, 1000);
        Process sim = StartDriveSim("USB" + serial);
        try
        {
            Frame frame = new Frame();
            object dtm = new Draviria.ModbusComm.CommMainImpl();
            ((UCOMIPersistStreamInit)dtm).InitNew();
            Assert.True(((IDtm)dtm).Environment("tag-1", frame));
            Assert.True(((IDtm)dtm).InitNew("<FDT xmlns=\"x-schema:DTMInitSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\"><fdt:DtmDeviceType fdt:deviceTypeId=\"1\">" +
                "<fdt:VersionInformation fdt:name=\"Modbus\" fdt:vendor=\"Draviria\"/><fdt:BusCategories><fdt:BusCategory fdt:busCategory=\"" + UsbUuid + "\"/></fdt:BusCategories></fdt:DtmDeviceType></FDT>"));
            Assert.True(((IDtm)dtm).SetCommunication(null));
            IFdtCommunication channel = ((IDtmChannel)dtm).GetChannels().Cast<IFdtCommunication>().Single();

            // A device on the USB bus (vendor/product/serial, unit 1, the drives' USB header 01 00 00), as a scan would give it.
            Assert.True(channel.ConnectRequest(frame, "connect", UsbUuid, "<FDT " + Namespaces + "><ConnectRequest fdt:systemTag=\"00000000-0000-0000-0000-000000000000\">" +
                "<mb:ModbusUSB slaveId=\"1188/141/" + serial + "\" slaveAddress=\"1\" usbHeader=\"010000\"/></ConnectRequest></FDT>"));
            Match reference = Regex.Match(frame.Wait("connect") ?? "", "<ConnectResponse[^>]*communicationReference=\"([^\"]+)\"");
            Assert.True(reference.Success, frame.Wait("connect"));

            UsbSafetyTransaction usb = new UsbSafetyTransaction { Channel = channel, Frame = frame, Reference = reference.Groups[1].Value };
            ParameterDefinitions defs = new FileHelper().LoadParameterDefinitions();
            ParameterDefinition s004 = defs.GetParameter("S004");

            CommunicationResult refused = new Communicator(new SafetyTransferChannel(usb)).Upload(new Blocks(), "wrong1", defs.MaxBlock, defs);
            Assert.Equal(TextId.M023E, refused.ErrorMessageId);

            Blocks edited = Blocks.CreateEmpty(defs);
            edited.SetValue(s004, 450);
            edited.SetCrc32(defs);
            Assert.Equal(TextId.Unspecified, new Communicator(new SafetyTransferChannel(usb)).Download(edited, "pass1", defs).ErrorMessageId);
            Assert.Equal(TextId.Unspecified, new Communicator(new SafetyTransferChannel(usb)).ChangePassword("pass1", "new2", defs).ErrorMessageId);

            Blocks read = new Blocks();
            Assert.Equal(TextId.Unspecified, new Communicator(new SafetyTransferChannel(usb)).Upload(read, "new2", defs.MaxBlock, defs).ErrorMessageId);
            Assert.Equal(450, read.GetValue(s004));

            // A Modbus request on the same USB link reaches the drive's registers (d001, output frequency, at 0).
            string invoke = "read-d001";
            channel.TransactionRequest(invoke, "<FDT " + Namespaces + "><ReadHoldingRegistersReq communicationReference=\"" + usb.Reference + "\" startAddress=\"4097\" quantity=\"2\"/></FDT>");
            Assert.Contains("ReadHoldingRegistersRsp", frame.Wait(invoke));
        }
        finally
        {
            sim.StandardInput.WriteLine("quit");
            if (!sim.WaitForExit(5000)) sim.Kill();
        }
    }
}
