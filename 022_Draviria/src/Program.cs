using System;
using System.IO;
using System.Windows.Forms;
using ExceptionHandling;
using Syritia.Components;
using Syritia.UIFramework;

namespace Draviria
{
	/// <summary>
	/// The start: the exception handling first, then the host framework with the components, control bars and
	/// menus that Draviria.Configuration.xml names, then the main window.
	/// </summary>
	internal static class Program
	{
		[STAThread]
		private static int Main()
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);
			UnexpectedExceptionHandling exceptionHandling = new UnexpectedExceptionHandling();
			SyritiaComponentFramework framework = new SyritiaComponentFramework(
				Path.Combine(Application.StartupPath, "Draviria.Configuration.xml"));
			exceptionHandling.AnnounceComponentFramework(framework);
			framework.Startup();
			IUIFramework uiFramework = (IUIFramework)framework.GetService(typeof(IUIFramework));
			Application.Run(uiFramework.MainForm);
			return 0;
		}
	}
}
