using System;
using System.Linq;
using Draviria.IntegrationUI;
using Draviria.Mediator;
using Syritia.Components;
using Syritia.UIFramework;
using Xunit;

// The command manager as the program joins it: the host framework over a test configuration, commands run by name.
public class CommandManagerTests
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
	public void JumpsAreRefusedWithoutTheirDeviceOrProgramConfiguration()
	{
		SyritiaComponentFramework framework;
		IUIFramework ui = Start(out framework);
		var manager = (CommandManager)framework.GetComponent("Draviria.Mediator.CommandManager");
		Assert.False(manager.CanJump(new Uri("parameter:NoSuchDevice/All/A001")));
		Assert.False(manager.CanJump(new Uri("program:NoSuchDevice/1")));
		ui.MainForm.Dispose();
	}
}
