// Stand-in for the host framework "Syritia" (not in the repo): the UI shell. It builds the main window's menus and
// tool bars from command names, keeps the commands of all components, the control bars, editors and contexts.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using Syritia.Components;

namespace Syritia.UIFramework
{
	public class UIFrameworkComponent : SyritiaComponent, IUIFramework, ISyritiaCommandManager, ISyritiaContextMenuManager, IMessageLogs2
	{
		public const string ExitCommand = "Application.Exit";
		public const string OptionsCommand = "Extras.Options";

		private readonly Form mainForm = new Form();
		private readonly TabControl editorTabs = new TabControl();
		private readonly Dictionary<string, Command> commands = new Dictionary<string, Command>();
		/// <summary>The commands that a later component's command of the same name took over, by name.</summary>
		private readonly Dictionary<string, Command> takenOver = new Dictionary<string, Command>();
		private bool commandsGathered;
		private readonly Dictionary<string, IContext> contexts = new Dictionary<string, IContext>();
		private readonly Dictionary<string, IControlBarFrame> controlBars = new Dictionary<string, IControlBarFrame>();
		private readonly EditorFrameCollection editors = new EditorFrameCollection();
		private UIFrameworkConfiguration configuration;
		private ResourceManager captions;
		private object selectedObject;
		private IFrameworkWindow focusedWindow;
		private MessageWindow messages;

		public event EventHandler SelectedObjectChanged;
		public event EventHandler CurrentEditorChanged;
		public event EventHandler FocusedFrameworkWindowChanged;

		public override void Initialize()
		{
			messages = new MessageWindow(this);
			configuration = (UIFrameworkConfiguration)ConfigurationService.ReadConfiguration("Syritia.UIFramework") ?? new UIFrameworkConfiguration();
			if (!string.IsNullOrEmpty(configuration.Captions))
			{
				string[] parts = configuration.Captions.Split(',');
				captions = new ResourceManager(parts[0].Trim(), Assembly.Load(parts[1].Trim()));
			}
			mainForm.Text = configuration.Title;
			// The whole screen, as a maximized frame: the editor area between the docked bars holds the drive's screens.
			mainForm.StartPosition = FormStartPosition.Manual;
			mainForm.Bounds = Screen.PrimaryScreen.WorkingArea;
			editorTabs.Dock = DockStyle.Fill;
			editorTabs.SelectedIndexChanged += delegate { OnEvent(CurrentEditorChanged); SetFocusedWindow(CurrentEditor); };
			// A middle click on an editor's tab closes that editor (its Closing may keep it open).
			editorTabs.MouseUp += delegate(object s, MouseEventArgs e)
			{
				for (int i = 0; e.Button == MouseButtons.Middle && i < editorTabs.TabCount; i++)
					if (editorTabs.GetTabRect(i).Contains(e.Location)) { ((IEditorFrame)editorTabs.TabPages[i].Tag).Close(); break; }
			};
			mainForm.Controls.Add(editorTabs);
			mainForm.FormClosing += delegate(object s, FormClosingEventArgs e) { e.Cancel = !((SyritiaComponentFramework)ComponentFramework).Terminate(); };
			AddCommand(new GlobalSyritiaCommand(ExitCommand, () => mainForm.Close(), () => CommandStates.Enabled));
			AddCommand(new GlobalSyritiaCommand(OptionsCommand, ShowOptions,
				() => configuration.OptionsPages == null ? CommandStates.Disabled : CommandStates.Enabled));
			ComponentFramework.StartupCompleted += delegate { BuildWindow(); };
		}

		public Form MainForm { get { return mainForm; } }

		public object SelectedObject
		{
			get { return selectedObject; }
			set { selectedObject = value; GetContext("Syritia.UIFramework.SelectedObject").Value = value; OnEvent(SelectedObjectChanged); }
		}

		public IContext GetContext(string name)
		{
			IContext context;
			if (!contexts.TryGetValue(name, out context)) contexts[name] = context = new Context();
			return context;
		}

		public EditorFrameCollection Editors { get { return editors; } }

		public Dictionary<string, IControlBarFrame> ControlBarFrames { get { return controlBars; } }

		public IEditorFrame CurrentEditor
		{
			// Mono's tab control may keep a selected index with no tab to select.
			get { return editorTabs.SelectedIndex < 0 || editorTabs.SelectedIndex >= editorTabs.TabPages.Count ? null : (IEditorFrame)editorTabs.SelectedTab.Tag; }
		}

