using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Resources;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.DtmCustomInterface;
using Draviria.Integration.Commands;
using Draviria.IntegrationDomain;
using Jigfdt.Fdt100;
using Syritia.Components;
using Syritia.ObjectStore;
using Xunit;

// Parts 009-012 as the program joins them: the host framework started over a test configuration with the object store
// and the integration component, the real DTMs registered by the DTM setup, driven through IConfiguration and the
// commands as the UI and the mediator (016) do.
public partial class IntegrationTests : IDisposable
{
	private static readonly ResourceManager Messages = new ResourceManager("Draviria.Integration.Properties.Messages", typeof(Configuration).Assembly);
	private readonly string file = Path.Combine(Path.GetTempPath(), "IntegrationTests" + Guid.NewGuid().ToString("N") + ".xprj");
	private readonly SyritiaComponentFramework framework;
	private readonly IObjectStore store;
	private readonly IConfiguration configuration;
	private readonly IMonitorManager monitors;
	private readonly IDeviceCatalog catalog;
	private readonly Timer modelSelection = new Timer { Interval = 200 };

	public IntegrationTests()
	{
		DtmSetup.Program.Main(new string[0]);
		framework = new SyritiaComponentFramework("Integration.Configuration.xml");
		framework.Startup();
		store = (IObjectStore)framework.GetService(typeof(IObjectStore));
		configuration = (IConfiguration)framework.GetService(typeof(IConfiguration));
		monitors = (IMonitorManager)framework.GetService(typeof(IMonitorManager));
		var containerCatalog = (IDeviceContainerCatalog)framework.GetService(typeof(IDeviceContainerCatalog));
		containerCatalog.UpdateCatalog();
		catalog = containerCatalog.Catalog;
		// What the mediator does on the solution's events.
		store.Solution.SolutionCreating += (s, e) => new CreateNewProjectCommand(store).Execute();
		store.Solution.SolutionSaving += (s, e) => { foreach (IDevice device in configuration.AllDevices) device.SaveDtmPrivateData(); };
		store.Solution.SolutionOpened += (s, e) => { configuration.ConstructDevice(); monitors.ConstructMonitor(); };
		store.Solution.SolutionClosed += (s, e) => { monitors.ReleaseMonitor(); configuration.ReleaseConfigration(); };
		// The drive DTM asks for the model when it is made anew: the user takes the one offered. Any other dialog (an
		// error message of a DTM) is closed so that the test fails instead of waiting.
		modelSelection.Tick += (s, e) =>
		{
			foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
				if (form.GetType().Name == "TypeSelDlg") ((IButtonControl)form.AcceptButton).PerformClick();
				else form.Close();
		};
		modelSelection.Start();
	}

	public void Dispose()
	{
		modelSelection.Dispose();
		store.Solution.Close();
		File.Delete(file);
	}

	private IDevice AddDrive()
	{
		store.Solution.New();
		IDeviceInformation operatorLink = catalog.Communications.First(i => i.DisplayName.Contains("Operator"));
		new AddCommunicationCommand(store, configuration) { DeviceInformation = operatorLink }.Execute();
		IDevice communication = configuration.LastDevice;
		IDeviceInformation drive = catalog.Devices.First(i => configuration.IsAllowToAddDevice(i, communication, communication.Channels[0]));
		new AddDeviceCommand(store, configuration) { DeviceInformation = drive, ParentDevice = communication, ParentChannel = communication.Channels[0] }.Execute();
		return configuration.LastDevice;
	}

	/// <summary>A drive under Modbus-TCP, added as the add-device window, the diagram and the scan add it: with no channel.</summary>
	private IDevice AddDriveUnderTcp()
	{
		store.Solution.New();
		new AddCommunicationCommand(store, configuration) { DeviceInformation = catalog.Communications.First(i => i.DisplayName == "Modbus-TCP") }.Execute();
		IDevice communication = configuration.LastDevice;
		new AddDeviceCommand(store, configuration) { DeviceInformation = catalog.Devices.First(), ParentDevice = communication }.Execute();
		return configuration.LastDevice;
	}

	private static string Value(IDevice device, IParameter parameter)
	{
		return device.AllParameters.First(p => p.Path == parameter.Path).ValueString.Trim();
	}

	private static IParameter Numeric(IDevice device)
	{
		return device.AllParameters.First(p => p.ValueWriteAccess && p.Ranges.Count > 0 && decimal.TryParse(p.ValueString, out decimal unused));
	}

