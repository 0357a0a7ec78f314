using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationDomain;
using Draviria.IntegrationViews;
using Draviria.MotorProgrammingUI;
using Jigfdt.Fdt100;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.UIFramework;

/// <summary>
/// The program editor as the program joins it: the host framework over a test configuration with the object store,
/// the integration and the program section; a WJ200 drive under a Modbus TCP communication (the real DTMs, registered
/// by the DTM setup); its program made from the program configuration; the editor shown in a window with a frame that
/// gives the store and a message log. Modal dialogs are answered by <see cref="Answer"/>.
/// </summary>
public sealed class Bench : IDisposable
{
	public readonly IObjectStore Store;
	public readonly IConfiguration Configuration;
	public readonly IDevice Drive;
	public readonly IProgramData Program;
	public readonly ProgrammingEditor Editor;
	public readonly Frame EditorFrame;
	public readonly Form Window = new Form { Size = new Size(1024, 720) };
	/// <summary>The texts of the modal dialogs seen, in order.</summary>
	public readonly List<string> Dialogs = new List<string>();
	/// <summary>How a modal dialog is answered: true when handled; otherwise it is accepted (Yes, OK) or closed.</summary>
	public Func<Form, bool> Answer = f => false;
	private readonly Timer answering = new Timer { Interval = 100 };
	private readonly HashSet<Form> seen = new HashSet<Form>();

	public Bench(int port = 0)
	{
		DtmSetup.Program.Main(new string[0]);
		var framework = new SyritiaComponentFramework("Program.Configuration.xml");
		framework.Startup();
		Store = (IObjectStore)framework.GetService(typeof(IObjectStore));
		Configuration = (IConfiguration)framework.GetService(typeof(IConfiguration));
		var containerCatalog = (IDeviceContainerCatalog)framework.GetService(typeof(IDeviceContainerCatalog));
		containerCatalog.UpdateCatalog();
		IDeviceCatalog catalog = containerCatalog.Catalog;
		Store.Solution.SolutionCreating += (s, e) => new CreateNewProjectCommand(Store).Execute();
		answering.Tick += (s, e) => AnswerDialogs();
		answering.Start();

		Store.Solution.New();
		new AddCommunicationCommand(Store, Configuration) { DeviceInformation = catalog.Communications.First(i => i.DisplayName.Contains("TCP")) }.Execute();
		IDevice communication = Configuration.LastDevice;
		IDeviceInformation drive = catalog.Devices.First(i => Configuration.IsAllowToAddDevice(i, communication, communication.Channels[0]));
		new AddDeviceCommand(Store, Configuration) { DeviceInformation = drive, ParentDevice = communication, ParentChannel = communication.Channels[0] }.Execute();
		Drive = Configuration.LastDevice;
		if (port != 0)
		{
			// The drive's bus address: the stand-in drive on this machine.
			var parameters = (IDtmParameter)Drive.ComIDtm;
			string bus = parameters.GetParameters("FDT");
			bus = Regex.Replace(bus, "tcpAddress=\"[^\"]*\"", "tcpAddress=\"127.0.0.1\"");
			bus = Regex.Replace(bus, "tcpPort=\"[^\"]*\"", "tcpPort=\"" + port + "\"");
			Assert(parameters.SetParameters("FDT/DtmDevice/BusInformation", bus), "bus address");
		}

		// The program of the device, made with the device; the editor named by the program configuration.
		var configurationService = (ISyritiaConfigurationService)framework.GetService(typeof(ISyritiaConfigurationService));
		ProgramConfigurationListItem item = ProgramConfigurationListItem.GetProgramConfiguration(configurationService, Drive.Information);
		Program = ((IDeviceData)Drive.DeviceData).Program.Single();

		Editor = (ProgrammingEditor)Assembly.Load(new AssemblyName(item.ControlAssemblyName)).CreateInstance(item.ControlType);
		EditorFrame = new Frame(Editor, Store);
		Editor.Dock = DockStyle.Fill;
		IProgramEditorControl control = Editor;
		control.Device = Drive;
		control.ProgramData = Program;
		control.EditorFrame = EditorFrame;
		Window.Controls.Add(Editor);
		Window.Show();
		Application.DoEvents();
	}

	private static void Assert(bool condition, string what)
	{
		if (!condition) throw new InvalidOperationException(what);
	}

	/// <summary>Runs an action of the editor as the menu does, answering the dialogs it opens.</summary>
	public void Run(Action action)
	{
		action();
		Application.DoEvents();
	}

