using System;
using System.IO;
using System.Linq;
using Draviria.DeviceContainer;
using Draviria.DeviceContainer.Tests;
using Draviria.DeviceSchema;
using Microsoft.Win32;
using Xunit;

public class DeviceContainerTests : IDisposable
{
    const string Clsid = "{7d3c1e52-5a0b-4c1e-9b7a-2f6d8e9a0c11}";
    const string OtherClsid = "{7d3c1e52-5a0b-4c1e-9b7a-2f6d8e9a0c12}";
    static readonly string Root = Path.Combine(Path.GetTempPath(), "DeviceContainerTests");
    readonly Fdt_DtmDeviceType commType;
    readonly Fdt_DtmDeviceType deviceType;
    readonly NetworkTopology container;

    public DeviceContainerTests()
    {
        // As the DTM setup does for a DTM; the frame then makes the class by its ProgId.
        DtmSetup.Program.Register(typeof(TestDtm));
        DtmSetup.Program.Register(typeof(OtherVendorDtm));
        container = NewContainer();
        container.UpdateCatalog();
        commType = TestDtm.Type("TestComm", "supported", TestDtm.Protocol);
        deviceType = TestDtm.Type("TestDevice", "required", TestDtm.Protocol);
    }

    public void Dispose()
    {
        foreach (Type type in new[] { typeof(TestDtm), typeof(OtherVendorDtm) })
        {
            Registry.ClassesRoot.DeleteSubKeyTree("CLSID\\{" + type.GUID + "}", false);
            Registry.ClassesRoot.DeleteSubKeyTree(type.FullName, false);
        }
        Directory.Delete(Root, true);
    }

    static NetworkTopology NewContainer()
    {
        return new NetworkTopology(Path.Combine(Root, Guid.NewGuid().ToString()), AppDomain.CurrentDomain.BaseDirectory);
    }

    [Fact]
    public void CatalogListsTheDraviriaDtmAndReadsItBackFromItsCache()
    {
        CatalogItem item = container.CatalogCollection[Clsid];
        Assert.Equal(typeof(TestDtm).FullName, item.ProgId);
        Assert.Equal("Test DTM", item.DtmVersion.name);
        Assert.Equal(new[] { "Communication", "Device" }, item.DtmType);
        Assert.Equal("TestBus", container.ProtocolList[TestDtm.Protocol]);
        Assert.DoesNotContain(OtherClsid, container.CatalogCollection.Keys);   // another vendor's DTM stays out

        NetworkTopology restarted = NewContainer();
        Assert.Equal("1.0", restarted.CatalogCollection[Clsid].DtmVersion.version);
        Assert.Contains("Draviria", restarted.VendorList);
    }

    [Fact]
    public void DtmMadeByProgIdKeepsItsPrivateDataThroughSaveAndLoad()
    {
        IDeviceTool tool = container.GetDtmInstance(container.AddDtm(null, Clsid, commType, null));
        TestDtm dtm = (TestDtm)tool.ComIDtm;
        Assert.Equal("TestComm", dtm.DeviceName);    // from the init document, through InitNew
        Assert.Equal("TestComm", tool.Name);

        dtm.DeviceName = "Renamed";
        MemoryStream saved = (MemoryStream)tool.DtmPrivateData;
        TestDtm loaded = (TestDtm)container.GetDtmInstance(container.AddDtm(null, Clsid, commType, saved)).ComIDtm;
        Assert.NotSame(dtm, loaded);
        Assert.Equal("Renamed", loaded.DeviceName);  // loaded, not initialised anew
    }

    [Fact]
    public void TopologyAddsADeviceUnderTheChannelAndRemovesIt()
    {
        string comm = container.AddDtm(null, Clsid, commType, null);
        Assert.Equal(new[] { "Ch" }, container.GetDtmInstance(comm).DtmChannels.Keys);

        string device = container.AddDtm(comm, Clsid, deviceType, null);
        Assert.Equal(device, container.GetChildDtm(comm).Keys.Single().SystemTag);
        Assert.Equal(comm + "/Ch", container.GetParentDtm(device).Keys.Single().ChannelPath);
        TestChannel channel = (TestChannel)((TestDtm)container.GetDtmInstance(comm).ComIDtm).Channels[0];
        Assert.Equal(1, channel.Children);

        Assert.True(container.DeleteDtm(device));
        Assert.Empty(container.GetChildDtm(comm));
        Assert.Equal(0, channel.Children);
    }

    [Fact]
    public void ADeviceGoesOnlyUnderAChannelOfItsProtocol()
    {
        Assert.Null(container.AddDtm(null, Clsid, deviceType, null));   // it requires communication
        string comm = container.AddDtm(null, Clsid, commType, null);
        Fdt_DtmDeviceType otherBus = TestDtm.Type("OtherDevice", "required", "9e1f3a20-0000-4000-8000-00000000b002");
        Assert.False(container.isAddDtm(comm, Clsid, otherBus));
        Assert.Null(container.AddDtm(comm, Clsid, otherBus, null));
        Assert.Empty(container.GetChildDtm(comm));
        Assert.False(container.isAddDtm(comm, OtherClsid, deviceType));  // not in the catalog
    }

    [Fact]
    public void ContainerNeedsTheSchemasFolder()
    {
        Assert.Throws<ArgumentException>(() => new NetworkTopology(Path.Combine(Root, "x"), Path.Combine(Root, "none")));
    }

    [Fact]
    public void ScanKeepsAFoundDeviceWithVariantsThatNoDtmSupports()
    {
        TestDtm dtm = (TestDtm)container.GetDtmInstance(container.AddDtm(null, Clsid, commType, null)).ComIDtm;
        FdtEventArgs scanned = null;
        container.ScanedEvent += (s, e) => scanned = e;
        ((Jigfdt.Fdt100.IDtmEvents)dtm.Container).OnScanResponse("scan", "<TopologyScan xmlns=\"x-schema:HITTopologyScanSchema.xml\" xmlns:hitdevice=\"x-schema:HITDeviceSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\">"
            + "<hitdevice:HitDevice fdt:manufacturerId=\"9\" fdt:deviceTypeId=\"9\" fdt:subDeviceType=\"X\" busAddress=\"3\"><fdt:DeviceTypeVariants><fdt:DeviceTypeVariant orderCode=\"A\" deviceTypeVariant=\"1\"/></fdt:DeviceTypeVariants></hitdevice:HitDevice></TopologyScan>");
        ScanInfo found = Assert.Single(scanned.ScanResult);
        Assert.Equal("3", found.BusAddress);
        Assert.Null(found.DeviceType);
    }
}
