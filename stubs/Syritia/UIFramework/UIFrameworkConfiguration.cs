// Stand-in for the host framework "Syritia" (not in the repo): the shell's layout, read from section "Syritia.UIFramework".
using System.Xml.Serialization;
using Syritia.Components;

namespace Syritia.UIFramework
{
	[XmlRoot("UIFramework")]
	public class UIFrameworkConfiguration : SyritiaComponentConfiguration
	{
		[XmlAttribute] public string Title;
		/// <summary>Resource base name and assembly of the captions, keyed by menu and command name.</summary>
		[XmlAttribute] public string Captions;
		[XmlElement("Menu")] public MenuConfiguration[] Menus;
		[XmlElement("ToolBar")] public MenuConfiguration[] ToolBars;
		[XmlElement("ControlBar")] public ControlBarConfiguration[] ControlBars;
		[XmlElement("OptionsPage")] public ControlBarConfiguration[] OptionsPages;
		[XmlElement("ContextMenu")] public MenuConfiguration[] ContextMenus;
	}

	public class MenuConfiguration
	{
		[XmlAttribute] public string Name;
		/// <summary>Command names ("-" is a separator) and sub-menus, in their order.</summary>
		[XmlElement("Item", typeof(string)), XmlElement("Menu", typeof(MenuConfiguration))] public object[] Items;
	}

	public class ControlBarConfiguration
	{
		[XmlAttribute] public string Name;
		[XmlAttribute] public string Type;
		[XmlAttribute] public System.Windows.Forms.DockStyle Dock = System.Windows.Forms.DockStyle.Left;
	}
}
