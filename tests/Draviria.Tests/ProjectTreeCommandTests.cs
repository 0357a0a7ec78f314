using System.Linq;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStoreUI.Views;
using Syritia.UIFramework;
using Xunit;

// The windows of the program's tests run one at a time (Mono's WinForms has one UI thread).
[assembly: CollectionBehavior(DisableTestParallelization = true)]

// 016's main-menu commands find 013's project tree in the program's own layout, beside 001's tree.
public class ProjectTreeCommandTests
{
	[Fact]
	public void MonitorNewFromTheMainMenuOpensTheProjectTreesMonitorSettingsWhile001sTreeStays()
	{
		var framework = new SyritiaComponentFramework("Draviria.Configuration.xml");
		framework.Startup();
		var ui = (IUIFramework)framework.GetService(typeof(IUIFramework));
		((IObjectStore)framework.GetService(typeof(IObjectStore))).Solution.New();
		string shown = null;
		using (var timer = new Timer { Interval = 200 })
		{
			timer.Tick += (s, e) =>
			{
				Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
				if (form == null) return;
				shown = form.GetType().Name;
				form.BeginInvoke((MethodInvoker)form.Close);
			};
			timer.Start();
			((ISyritiaCommandManager)ui).GetCommandInfo("Monitor.New").Command.Execute(ui.MainForm);
		}
		Assert.Equal("MonitorSet", shown);
		Assert.IsType<StructureTreeView>(((SolutionView)ui.ControlBarFrames["Solution"].Control).StructureViewControl);
		ui.MainForm.Dispose();
	}
}
