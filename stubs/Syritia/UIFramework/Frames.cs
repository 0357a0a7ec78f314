// Stand-in for the host framework "Syritia" (not in the repo): editor frames as tabs, control bars as docked panels,
// and the options dialog.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Syritia.UIFramework
{
	internal class EditorFrame : IEditorFrame
	{
		private readonly UIFrameworkComponent framework;
		internal readonly TabPage Page = new TabPage();

		public event CancelEventHandler Closing;
		public event EventHandler Closed;

		public EditorFrame(UIFrameworkComponent framework, string documentType, Control control)
		{
			this.framework = framework;
			DocumentType = documentType;
			Control = control;
			Page.Text = documentType;
			Page.Tag = this;
			control.Dock = DockStyle.Fill;
			Page.Controls.Add(control);
			control.Enter += delegate { framework.SetFocusedWindow(this); };
		}

		public Control Control { get; private set; }
		public string DocumentType { get; private set; }
		public Icon Icon { get; set; }

		public string Caption
		{
			get { return Page.Text; }
			set { Page.Text = value; }
		}

		public void Activate()
		{
			framework.ActivateEditor(this);
		}

		public void EndInit()
		{
			framework.ActivateEditor(this);
		}

		public void Close()
		{
			var e = new CancelEventArgs();
			if (Closing != null) Closing(this, e);
			if (e.Cancel) return;
			framework.RemoveEditor(this);
			if (Closed != null) Closed(this, EventArgs.Empty);
		}

		public object GetService(Type serviceType)
		{
			return serviceType.IsInstanceOfType(this) ? this : framework.Site.GetService(serviceType);
		}
	}

	internal class ControlBarFrame : IControlBarFrame
	{
		internal readonly Panel Panel = new Panel();
		internal readonly Splitter Splitter = new Splitter();
		private readonly Label title = new Label();

		public ControlBarFrame(UIFrameworkComponent framework, Control control, string caption, DockStyle dock)
		{
			Control = control;
			title.Dock = DockStyle.Top;
			title.BackColor = SystemColors.ActiveCaption;
			title.ForeColor = SystemColors.ActiveCaptionText;
			control.Dock = DockStyle.Fill;
			Panel.Controls.Add(control);
			Panel.Controls.Add(title);
			Panel.Dock = Splitter.Dock = dock;
			Panel.Width = 240;
			Panel.Height = 160;
			Caption = caption;
			control.Enter += delegate { framework.SetFocusedWindow(this); };
		}

		public Control Control { get; private set; }

		public string Caption
		{
			get { return title.Text; }
			set { title.Text = value; }
		}

		public bool Visible
		{
			get { return Panel.Visible; }
			set { Panel.Visible = Splitter.Visible = value; }
		}
	}

	/// <summary>One tab a configured options page; OK and Apply write the pages that validate.</summary>
	internal class OptionsDialog : Form
	{
		private readonly TabControl tabs = new TabControl();

		public OptionsDialog(ControlBarConfiguration[] pages, UIFrameworkComponent framework)
		{
			Text = framework.Caption(UIFrameworkComponent.OptionsCommand).Replace("&", "").TrimEnd('.');
			Size = new Size(560, 440);
			tabs.Dock = DockStyle.Fill;
			foreach (ControlBarConfiguration page in pages)
			{
				var control = (Control)Activator.CreateInstance(Type.GetType(page.Type, true));
				control.Site = framework.CreateSite(control);
				var tab = new TabPage(framework.Caption(page.Name));
				control.Dock = DockStyle.Fill;
				tab.Controls.Add(control);
				tabs.TabPages.Add(tab);
				((ISyritiaOptionsPage)control).Initialize();
			}
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
			var apply = new Button { Text = "Apply" };
			var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
			var ok = new Button { Text = "OK" };
			apply.Click += delegate { ApplyPages(); };
			ok.Click += delegate { if (ApplyPages()) DialogResult = DialogResult.OK; };
			buttons.Controls.AddRange(new Control[] { cancel, ok, apply });
			Controls.Add(tabs);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		private bool ApplyPages()
		{
			foreach (TabPage tab in tabs.TabPages)
			{
				var page = (ISyritiaOptionsPage)tab.Controls[0];
				if (!page.Validate())
				{
					tabs.SelectedTab = tab;
					page.ShowError();
					return false;
				}
			}
			foreach (TabPage tab in tabs.TabPages) ((ISyritiaOptionsPage)tab.Controls[0]).Apply();
			return true;
		}
	}
}
