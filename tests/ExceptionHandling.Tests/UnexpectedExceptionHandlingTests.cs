using System;
using System.Linq;
using System.Windows.Forms;
using ExceptionHandling;
using Syritia.Components;
using Xunit;

public class UnexpectedExceptionHandlingTests
{
	[Fact]
	public void FrameworkExceptionShowsTheDialogAndAnsweringNoContinues()
	{
		var framework = new SyritiaComponentFramework("Draviria.Configuration.xml");
		new UnexpectedExceptionHandling().AnnounceComponentFramework(framework);
		bool shown = false;
		var timer = new Timer { Interval = 200 };
		timer.Tick += delegate
		{
			Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Text == "Internal Error");
			if (box == null) return;
			timer.Stop();
			shown = true;
			box.DialogResult = DialogResult.No;
		};
		timer.Start();
		framework.OnUnexpectedException(new InvalidOperationException("boom"), "The component X could not be started.");
		// Answering No returns here, and the program goes on.
		Assert.True(shown);
	}
}
