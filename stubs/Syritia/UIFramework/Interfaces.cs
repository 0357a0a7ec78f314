// Stand-in for the host framework "Syritia" (not in the repo): the UI shell's interfaces.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Syritia.UIFramework
{
	public interface IUIFramework
	{
		Form MainForm { get; }
		IContext GetContext(string name);
		object SelectedObject { get; set; }
		event EventHandler SelectedObjectChanged;
		EditorFrameCollection Editors { get; }
		IEditorFrame OpenEditorWindow(string documentType, Control control);
		IEditorFrame CurrentEditor { get; }
		event EventHandler CurrentEditorChanged;
		IFrameworkWindow FocusedFrameworkWindow { get; }
		event EventHandler FocusedFrameworkWindowChanged;
		Dictionary<string, IControlBarFrame> ControlBarFrames { get; }
	}

	public interface IFrameworkWindow
	{
		Control Control { get; }
	}

	public interface IControlBarFrame : IFrameworkWindow
	{
		string Caption { get; set; }
		bool Visible { get; set; }
	}

	public interface IEditorFrame : IFrameworkWindow, IServiceProvider
	{
		string Caption { get; set; }
		Icon Icon { get; set; }
		string DocumentType { get; }
		event CancelEventHandler Closing;
		event EventHandler Closed;
		void Activate();
		void Close();
		void EndInit();
	}

	/// <summary>A control shown in a control bar; created from the configuration.</summary>
	public interface IControlBarControl
	{
		void Initialize();
	}

	public interface ISyritiaOptionsPage
	{
		void Initialize();
		bool Validate();
		void ShowError();
		void Apply();
		bool CanHelp();
		void Help();
	}

	public delegate void ContextValueChangedEventHandler(object sender, ContextValueChangedEventArgs e);

	public class ContextValueChangedEventArgs : EventArgs
	{
		public ContextValueChangedEventArgs(object oldValue, object newValue) { OldValue = oldValue; NewValue = newValue; }
		public object OldValue { get; private set; }
		public object NewValue { get; private set; }
	}

	/// <summary>A named value that windows share, such as the selected object.</summary>
	public interface IContext
	{
		object Value { get; set; }
		event ContextValueChangedEventHandler ValueChanged;
	}
}

namespace Syritia.UIFramework
{
	/// <summary>A selection of several objects, one of them focused, or of one object.</summary>
	public interface ISelectedObject
	{
		object SelectedObject { get; }
		System.Collections.IEnumerable SelectedObjects { get; }
		object FocusedObject { get; }
	}

	public interface ISyritiaContextMenu
	{
		void Show(Control control, Point position);
	}

	/// <summary>The context menus that the program's configuration names, made of command names.</summary>
	public interface ISyritiaContextMenuManager
	{
		ISyritiaContextMenu GetContextMenu(string name);
	}

	/// <summary>A category of an editor's toolbox: a control (by assembly and type name) that the toolbox shows.</summary>
	public class CategoryItem
	{
		public string Name { get; set; }
		public string ControlAssemblyName { get; set; }
		public string ControlType { get; set; }
		public bool Selected { get; set; }
	}

	/// <summary>An editor control that offers toolbox categories.</summary>
	public interface IToolboxCategoryProvider
	{
		IList<CategoryItem> Categories { get; }
		Control GetCategoryControl(int index);
		event EventHandler CategoriesChanged;
	}

	/// <summary>An entry of section "Syritia.UIFramework.UILanguages": a language the program's texts are given in.</summary>
	[System.Xml.Serialization.XmlRoot("UILanguage")]
	public class UILanguageConfiguration : Syritia.Components.SyritiaComponentConfigurationListItem
	{
		[System.Xml.Serialization.XmlAttribute] public string LanguageName { get; set; }
	}
}
