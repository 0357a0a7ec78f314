using System.Linq;
using System.Reflection;
using Draviria.DeviceSchema;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Xunit;

// The scan window's list as 012 makes it from a Modbus-TCP scan's answer (the device container's NotifyScaned).
public partial class IntegrationTests
{
	private const string ScanAnswer = "<?xml version=\"1.0\" encoding=\"utf-16\"?><TopologyScan xmlns=\"x-schema:HITTopologyScanSchema.xml\" " +
		"xmlns:hitdevice=\"x-schema:HITDeviceSchema.xml\" xmlns:addr=\"HITModbusAddressSchema\" xmlns:inf=\"x-schema:DTMParameterSchema.xml\" " +
		"xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\" ><hitdevice:HitDevice fdt:manufacturerId=\"{0}\" fdt:deviceTypeId=\"{1}\" fdt:subDeviceType=\"{2}\" " +
		"busAddress=\"255\"><inf:BusInformation><inf:SlaveAddress slaveAddress=\"255\"/><inf:UserDefinedBus><addr:ModbusTCP tcpAddress=\"127.0.0.1\" " +
		"tcpPort=\"502\" slaveAddress=\"255\"/></inf:UserDefinedBus></inf:BusInformation></hitdevice:HitDevice></TopologyScan>";

	[Fact]
	public void ScannedDriveMayBeAddedUntilTheProjectHoldsOneAtItsAddress()
	{
		store.Solution.New();
		new AddCommunicationCommand(store, configuration) { DeviceInformation = catalog.Communications.First(i => i.DisplayName == "Modbus-TCP") }.Execute();
		IDevice communication = configuration.LastDevice;
		IChannel channel = communication.Channels[0];
		Fdt_DtmDeviceType type = ((DeviceInformation)catalog.Devices.First()).DtmDeviceTypeElement;
		ScanedDevice scanned = null;
		configuration.ScanFinished += (s, e) => scanned = e.ScanedDevice.Single();
		Scan(communication.SystemTag + "/" + channel.ChannelTag, string.Format(ScanAnswer, type.manufacturerId, type.deviceTypeId, type.subDeviceType));
		Assert.True(scanned.CanRegister);
		Assert.False(scanned.Registered);

		new AddDeviceCommand(store, configuration) { DeviceInformation = scanned.DeviceInformation, ParentDevice = communication, ParentChannel = channel }.Execute();
		configuration.LastDevice.BusInformationXml = scanned.BusInformation;
		Scan(communication.SystemTag + "/" + channel.ChannelTag, string.Format(ScanAnswer, type.manufacturerId, type.deviceTypeId, type.subDeviceType));
		Assert.True(scanned.Registered);

		// The drive keeps its bus address through save and open.
		store.Solution.SaveAs(file);
		store.Solution.Close();
		store.Solution.Open(file);
		Assert.Equal("255", configuration.Devices.Single().SlaveAddress);
	}

	/// <summary>A scan's answer on the channel, handed to the device container as the communication DTM hands it.</summary>
	private void Scan(string channelPath, string answer)
	{
		const BindingFlags Own = BindingFlags.NonPublic | BindingFlags.Instance;
		object container = typeof(Configuration).GetField("mDeviceContainerConfiguration", Own).GetValue(configuration);
		object topology = typeof(DeviceContainerConfiguration).GetField("mDeviceManager", Own).GetValue(container);
		topology.GetType().GetMethod("NotifyScaned", Own).Invoke(topology, new object[] { channelPath, answer });
	}
}
