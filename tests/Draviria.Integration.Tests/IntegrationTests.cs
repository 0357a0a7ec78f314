using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Resources;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationDomain;
using Syritia.Components;
using Syritia.ObjectStore;
using Xunit;

// Parts 009-012 as the program joins them: the host framework started over a test configuration with the object store
// and the integration component, the real DTMs registered by the DTM setup, driven through IConfiguration and the
// commands as the UI and the mediator (016) do.
public class IntegrationTests : IDisposable
{
	private static readonly ResourceManager Messages = new ResourceManager("Draviria.Integration.Properties.Messages", typeof(Configuration).Assembly);
	private readonly string file = Path.Combine(Path.GetTempPath(), "IntegrationTests" + Guid.NewGuid().ToString("N") + ".xprj");
	private readonly IObjectStore store;
	private readonly IConfiguration configuration;
	private readonly IMonitorManager monitors;
	private readonly IDeviceCatalog catalog;
	private readonly Timer modelSelection = new Timer { Interval = 200 };

	public IntegrationTests()
	{
		DtmSetup.Program.Main(new string[0]);
		var framework = new SyritiaComponentFramework("Integration.Configuration.xml");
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
}