		public IFrameworkWindow FocusedFrameworkWindow { get { return focusedWindow; } }

		public IEditorFrame OpenEditorWindow(string documentType, Control control)
		{
			// The editor is shown by EndInit, after the opener has given the control its frame.
			var frame = new EditorFrame(this, documentType, control);
			editors.Add(frame);
			return frame;
		}

		internal void RemoveEditor(EditorFrame frame)
		{
			editors.Remove(frame);
			// Mono's tab control keeps a stale selected index when a tab goes: the tab to show (the one before the removed
			// selected tab, or none for the last) is selected before and again after the removal.
			TabPage keep = editorTabs.SelectedTab;
			if (keep == frame.Page)
			{
				int i = editorTabs.SelectedIndex;
				keep = editorTabs.TabPages.Count == 1 ? null : editorTabs.TabPages[i == 0 ? 1 : i - 1];
				editorTabs.SelectedIndex = keep == null ? -1 : editorTabs.TabPages.IndexOf(keep);
			}
			editorTabs.TabPages.Remove(frame.Page);
			if (keep != null) editorTabs.SelectedTab = keep;
			OnEvent(CurrentEditorChanged);
		}

		internal void ActivateEditor(EditorFrame frame)
		{
			if (!editorTabs.TabPages.Contains(frame.Page)) editorTabs.TabPages.Add(frame.Page);
			editorTabs.SelectedTab = frame.Page;
			SetFocusedWindow(frame);
		}

		internal void SetFocusedWindow(IFrameworkWindow window)
		{
			if (window == focusedWindow) return;
			focusedWindow = window;
			OnEvent(FocusedFrameworkWindowChanged);
		}

		public CommandInfo GetCommandInfo(string name)
		{
			Command command;
			return Commands().TryGetValue(name, out command) ? new CommandInfo(command, Caption(name)) : null;
		}

		/// <summary>The caption of a menu or command name, else the name itself.</summary>
		public string Caption(string name)
		{
			return (captions == null ? null : captions.GetString(name)) ?? name;
		}

		private void AddCommand(Command command)
		{
			Command earlier;
			if (commands.TryGetValue(command.OriginalName, out earlier) && !takenOver.ContainsKey(command.OriginalName))
				takenOver[command.OriginalName] = earlier;
			commands[command.OriginalName] = command;
		}

		/// <summary>
		/// The command of a context menu item: where the command of its name has nothing to do here (None), the one it
		/// took over (the view's own command, e.g. 001's Edit.Delete under 016's).
		/// </summary>
		private Command ContextCommand(string name)
		{
			Command command, earlier;
			if (!Commands().TryGetValue(name, out command)) return null;
			return command.GetCommandState(CommandContext) == CommandStates.None && takenOver.TryGetValue(name, out earlier) ? earlier : command;
		}

		private void OnEvent(EventHandler handler)
		{
			if (handler != null) handler(this, EventArgs.Empty);
		}

		/// <summary>The commands of all components, gathered the first time one is needed, when every component has started.</summary>
		private Dictionary<string, Command> Commands()
		{
			if (!commandsGathered)
			{
				commandsGathered = true;
				foreach (SyritiaComponent component in ((SyritiaComponentFramework)ComponentFramework).Components)
					if (component != this)
						foreach (Command command in component.Commands)
							AddCommand(command);
			}
			return commands;
		}

		/// <summary>After every component has started: creates the control bars, menus and tool bars.</summary>
		private void BuildWindow()
		{
			var messageBar = new ControlBarFrame(this, messages, "Messages", DockStyle.Bottom);
			controlBars["Messages"] = messageBar;
			mainForm.Controls.Add(messageBar.Splitter);
			mainForm.Controls.Add(messageBar.Panel);
			foreach (ControlBarConfiguration bar in configuration.ControlBars ?? new ControlBarConfiguration[0])
			{
				var control = (Control)Activator.CreateInstance(Type.GetType(bar.Type, true));
				control.Site = CreateSite(control);
				var frame = new ControlBarFrame(this, control, Caption(bar.Name), bar.Dock);
				frame.Panel.Name = bar.Name;
				controlBars[bar.Name] = frame;
				mainForm.Controls.Add(frame.Splitter);
				mainForm.Controls.Add(frame.Panel);
				if (control is IControlBarControl) ((IControlBarControl)control).Initialize();
			}
			BuildToolbox();
			foreach (MenuConfiguration tools in configuration.ToolBars ?? new MenuConfiguration[0])
			{
				var strip = new ToolStrip();
				foreach (string name in tools.Items) strip.Items.Add(CreateItem(name, true));
				mainForm.Controls.Add(strip);
				Application.Idle += delegate { UpdateItems(strip.Items); };
			}
			var menu = new MenuStrip();
			foreach (MenuConfiguration m in configuration.Menus ?? new MenuConfiguration[0]) menu.Items.Add(CreateMenu(m));
			mainForm.MainMenuStrip = menu;
			mainForm.Controls.Add(menu);
		}

