using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.UIFramework;
using Xunit;

// The start as Draviria.exe makes it: the host framework over the program's own configuration file.
public partial class StartTests
{
	static SyritiaComponentFramework Start(out IUIFramework ui)
	{
		var framework = new SyritiaComponentFramework("Draviria.Configuration.xml");
		framework.Startup();
		ui = (IUIFramework)framework.GetService(typeof(IUIFramework));
		return framework;
	}

	[Fact]
	public void MainWindowHasTheConfiguredMenusAndDisablesCommandsThatNoComponentProvides()
	{
		IUIFramework ui;
		Start(out ui);
		var menus = ui.MainForm.MainMenuStrip.Items.Cast<ToolStripMenuItem>().ToList();
		Assert.Equal(new[] { "File", "Edit", "Configuration", "Parameter", "Monitor", "Program", "Wizard", "Extras", "View", "Window", "Help" },
			menus.Select(m => m.Text));
		ToolStripMenuItem file = menus[0];
		file.ShowDropDown();
		Assert.Equal("Save As", file.DropDownItems["File.SaveAs"].Text);
		Assert.False(file.DropDownItems["File.Print"].Enabled);
		Assert.True(file.DropDownItems["Application.Exit"].Enabled);
		file.HideDropDown();
		ui.MainForm.Dispose();
	}

	[Fact]
	public void TheSolutionViewsContextMenuDeletesTheSelectedObjectThroughTheObjectStoreUIsDelete()
	{
		IUIFramework ui;
		SyritiaComponentFramework framework = Start(out ui);
		ui.MainForm.Show();
		var store = (IObjectStore)framework.GetService(typeof(IObjectStore));
		store.Solution.New();
		IDomainObjectList<IDomainObject> contents = ((IDomainProject)store.Solution.WorkingProject).Contents;
		IDomainObject selected = contents.Last();
		ui.SelectedObject = selected;
		ISyritiaContextMenu menu = ((ISyritiaContextMenuManager)ui).GetContextMenu("SolutionView");
		var strip = (ContextMenuStrip)menu.GetType().GetField("strip", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(menu);
		menu.Show(ui.MainForm, Point.Empty);
		ToolStripItem delete = strip.Items["Edit.Delete"];
		Assert.Equal("Delete", delete.Text);
		Assert.True(delete.Enabled);
		delete.PerformClick();
		Assert.DoesNotContain(selected, contents);
		strip.Close();
		ui.MainForm.Dispose();
	}

	[Fact]
	public void ExitEndsThroughTerminatingUnlessAComponentCancels()
	{
		IUIFramework ui;
		SyritiaComponentFramework framework = Start(out ui);
		bool cancel = true, terminated = false;
		framework.Terminating += (s, e) => e.Cancel = cancel;
		framework.Terminated += delegate { terminated = true; };
		ui.MainForm.Show();
		((ISyritiaCommandManager)ui).GetCommandInfo("Application.Exit").Execute(string.Empty, ui.MainForm);
		Assert.True(ui.MainForm.Visible);
		Assert.False(terminated);
		cancel = false;
		((ISyritiaCommandManager)ui).GetCommandInfo("Application.Exit").Execute(string.Empty, ui.MainForm);
		Assert.True(terminated);
		Assert.True(ui.MainForm.IsDisposed);
	}
}
