using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationDomain;
using Draviria.IntegrationUI;
using Draviria.IntegrationViews.Commands;
using Jigfdt.Fdt100;
using NationalInstruments.UI.WindowsForms;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Xunit;

public partial class CommandManagerTests
{
	/// <summary>
	/// A graph monitor of d003 (rotation direction, a menu value) on a drive connected to the stand-in drive, running in
	/// reverse: the line plots the menu entry's index, the time axis keeps the newest value in view, and the value axis has
	/// the monitor's scale divisions.
	/// </summary>
	[Fact]
	public void AGraphMonitorPlotsAMenuValueAsItsIndexAndFollowsTheNewestValue()
	{
		int port = DriveSimProcess.FreePort();
		using (var sim = new DriveSimProcess("--tcp", "127.0.0.1:" + port))
		{
			SyritiaComponentFramework framework;
			IUIFramework ui = Start(out framework);
			ui.MainForm.Show();
			IDevice drive = AddDrive(framework);
			var parameters = (IDtmParameter)drive.ComIDtm;
			string bus = parameters.GetParameters("FDT");
			bus = Regex.Replace(bus, "tcpAddress=\"[^\"]*\"", "tcpAddress=\"127.0.0.1\"");
			bus = Regex.Replace(bus, "tcpPort=\"[^\"]*\"", "tcpPort=\"" + port + "\"");
			Assert.True(parameters.SetParameters("FDT/DtmDevice/BusInformation", bus));
			var configuration = (IConfiguration)framework.GetService(typeof(IConfiguration));
			var monitors = (IMonitorManager)framework.GetService(typeof(IMonitorManager));
			configuration.Connect(drive.Parent.Parent);
			configuration.Connect(drive);
			sim.Send("run 2");

			IProcessObserver observer = monitors.GetProcessObserver(ui.MainForm);
			var command = new CreateNewMonitorCommand((IObjectStore)framework.GetService(typeof(IObjectStore)), monitors) { MonitorType = MonitorTypes.PlotGraph, Interval = 100, DisplayTimeSpan = 1000 };
			command.Parameters.Add(new MonitorParameterInfo(drive, observer.GetItemList(drive.SystemTag)["d003"], 1, string.Empty));
			observer.Release();
			command.Execute();
			command.CreatedMonitor.ScalePartitionNumber = 4;
			var monitor = new MonitorGraph(command.CreatedMonitor, null);
			monitor.EditorFrame = ui.OpenEditorWindow("MonitorGraph#" + drive.DisplayName, monitor);
			((IMonitorStartCommand)monitor).Execute();
			WaveformGraph graph = monitor.Controls.OfType<WaveformGraph>().Single();
			for (DateTime limit = DateTime.Now.AddSeconds(10); DateTime.Now < limit && graph.Plots[0].HistoryCount < 15;) Application.DoEvents();
			((IMonitorStopCommand)monitor).Execute();

			Assert.Equal(2, graph.Plots[0].GetYData().Last());
			Assert.Equal(graph.Plots[0].GetXData().Last(), graph.XAxes[0].Range.Maximum);
			Assert.Equal((graph.YAxes[0].Range.Maximum - graph.YAxes[0].Range.Minimum) / 4, graph.YAxes[0].MajorDivisions.Interval);
			configuration.Disconnect(drive);
			configuration.Disconnect(drive.Parent.Parent);
			ui.MainForm.Dispose();
		}
	}
}