	private void AnswerDialogs()
	{
		foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f != Window && f.Visible).ToList())
		{
			if (seen.Add(form))
			{
				Dialogs.Add(TextOf(form));
			}
			if (Answer(form))
			{
				continue;
			}
			if (form.GetType().Name == "TypeSelDlg")
			{
				// The drive DTM asks for the model when it is made anew: the one offered is taken.
				((IButtonControl)form.AcceptButton).PerformClick();
			}
			else if (form.GetType().Name == "MessageBoxForm")
			{
				Button yes = AllControls(form).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == "Yes" || b.Text.Replace("&", "") == "OK");
				if (yes != null) yes.PerformClick(); else form.Close();
			}
			else if (form.Modal && form.GetType().Name != "ProgressDialog" && form.GetType().Name != "CompileDialog")
			{
				Button ok = AllControls(form).OfType<Button>().FirstOrDefault(b => b.Name == "OKBtn");
				if (ok == null) form.Close();
				else if (ok.Enabled && form.IsHandleCreated) ok.PerformClick();
			}
		}
	}

	public static IEnumerable<Control> AllControls(Control control)
	{
		foreach (Control child in control.Controls)
		{
			yield return child;
			foreach (Control grandChild in AllControls(child)) yield return grandChild;
		}
	}

	/// <summary>A dialog's type, caption, controls' texts and (for Mono's message box, which draws its text) its message.</summary>
	public static string TextOf(Form form)
	{
		var text = new List<string> { form.GetType().Name, form.Text };
		text.AddRange(AllControls(form).Select(c => c.Text).Where(t => !string.IsNullOrEmpty(t)));
		foreach (FieldInfo field in form.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic))
			if (field.FieldType == typeof(string) && field.Name.Contains("text")) text.Add((string)field.GetValue(form));
		return string.Join("|", text);
	}

	/// <summary>Waits, keeping this thread's message loop going, until the condition holds or the time is up.</summary>
	public static bool WaitFor(Func<bool> condition, int milliseconds = 20000)
	{
		DateTime limit = DateTime.Now.AddMilliseconds(milliseconds);
		while (!condition())
		{
			if (DateTime.Now > limit) return false;
			Application.DoEvents();
			System.Threading.Thread.Sleep(20);
		}
		return true;
	}

	public void Dispose()
	{
		answering.Dispose();
		Window.Dispose();
		Store.Solution.Close();
	}

	/// <summary>The editor window's frame: the object store and the message log as its services.</summary>
	public sealed class Frame : IEditorFrame
	{
		private readonly Control control;
		private readonly IObjectStore store;
		public readonly Log Log = new Log();

		public Frame(Control control, IObjectStore store)
		{
			this.control = control;
			this.store = store;
		}

		public Control Control { get { return control; } }
		public string Caption { get; set; }
		public Icon Icon { get; set; }
		public string DocumentType { get { return "Program"; } }
		public event System.ComponentModel.CancelEventHandler Closing;
		public event EventHandler Closed;
		public void Activate() { }
		public void EndInit() { }

		public void Close()
		{
			var cancel = new System.ComponentModel.CancelEventArgs();
			if (Closing != null) Closing(this, cancel);
			if (!cancel.Cancel && Closed != null) Closed(this, EventArgs.Empty);
		}

		public object GetService(Type serviceType)
		{
			if (serviceType == typeof(IObjectStore)) return store;
			if (serviceType == typeof(IMessageLogs2)) return Log;
			return null;
		}
	}

	/// <summary>The message logs: the lines written, with their jumps.</summary>
	public sealed class Log : IMessageLogs2, IMessageLog2
	{
		public readonly List<KeyValuePair<string, Uri>> Lines = new List<KeyValuePair<string, Uri>>();

		public IMessageLog2 GetMessageLog(string name) { return this; }
		public void ClearMessageLog(string name) { Lines.Clear(); }
		public void Show(string name) { }
		public void Message(string text) { Message(text, null, null, null, MessageSeverity.Information); }
		public void Message(string text, MessageSeverity severity) { Message(text, null, null, null, severity); }
		public void Message(string text, object tag) { Message(text, tag, null, null, MessageSeverity.Information); }
		public void Message(string text, Uri jump) { Message(text, null, jump, null, MessageSeverity.Information); }
		public void Message(string text, object tag, MessageSeverity severity) { Message(text, tag, null, null, severity); }
		public void Message(string text, object tag, Uri jump) { Message(text, tag, jump, null, MessageSeverity.Information); }
		public void Message(string text, Uri jump, MessageSeverity severity) { Message(text, null, jump, null, severity); }
		public void Message(string text, object tag, Uri jump, MessageSeverity severity) { Message(text, tag, jump, null, severity); }
		public void Message(string text, object tag, Uri jump, Uri help, MessageSeverity severity) { Lines.Add(new KeyValuePair<string, Uri>(text, jump)); }
	}
}