	[Fact]
	public void OfflineProjectKeepsItsDevicesValuesAndMonitorsThroughSaveAndOpen()
	{
		IDevice drive = AddDrive();
		Assert.Equal(new[] { drive }, configuration.Devices);
		Assert.Same(configuration.Communications[0], drive.Parent.Parent);

		IParameter parameter = Numeric(drive);
		string value = parameter.Ranges[0].UpperRangeString.Trim();
		var command = new SetParameterValueCommand(store, drive);
		command.AddParameterSettingValue(parameter, value);
		command.Execute();
		Assert.Equal(value, Value(drive, parameter));

		var newMonitor = new CreateNewMonitorCommand(store, monitors) { MonitorType = MonitorTypes.List, Interval = 100 };
		newMonitor.Execute();
		IMonitor monitor = newMonitor.CreatedMonitor;
		store.Solution.SaveAs(file);
		store.Solution.Close();
		Assert.Empty(configuration.AllDevices);

		store.Solution.Open(file);
		IDevice reopened = configuration.GetDeviceByName(drive.DisplayName);
		Assert.Equal(value, Value(reopened, parameter));
		Assert.Equal(monitor.DisplayName, monitors.Monitors.Single().DisplayName);
		new DeleteMonitorCommand(store, monitors) { DeleteMonitor = monitors.Monitors[0] }.Execute();
		Assert.Empty(monitors.Monitors);
	}

	[Fact]
	public void MonitorSettingsOfferTheParameterGroupsOfADriveOfAnOpenedProject()
	{
		AddDriveUnderTcp();
		store.Solution.SaveAs(file);
		store.Solution.Close();
		store.Solution.Open(file);
		IDevice reopened = configuration.Devices.Single();
		// What MonitorSelect lists: the groups of the drive's online item list, which a loaded DTM never announces.
		using (var control = new Control())
			Assert.Contains("A", monitors.GetProcessObserver(control).GetGroupList(reopened.SystemTag));
	}

	[Fact]
	public void MonitorSettingsListTheDrivesMonitorsUnderTheirOwnBox()
	{
		IDevice drive = AddDriveUnderTcp();
		using (var control = new Control())
		{
			IProcessObserver observer = monitors.GetProcessObserver(control);
			// MonitorSelect's first box ("Monitor") lists the items outside the groups; each group is a box of its own.
			Assert.Contains("d003", observer.GetItemListInGroup(drive.SystemTag, null).Keys);
			Assert.DoesNotContain("Monitor", observer.GetGroupList(drive.SystemTag));
		}
	}

	[Fact]
	public void ParameterSetKeepsTheDrivesPrivateDataInTheProject()
	{
		IDevice drive = AddDrive();
		IParameter parameter = Numeric(drive);
		var command = new SetParameterValueCommand(store, drive);
		command.AddParameterSettingValue(parameter, parameter.Ranges[0].UpperRangeString.Trim());
		command.Execute();
		Assert.NotEmpty(((IDeviceData)drive.DeviceData).DtmPrivateDataStream);
	}

	[Fact]
	public void ValueThatIsNoNumberAndDuplicateNameAreRefused()
	{
		IDevice drive = AddDrive();
		IParameter parameter = Numeric(drive);
		string before = parameter.ValueString.Trim();
		var command = new SetParameterValueCommand(store, drive);
		command.AddParameterSettingValue(parameter, "fifty");
		ArgumentException refused = Assert.Throws<ArgumentException>(() => command.Execute());
		Assert.Equal(Messages.GetString("SettingParameterValueInvalid") + " " + parameter.Name + "=fifty", refused.Message);
		Assert.Equal(before, Value(drive, parameter));

		refused = Assert.Throws<ArgumentException>(() => drive.DisplayName = configuration.Communications[0].DisplayName);
		Assert.EndsWith(": the name is already used by another device", refused.Message);
		Assert.NotEqual(configuration.Communications[0].DisplayName, drive.DisplayName);
	}

	/// <summary>
	/// The parameter sheet of a Modbus communication for a user whose decimal separator is a comma: the silent interval
	/// (a number with no display format) shows as "3,5", and what the user types in that form is the value kept.
	/// </summary>
	[Fact]
	public void DecimalTypedInTheUsersFormIsKeptForANumberWithNoDisplayFormat()
	{
		CultureInfo culture = System.Threading.Thread.CurrentThread.CurrentCulture;
		System.Threading.Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
		try
		{
			store.Solution.New();
			new AddCommunicationCommand(store, configuration) { DeviceInformation = catalog.Communications.First(i => i.DisplayName == "Modbus-TCP") }.Execute();
			IDevice communication = configuration.LastDevice;
			IParameter interval = communication.AllParameters.First(p => p.Name == "SilentInterval");
			Assert.Equal("3,5", interval.ValueString);
			var command = new SetParameterValueCommand(store, communication);
			command.AddParameterSettingValue(interval, "4,5");
			command.Execute();
			Assert.Equal("4,5", Value(communication, interval));
		}
		finally
		{
			System.Threading.Thread.CurrentThread.CurrentCulture = culture;
		}
	}

