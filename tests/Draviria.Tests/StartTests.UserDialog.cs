using System;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Draviria.Integration;
using Jigfdt.Fdt100;
using Syritia.Components;
using Syritia.UIFramework;
using Xunit;

// A DTM's user dialog asked from a transfer's worker thread (as the drive DTM's "Save check" is) opens on the main
// window's thread, which the started program hands to the device container.
public partial class StartTests
{
	[Fact]
	public void ADtmsUserDialogFromAWorkerThreadIsShownOnTheMainWindowsThread()
	{
		IUIFramework ui;
		SyritiaComponentFramework framework = Start(out ui);
		object manager = ((IDeviceContainerConfiguration)framework.GetService(typeof(IDeviceContainerConfiguration))).DeviceManager;
		var dialog = (IFdtDialog)manager.GetType().GetField("fdtContainer", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(manager);
		ui.MainForm.Show();
		bool onMainThread = false;
		var timer = new System.Windows.Forms.Timer { Interval = 100 };
		timer.Tick += delegate
		{
			foreach (Form form in Application.OpenForms)
			{
				if (form.Text != "Save") continue;
				onMainThread = !form.InvokeRequired;
				form.BeginInvoke(new MethodInvoker(form.Close));
			}
		};
		timer.Start();
		string answer = null;
		var worker = new Thread(() => answer = dialog.UserDialog("tag",
			"<FDT xmlns=\"x-schema:FDTUserMessageSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\"><FDTUserMessage messageType=\"messageQuestion\" messageButtons=\"buttonsYesNo\" messageDefault=\"buttonNo\" title=\"Save\"><TextLine fdt:string=\"Save check\"/></FDTUserMessage></FDT>"));
		worker.Start();
		DateTime end = DateTime.Now.AddSeconds(20);
		while (worker.IsAlive && DateTime.Now < end) Application.DoEvents();
		timer.Stop();
		Assert.True(onMainThread);
		Assert.Contains("resultMessage", answer);
		ui.MainForm.Dispose();
	}
}