		/// <summary>
		/// The toolbox control bar: a tab for each category that the current editor's control offers
		/// (IToolboxCategoryProvider), holding the category's control; filled anew when the editor or its categories change.
		/// </summary>
		private void BuildToolbox()
		{
			var toolbox = new TabControl();
			var frame = new ControlBarFrame(this, toolbox, Caption("Toolbox"), DockStyle.Right);
			controlBars["Toolbox"] = frame;
			mainForm.Controls.Add(frame.Splitter);
			mainForm.Controls.Add(frame.Panel);
			IList<CategoryItem> shown = null;
			Application.Idle += delegate
			{
				var provider = CurrentEditor == null ? null : CurrentEditor.Control as IToolboxCategoryProvider;
				IList<CategoryItem> categories = provider == null ? null : provider.Categories;
				if (categories == shown) return;
				shown = categories;
				toolbox.TabPages.Clear();
				for (int i = 0; categories != null && i < categories.Count; i++)
				{
					var page = new TabPage(categories[i].Name);
					Control control = provider.GetCategoryControl(i);
					if (control != null) page.Controls.Add(control);
					toolbox.TabPages.Add(page);
				}
			};
		}

		private ToolStripMenuItem CreateMenu(MenuConfiguration m)
		{
			var top = new ToolStripMenuItem(Caption(m.Name)) { Name = m.Name, Tag = m };
			foreach (object item in m.Items ?? new object[0])
				top.DropDownItems.Add(item is string ? CreateItem((string)item, false) : CreateMenu((MenuConfiguration)item));
			if (m.Name == "View") top.DropDownOpening += delegate { FillViewMenu(top); };
			else if (m.Name == "Window") top.DropDownOpening += delegate { FillWindowMenu(top); };
			top.DropDownOpening += delegate { UpdateItems(top.DropDownItems); };
			return top;
		}

		private ToolStripItem CreateItem(string name, bool button, bool context = false)
		{
			if (name == "-") return new ToolStripSeparator();
			ToolStripItem item = button ? (ToolStripItem)new ToolStripButton(Caption(name)) : new ToolStripMenuItem(Caption(name));
			item.Name = name;
			if (context) item.Click += delegate { Command command = ContextCommand(name); if (command != null) command.Execute(CommandContext); };
			else item.Click += delegate { Run(name); };
			return item;
		}

		private void Run(string name)
		{
			Command command;
			if (Commands().TryGetValue(name, out command)) command.Execute(CommandContext);
		}

		/// <summary>The context a command runs in: the control of the focused control bar or editor, else the main window.</summary>
		private object CommandContext
		{
			get { return focusedWindow != null ? (object)focusedWindow.Control : mainForm; }
		}

		/// <summary>A context menu of the configuration, its items enabled by their commands' states when it opens.</summary>
		public ISyritiaContextMenu GetContextMenu(string name)
		{
			MenuConfiguration m = Array.Find(configuration.ContextMenus ?? new MenuConfiguration[0], c => c.Name == name);
			if (m == null) return null;
			var strip = new ContextMenuStrip();
			foreach (string item in m.Items ?? new object[0]) strip.Items.Add(CreateItem(item, false, true));
			strip.Opening += delegate { UpdateItems(strip.Items, true); };
			return new ContextMenu(strip);
		}

		private class ContextMenu : ISyritiaContextMenu
		{
			private readonly ContextMenuStrip strip;
			public ContextMenu(ContextMenuStrip strip) { this.strip = strip; }
			public void Show(Control control, System.Drawing.Point position) { strip.Show(control, position); }
		}