	[Fact]
	public void DriveAddedWithNoChannelGoesToTheChannelOfItsProtocolWithItsParameterList()
	{
		IDevice drive = AddDriveUnderTcp();
		IDevice communication = configuration.Communications.Single();
		Assert.Same(communication.Channels.Single(), drive.Parent);
		Assert.Equal(new[] { drive }, drive.Parent.Devices);
		Assert.Single(((IDeviceData)drive.DeviceData).ParameterLists);
		Assert.Contains(drive.Function.AllSubFunctions, f => f.Type == FunctionTypes.Command && f.Name == "Version");
	}

	[Fact]
	public void DeviceThatFitsNoChannelIsRefusedAndNothingIsAdded()
	{
		IDevice drive = AddDriveUnderTcp();
		IDeviceInformation operatorLink = catalog.Communications.First(i => i.DisplayName.Contains("Operator"));
		var command = new AddDeviceCommand(store, configuration) { DeviceInformation = operatorLink, ParentDevice = drive.Parent.Parent };
		InvalidOperationException refused = Assert.Throws<InvalidOperationException>(() => command.Execute());
		Assert.Equal(Messages.GetString("AddingDeviceFailed"), refused.Message);
		Assert.Equal(new[] { drive }, configuration.Devices);
		Assert.Single(((IChannelData)drive.Parent.ChannelData).Devices);
	}

	[Fact]
	public void UserTemplatesAreMadeImportedKeptThroughSaveAndOpenAndDeleted()
	{
		IDevice drive = AddDriveUnderTcp();
		IUserTemplateStoreDataCollection templates = ((IDeviceData)drive.DeviceData).UserTemplateDataCollection;
		var dtm = (IUserTemplate)drive.ComIDtm;
		// What the template dialog does with a new template, then the tree with the command.
		var made = new CreateNewUserTemplateCommand(store, templates);
		made.Execute();
		made.Template.TemplateId = Guid.NewGuid().ToString();
		Assert.Equal(UserTmplResult.OK, dtm.OpenTemplate(made.Template.TemplateId));
		Assert.Equal(UserTmplResult.OK, dtm.AddTemplateItem(new[] { "F002" }, false));
		Assert.Equal(UserTmplResult.OK, dtm.WriteTemplateValue("F002", "15"));
		Assert.Equal(UserTmplResult.OK, dtm.SaveTemplate());
		TemplateInfo info = dtm.GetTemplateInfo(made.Template.TemplateId);
		info.Name = "Ramp";
		dtm.SetTemplateInfo(made.Template.TemplateId, info);
		string exported = Path.ChangeExtension(file, ".pnt");
		Assert.Equal(UserTmplResult.OK, dtm.ExportTemplateFile(exported));
		dtm.CloseTemplate(made.Template.TemplateId);
		var imported = new CreateNewUserTemplateCommand(store, templates);
		imported.Execute();
		imported.Template.TemplateId = Guid.NewGuid().ToString();
		Assert.Equal(UserTmplResult.OK, dtm.ImportTemplate(imported.Template.TemplateId, exported));
		Assert.Equal(UserTmplResult.OK, dtm.SaveTemplate());
		dtm.CloseTemplate(imported.Template.TemplateId);
		File.Delete(exported);

		store.Solution.SaveAs(file);
		store.Solution.Close();
		store.Solution.Open(file);
		IDevice reopened = configuration.Devices.Single();
		templates = ((IDeviceData)reopened.DeviceData).UserTemplateDataCollection;
		Assert.Equal(2, templates.Items.Count);
		Assert.Equal("Ramp", templates.Items[0].DisplayName);
		dtm = (IUserTemplate)reopened.ComIDtm;
		Assert.Equal(UserTmplResult.OK, dtm.OpenTemplate(templates.Items[1].TemplateId));
		Assert.Equal("15", dtm.GetTemplateItems(templates.Items[1].TemplateId).Single().TemplateValue.Trim().Split('.')[0]);
		dtm.CloseTemplate(templates.Items[1].TemplateId);

		IUserTemplateStoreData first = templates.Items[0];
		Assert.True(reopened.DeleteUserTemplate(first.TemplateId));
		new DeleteUserTemplateCommand(store, templates) { Template = first }.Execute();
		Assert.Single(templates.Items);
		Assert.Single(((IDeviceData)reopened.DeviceData).DtmPrivateDataPersist);
	}

	[Fact]
	public void MonitorSettingsShowTheUnitGivenToAnItem()
	{
		IDevice drive = AddDriveUnderTcp();
		var create = new CreateNewMonitorCommand(store, monitors) { MonitorType = MonitorTypes.TimeChart, Interval = 100 };
		using (var control = new Control())
			create.Parameters.Add(new MonitorParameterInfo(drive, monitors.GetProcessObserver(control).GetItemList(drive.SystemTag)["d003"], 1.0M, "rpm"));
		create.Execute();
		using (var dialog = new Draviria.IntegrationUI.MonitorSet(framework, create.CreatedMonitor))
		{
			dialog.Show();
			Assert.Equal("rpm", ((DataGridView)dialog.Controls.Find("ChannelListGrd", true)[0])[4, 0].Value);
		}
	}

