/*
 * Routes unexpected exceptions from three sources into one path: AppDomain unhandled exceptions,
 * Windows Forms UI-thread exceptions, and a component framework's UnexpectedException event. That
 * path first traces the exception and the process's loaded modules, then shows a message box.
 * Creating an instance subscribes the first two sources. AnnounceComponentFramework must be called
 * once per framework instance to add the third.
 */
namespace ExceptionHandling
{
	using System;
	using System.Windows.Forms;
	using Syritia.Components;

	/// <summary>
	///Tracing
	/// </summary>
	internal class Tracing 
	{
		/// <summary>
		/// SourceLevels.All lets every information message through the source switch.
		/// </summary>
		internal static System.Diagnostics.TraceSource SyritiaException = new System.Diagnostics.TraceSource("Syritia.Exception", System.Diagnostics.SourceLevels.All);

		public Tracing() 
		{
		}
	}

	/// <summary>
	/// Handles unexpected exceptions of the application and the component framework.
	/// </summary>
	public class UnexpectedExceptionHandling
	{


		public UnexpectedExceptionHandling()
		{
			AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
			Application.ThreadException += new System.Threading.ThreadExceptionEventHandler(Application_ThreadException);
			System.Configuration.ConfigurationSettings.GetConfig("DoesNotExist");
		}

		public void AnnounceComponentFramework(SyritiaComponentFramework componentFramework)
		{
			componentFramework.UnexpectedException += new Syritia.Components.SyritiaComponentFramework.UnexpectedExceptionEventHandler(componentFramework_UnexpectedException);
		}


		private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
		{
			TraceException(e.ExceptionObject);
			// Passing true makes the dialog informational only, with no choice offered.
			ShowDialog(true, e.ExceptionObject, null);
		}

		private void Application_ThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
		{
			TraceException(e.Exception);
			ShowDialog(false,e.Exception, null);
		}

		private void componentFramework_UnexpectedException(object sender, Syritia.Components.SyritiaComponentFramework.UnexpectedExceptionEventArgs e)
		{
			TraceException(e.Exception);
			ShowDialog(false, e.Exception, e.Message);
		}


		private void ShowDialog(bool willTerminate, object exception, string message) 
		{
			// A null message falls back to the exception's Message. If the object is not an
			// Exception, it falls back to fixed text instead, since ExceptionObject is typed as
			// object.
			if (message == null)
			{
				Exception ex = exception as Exception;
				if (ex != null)
				{
					message = ex.Message;
				}
				else
				{
					message = "Native exception occured.";
				}
			}

			// Find Owner
			Form owner = null;
			// Keeps the last TopMost open form. If none exists, owner stays null and the box is
			// shown without an owner.
			foreach (Form f in Application.OpenForms)
			{
				if (f.TopMost)
				{
					owner = f;
				}
			}

			if(willTerminate)
			{
				string msg = "Unhandled Exception. The application will shutdown.\n\n" + message + "\nDetails:\n" + exception.ToString();
				MessageBox.Show(owner, msg,"Internal Error");
			}
			else
			{
				string msg = "Unhandled Exception. Shutdown?\n\n" + message + "\nDetails:\n" + exception.ToString();
				DialogResult res =	MessageBox.Show(owner, msg,"Internal Error",MessageBoxButtons.YesNo, MessageBoxIcon.Stop);
				// Yes ends the process with exit code 1. No returns, and the application keeps
				// running.
				if (res == DialogResult.Yes)
				{
					Environment.Exit(1);
				}
			}
			
		}

		private void TraceException(object exception) 
		{
			// Log exception
			Tracing.SyritiaException.TraceInformation("Unexpected Exception:");
			Tracing.SyritiaException.TraceInformation(exception.ToString());
			Tracing.SyritiaException.TraceInformation("Loaded Assemblies:");
			
			// Lists every module of the current process, native DLLs included, not only managed
			// assemblies.
			foreach(System.Diagnostics.ProcessModule module in  System.Diagnostics.Process.GetCurrentProcess().Modules)
			{
				Tracing.SyritiaException.TraceInformation(module.FileName);
			}
		}




	}
}
