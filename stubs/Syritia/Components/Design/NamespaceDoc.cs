// Stand-in for the host framework "Syritia" (not in the repo): namespace Syritia.Components.Design, which the
// callers import but take nothing from.
namespace Syritia.Components.Design
{
	internal class NamespaceDoc { }
}