	private class TemplateGrid : Draviria.IntegrationUI.UserTemplate.UserTemplateGridView
	{
		public bool Enter() { return ProcessDialogKey(Keys.Return); }
	}

	[Fact]
	public void EnterInAUserTemplateGridWithNoRowsIsTakenByTheGrid()
	{
		using (var grid = new TemplateGrid())
		{
			grid.Init(System.Drawing.Point.Empty, new ComboBox { Visible = false }, true);
			Assert.True(grid.Enter());
		}
	}

	[Fact]
	public void GraphChosenInTheMonitorSettingsOpensAsAGraph()
	{
		store.Solution.New();
		// The settings dialog (MonitorSet) makes its graph as FFT and its list as TimeChart; the project tree opens a
		// PlotGraph monitor in the graph editor and any other in the list.
		var command = new CreateNewMonitorCommand(store, monitors) { MonitorType = MonitorTypes.FFT, Interval = 100 };
		command.Execute();
		Assert.Equal(MonitorTypes.PlotGraph, command.CreatedMonitor.MonitorType);
	}

	/// <summary>
	/// A whole upload with no parameter sheet open (the add-device window's ONLINE-READ), then a wizard that sets the
	/// drive DTM's values anew: the drive's values stay the uploaded ones, so Download Changed finds the change.
	/// </summary>
	[Fact]
	public void ValueThatAWizardSetsAfterAWholeUploadDiffersFromTheDrivesValue()
	{
		IDevice drive = AddDriveUnderTcp();
		drive.NotifyUploadStart("upload");
		drive.NotifyUploadFinished(true);
		var dtm = (IDtmParameter)drive.ComIDtm;
		Assert.True(dtm.SetParameters("FDT", new Regex("(name=\"F002\"[\\s\\S]*?number=)\"10\"").Replace(dtm.GetParameters("FDT"), "$1\"11.5\"", 1)));
		drive.NotifyParameterChanged();
		IParameter f002 = drive.AllParameters.First(p => p.Name == "F002");
		Assert.Equal(new[] { "11.50", "10.00" }, new[] { f002.ValueString.Trim(), f002.CurrentValueString.Trim() });
	}

	/// <summary>
	/// Configuration > Connect of a drive under Modbus-TCP whose bus address is the stand-in drive's: the drive is
	/// online and offers the functions it offers online only (EEPROM store, reset).
	/// </summary>
	[Fact]
	public void ConnectedDriveIsOnlineAndOffersItsOnlineFunctions()
	{
		int port = DriveSimProcess.FreePort();
		using (new DriveSimProcess("--tcp", "127.0.0.1:" + port))
		{
			IDevice drive = AddDriveUnderTcp();
			var parameters = (IDtmParameter)drive.ComIDtm;
			string bus = parameters.GetParameters("FDT");
			bus = Regex.Replace(bus, "tcpAddress=\"[^\"]*\"", "tcpAddress=\"127.0.0.1\"");
			bus = Regex.Replace(bus, "tcpPort=\"[^\"]*\"", "tcpPort=\"" + port + "\"");
			Assert.True(parameters.SetParameters("FDT/DtmDevice/BusInformation", bus));
			Func<bool> eeprom = () => drive.Function.AllSubFunctions.First(f => f.Name == "Eeprom").Enabled;
			Assert.False(eeprom());

			configuration.Connect(drive.Parent.Parent);
			configuration.Connect(drive);
			Assert.True(drive.IsConnected);
			Assert.NotEqual(DeviceStatusTypes.Error, drive.Status);
			Assert.True(eeprom());
			configuration.Disconnect(drive);
			configuration.Disconnect(drive.Parent.Parent);
			// The channel DTM answers the disconnects on threads of its own and aborts those still running when the
			// solution closes; an abort at the wrong moment stops Mono, so the test lets them end first.
			const BindingFlags Own = BindingFlags.NonPublic | BindingFlags.Instance;
			object manager = drive.Parent.Parent.ComIDtm.GetType().GetField("mThreadManager", Own).GetValue(drive.Parent.Parent.ComIDtm);
			var queue = (System.Collections.IDictionary)manager.GetType().GetField("mThreadQueue", Own).GetValue(manager);
			List<object> tasks;
			lock (queue)
				tasks = queue.Values.Cast<object>().ToList();
			foreach (object task in tasks)
				((System.Threading.Thread)task.GetType().GetField("mWorker", Own).GetValue(task)).Join(10000);
		}
	}
}