		/// <summary>Enables, checks or hides each item by its command's state; a collection command shows its sub-commands in its place.</summary>
		private void UpdateItems(ToolStripItemCollection items, bool context = false)
		{
			for (int i = items.Count - 1; i >= 0; i--)
			{
				ToolStripItem item = items[i];
				if (item.Tag is CommandInfo) { items.RemoveAt(i); continue; }
				Command command = null;
				if (context) command = ContextCommand(item.Name);
				else Commands().TryGetValue(item.Name, out command);
				if (item is ToolStripSeparator || command == null) { item.Enabled = item is ToolStripSeparator || item.Tag != null; continue; }
				CommandStates state = command.GetCommandState(CommandContext);
				item.Enabled = state == CommandStates.Enabled || state == CommandStates.Checked;
				item.Visible = state != CommandStates.Invisible;
				if (item is ToolStripMenuItem) ((ToolStripMenuItem)item).Checked = state == CommandStates.Checked;
				else if (item is ToolStripButton) ((ToolStripButton)item).Checked = state == CommandStates.Checked;
				var collection = command as CollectionCommand;
				if (collection == null) continue;
				item.Visible = false;
				IList subs = collection.SubCommandInfos;
				for (int j = subs.Count - 1; j >= 0; j--)
				{
					var info = (CommandInfo)subs[j];
					ToolStripItem sub = info.DisplayName == "-" ? (ToolStripItem)new ToolStripSeparator() : new ToolStripMenuItem(info.DisplayName ?? info.SystemName);
					sub.Tag = info;
					if (info.Command != null) sub.Click += delegate { info.Execute(string.Empty, mainForm); };
					if (info.Command != null && !(sub is ToolStripSeparator))
						sub.Enabled = info.Command.GetCommandState(mainForm) != CommandStates.Disabled;
					items.Insert(i + 1, sub);
				}
			}
		}

		private static void RemoveWindowItems(ToolStripMenuItem menu)
		{
			for (int i = menu.DropDownItems.Count - 1; i >= 0; i--)
				if (menu.DropDownItems[i].Tag is IFrameworkWindow) menu.DropDownItems.RemoveAt(i);
		}

		private void FillViewMenu(ToolStripMenuItem view)
		{
			RemoveWindowItems(view);
			foreach (KeyValuePair<string, IControlBarFrame> bar in controlBars)
			{
				IControlBarFrame frame = bar.Value;
				var item = new ToolStripMenuItem(frame.Caption) { Checked = frame.Visible, Tag = frame };
				item.Click += delegate { frame.Visible = !frame.Visible; };
				view.DropDownItems.Add(item);
			}
		}

		private void FillWindowMenu(ToolStripMenuItem window)
		{
			RemoveWindowItems(window);
			foreach (IEditorFrame editor in editors)
			{
				IEditorFrame frame = editor;
				var item = new ToolStripMenuItem(frame.Caption) { Checked = frame == CurrentEditor, Tag = frame };
				item.Click += delegate { frame.Activate(); };
				window.DropDownItems.Add(item);
			}
		}

		public IMessageLog2 GetMessageLog(string name) { return messages.GetMessageLog(name); }
		public void ClearMessageLog(string name) { messages.ClearMessageLog(name); }
		public void Show(string name) { messages.Show(name); }

		internal void ShowControlBar(Control control)
		{
			foreach (IControlBarFrame bar in controlBars.Values) if (bar.Control == control) bar.Visible = true;
		}

		private void ShowOptions()
		{
			using (var dialog = new OptionsDialog(configuration.OptionsPages, this)) dialog.ShowDialog(mainForm);
		}

		internal ISite CreateSite(IComponent component)
		{
			return new ServiceSite(Site, component);
		}
	}

	public class EditorFrameCollection : System.Collections.ObjectModel.Collection<IEditorFrame>
	{
		/// <summary>Closes every editor whose Closing is not cancelled.</summary>
		public void CloseAll()
		{
			foreach (IEditorFrame editor in new List<IEditorFrame>(this)) editor.Close();
		}
	}

	/// <summary>Sites a control that the shell creates, so that it reaches the framework's services.</summary>
	internal class ServiceSite : ISite
	{
		private readonly IServiceProvider services;
		public ServiceSite(IServiceProvider services, IComponent component) { this.services = services; Component = component; }
		public IComponent Component { get; private set; }
		public IContainer Container { get { return null; } }
		public bool DesignMode { get { return false; } }
		public string Name { get; set; }
		public object GetService(Type serviceType) { return services.GetService(serviceType); }
	}

	internal class Context : IContext
	{
		private object value;
		public event ContextValueChangedEventHandler ValueChanged;

		public object Value
		{
			get { return value; }
			set
			{
				object old = this.value;
				this.value = value;
				if (!Equals(old, value) && ValueChanged != null) ValueChanged(this, new ContextValueChangedEventArgs(old, value));
			}
		}
	}
}
