// Stand-in for the host framework "Syritia" (not in the repo): namespaces UIFramework (the UI framework's older root
// namespace) and Syritia.UIFramework.Settings, which the callers import but take nothing from; the property view,
// which the callers only test controls against.
namespace UIFramework { internal class NamespaceDoc { } }
namespace Syritia.UIFramework.Settings { internal class NamespaceDoc { } }
namespace Syritia.Views
{
	/// <summary>The framework's property grid view.</summary>
	public class PropertyView : System.Windows.Forms.UserControl { }
}
