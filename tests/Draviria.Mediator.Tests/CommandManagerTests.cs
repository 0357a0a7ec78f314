using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationDomain;
using Draviria.IntegrationUI;
using Draviria.Mediator;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Xunit;

// The command manager as the program joins it: the host framework over a test configuration, commands run by name.
public partial class CommandManagerTests
{
	static IUIFramework Start(out SyritiaComponentFramework framework)
	{
		framework = new SyritiaComponentFramework("Test.Configuration.xml");
		framework.Startup();
		return (IUIFramework)framework.GetService(typeof(IUIFramework));
	}

	static Command CommandOf(IUIFramework ui, string name)
	{
		return ((ISyritiaCommandManager)ui).GetCommandInfo(name).Command;
	}

	[Fact]
	public void AddDeviceOpensOneAddDeviceWindowWhereUndoIsOff()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		CommandOf(ui, "Configuration.AddDevice").Execute(ui.MainForm);
		CommandOf(ui, "Configuration.AddDevice").Execute(ui.MainForm);
		IEditorFrame editor = ui.Editors.Single();
		Assert.IsType<DeviceAddingWindow>(editor.Control);
		editor.Activate();
		Assert.Equal(CommandStates.None, CommandOf(ui, "Edit.Undo").GetCommandState(editor.Control));
		ui.MainForm.Dispose();
	}

	[Fact]
	public void ARenameOutsideACommandIsUndoneWhileTheAddDeviceWindowIsOpen()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		var store = (IObjectStore)framework.GetService(typeof(IObjectStore));
		store.Solution.New();
		CommandOf(ui, "Configuration.AddDevice").Execute(ui.MainForm);
		ui.MainForm.Show();
		Application.DoEvents();
		var window = (DeviceAddingWindow)ui.Editors.Single().Control;
		store.CurrentTransactionDomain = window.TransactionDomain;
		var project = (Syritia.ObjectStore.DomainObjects.IDomainProject)store.Solution.WorkingProject;
		project.DisplayName = "Plant A";
		window.TransactionDomain.Undo();
		Assert.Equal("Project", project.DisplayName);
		ui.MainForm.Dispose();
	}

	[Fact]
	public void JumpsAreRefusedWithoutTheirDeviceOrProgramConfiguration()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		var manager = (CommandManager)framework.GetComponent("Draviria.Mediator.CommandManager");
		Assert.False(manager.CanJump(new Uri("parameter:NoSuchDevice/All/A001")));
		Assert.False(manager.CanJump(new Uri("program:NoSuchDevice/1")));
		ui.MainForm.Dispose();
	}

	/// <summary>
	/// A new project with a drive under Modbus-TCP, added as the add-device window adds it (no channel given); the drive
	/// DTM's model selection is answered as the user would, with the model offered.
	/// </summary>
	static IDevice AddDrive(SyritiaComponentFramework framework)
	{
		DtmSetup.Program.Main(new string[0]);
		var containerCatalog = (IDeviceContainerCatalog)framework.GetService(typeof(IDeviceContainerCatalog));
		containerCatalog.UpdateCatalog();
		var store = (IObjectStore)framework.GetService(typeof(IObjectStore));
		var configuration = (IConfiguration)framework.GetService(typeof(IConfiguration));
		store.Solution.New();
		new AddCommunicationCommand(store, configuration) { DeviceInformation = containerCatalog.Catalog.Communications.First(i => i.DisplayName == "Modbus-TCP") }.Execute();
		using (Timer modelSelection = Answer(form => form.GetType().Name == "TypeSelDlg" ? (Control)form.AcceptButton : null))
		{
			new AddDeviceCommand(store, configuration) { DeviceInformation = containerCatalog.Catalog.Devices.First(), ParentDevice = configuration.LastDevice }.Execute();
		}
		return configuration.LastDevice;
	}

	/// <summary>Clicks, in the dialog open on top, the button the answer names; closes any other dialog.</summary>
	static Timer Answer(Func<Form, Control> answer)
	{
		var timer = new Timer { Interval = 200 };
		timer.Tick += (s, e) =>
		{
			Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
			if (form == null) return;
			var button = answer(form) as IButtonControl;
			// After this tick: a click that opens another dialog must not hold the timer.
			form.BeginInvoke((MethodInvoker)delegate { if (button != null) button.PerformClick(); else form.Close(); });
		};
		timer.Start();
		return timer;
	}

	static IEnumerable<Control> Descendants(Control control)
	{
		return control.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Descendants(c)));
	}

	static IEnumerable<TreeNode> All(TreeNodeCollection nodes)
	{
		return nodes.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(All(n.Nodes)));
	}

	[Fact]
	public void TheProjectTreeShowsTheOfflineDriveWithItsParameterListAndUserTemplates()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		ui.MainForm.Show();
		IDevice drive = AddDrive(framework);
		Application.DoEvents();
		ProjectTreeView tree = Descendants(ui.MainForm).OfType<ProjectTreeView>().Single();
		TreeNode driveNode = All(tree.Nodes).Single(n => n.Tag == drive.DeviceData);
		Assert.Equal(drive.Parent.Parent.DeviceData, driveNode.Parent.Tag);
		Assert.Equal(new[] { "Parameter", "User Template" }, driveNode.Nodes.Cast<TreeNode>().Select(n => n.Text));
		Assert.IsAssignableFrom<IParameterListData>(driveNode.Nodes[0].Tag);
		ui.MainForm.Dispose();
	}

	[Fact]
	public void ANewUserTemplateOffersOnlyTheParametersThatTheDtmCanWriteBackOnOpeningAndDeleteRemovesTheClickedRow()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		ui.MainForm.Show();
		IDevice drive = AddDrive(framework);
		string[] offered = null;
		var left = new List<string[]>();
		using (var dialog = new UserTemplateDialog((IObjectStore)framework.GetService(typeof(IObjectStore)), drive, null))
		using (Answer(form =>
		{
			offered = Descendants(form).OfType<ComboBox>().SelectMany(c => c.Items.Cast<object>()).Select(Convert.ToString).ToArray();
			Button[] buttons = Descendants(form).OfType<Button>().ToArray();
			ComboBox parameters = Descendants(form).OfType<ComboBox>().Single(c => c.Items.Contains("F002"));
			DataGridView grid = Descendants(form).OfType<DataGridView>().Single();
			foreach (string id in new[] { "F002", "F003", "A001" })
			{
				parameters.SelectedItem = id;
				buttons.Single(b => b.Text == "Add").PerformClick();
			}
			// A click on a row selects one of its cells.
			foreach (string id in new[] { "A001", "F002" })
			{
				grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().Single(r => id.Equals(r.Cells[1].Value)).Cells[2];
				buttons.Single(b => b.Text == "Delete").PerformClick();
				left.Add(grid.Rows.Cast<DataGridViewRow>().Select(r => Convert.ToString(r.Cells[1].Value)).ToArray());
			}
			return buttons.Single(b => b.Text == "OK");
		}))
		{
			dialog.ShowDialog(ui.MainForm);
		}
		Assert.Contains("F002", offered);
		Assert.DoesNotContain("d001", offered);
		Assert.Equal(new[] { "F002", "F003" }, left[0]);
		Assert.Equal(new[] { "F003" }, left[1]);
		ui.MainForm.Dispose();
	}

	[Fact]
	public void AParameterJumpOpensTheParameterSheetAtTheParameter()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		ui.MainForm.Show();
		IDevice drive = AddDrive(framework);
		var manager = (CommandManager)framework.GetComponent("Draviria.Mediator.CommandManager");
		var jump = new Uri("parameter:" + Uri.EscapeDataString(drive.SystemTag) + "/Monitor/Basic/F002");
		Assert.True(manager.CanJump(jump));
		manager.JumpTo(jump, null);
		Application.DoEvents();
		var sheet = (ParameterSet)ui.Editors.Single(e => e.Control is ParameterSet).Control;
		Assert.Same(drive, sheet.Device);
		ParameterDataGridView grid = Descendants(sheet).OfType<ParameterDataGridView>().Single(g => g.Visible);
		Assert.Equal("F002", grid.CurrentRow.Cells[0].Value);
		ui.MainForm.Dispose();
	}

	/// <summary>
	/// A value too large for the parameter, typed into the parameter sheet: the drive DTM refuses it, the error is shown,
	/// and the sheet goes on showing the drive's value.
	/// </summary>
	[Fact]
	public void AValueThatTheDriveRefusesLeavesTheParameterSheetShowingTheDrivesValue()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		ui.MainForm.Show();
		IDevice drive = AddDrive(framework);
		var manager = (CommandManager)framework.GetComponent("Draviria.Mediator.CommandManager");
		manager.JumpTo(new Uri("parameter:" + Uri.EscapeDataString(drive.SystemTag) + "/Monitor/Basic/F002"), null);
		Application.DoEvents();
		var sheet = (ParameterSet)ui.Editors.Single(e => e.Control is ParameterSet).Control;
		ParameterDataGridView grid = Descendants(sheet).OfType<ParameterDataGridView>().Single(g => g.Visible);
		DataGridViewCell value = grid[2, grid.CurrentRow.Index];
		grid.CurrentCell = value;
		grid.BeginEdit(true);
		grid.EditingControl.Text = "99999999999999999999999999999999";
		bool shown = false;
		using (Answer(form => { shown = true; return null; }))
		{
			grid.EndEdit();
		}
		Application.DoEvents();
		Assert.True(shown);
		Assert.Equal(drive.AllParameters.First(p => p.Name == "F002").ValueString.Trim(), value.Value);
		ui.MainForm.Dispose();
	}

	[Fact]
	public void LauncherSettingsKeepAnEntryThatTheLauncherMenuRuns()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		string launched = Path.Combine(Path.GetTempPath(), "Launched" + Guid.NewGuid().ToString("N"));
		// The user adds an entry in the settings and confirms both dialogs.
		using (Answer(form =>
		{
			if (form is LaunchedItemList)
				return form.Controls.Find(Descendants(form).OfType<DataGridView>().Single().Rows.Count == 0 ? "buttonAdd" : "buttonSet", true)[0];
			form.Controls.Find("textBoxDisplayName", true)[0].Text = "Touch";
			form.Controls.Find("textBoxFilePath", true)[0].Text = "/usr/bin/touch";
			form.Controls.Find("textBoxArgument", true)[0].Text = launched;
			return form.Controls.Find("buttonSet", true)[0];
		}))
		{
			CommandOf(ui, "Extras.LauncherSettings").Execute(ui.MainForm);
		}
		try
		{
			var entries = (IList)((CollectionCommand)CommandOf(ui, "Extras.LauncherItemCollection")).SubCommandInfos;
			CommandInfo entry = entries.Cast<CommandInfo>().Single();
			Assert.Equal("Touch", entry.DisplayName);
			entry.Command.Execute(ui.MainForm);
			for (int i = 0; i < 50 && !File.Exists(launched); i++) System.Threading.Thread.Sleep(100);
			Assert.True(File.Exists(launched));
		}
		finally
		{
			((ISyritiaConfigurationService)framework.GetService(typeof(ISyritiaConfigurationService))).ResetUserSection("Draviria.IntegrationUI.Launcher");
			File.Delete(launched);
			ui.MainForm.Dispose();
		}
	}

	[Fact]
	public void AProjectOfThisMachineOpensWithoutTheNetworkFileQuestion()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		var store = (IObjectStore)framework.GetService(typeof(IObjectStore));
		string file = Path.Combine(Path.GetTempPath(), "Local" + Guid.NewGuid().ToString("N") + ".xprj");
		store.Solution.New();
		store.Solution.SaveAs(file);
		store.Solution.Close();
		var asked = new List<string>();
		using (Answer(form => { asked.Add(form.Text); return null; }))
		{
			CommandOf(ui, "File.Open").Execute(ui.MainForm, file);
		}
		Assert.Empty(asked);
		Assert.True(store.Solution.IsOpen);
		store.Solution.Close();
		File.Delete(file);
		ui.MainForm.Dispose();
	}
	/// <summary>The configuration diagram with the host, the blank item, a communication and its drive as ConfigurationDisp adds them.</summary>
	static ConfigurationListview Diagram(Form form)
	{
		var images = new ImageList { ImageSize = new System.Drawing.Size(32, 32) };
		images.Images.Add(new System.Drawing.Bitmap(32, 32));
		var list = new ConfigurationListview { Dock = DockStyle.Fill, View = View.LargeIcon, AutoArrange = false, LargeImageList = images };
		form.ClientSize = new System.Drawing.Size(528, 500);
		form.Controls.Add(list);
		form.Show();
		list.AddItem("PC", DeviceTypes.Host, 0, 0, 0, (IList<IDevice>)null);
		list.AddItem("", DeviceTypes.None, 0, 420, 0, (IList<IDevice>)null);
		list.AddItem("Modbus-TCP", DeviceTypes.Communication, 0, 66, 70, (IList<IDevice>)null);
		list.AddItem("WJ200(Ver.3.x,3.xE)", DeviceTypes.Device, 0, 166, 70, (IList<IDevice>)null);
		return list;
	}

	[Fact]
	public void ADriveFromTheToolboxLandsOnACommunicationOnly()
	{
		using (var form = new Form())
		{
			ConfigurationListview list = Diagram(form);
			System.Drawing.Rectangle communication = list.Items[2].Bounds, host = list.Items[0].Bounds;
			Assert.Equal(2, list.CheckItemOver(new System.Drawing.Point(communication.Left + 5, communication.Top + 5), DeviceTypes.Device));
			Assert.Equal(-1, list.CheckItemOver(new System.Drawing.Point(host.Left + 5, host.Top + 5), DeviceTypes.Device));
		}
	}
}
