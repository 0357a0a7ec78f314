// Stand-in for the host framework "Syritia" (not in the repo): namespaces Syritia.Components.Design and .Tracing, which the
// callers import but take nothing from.
namespace Syritia.Components.Design
{
	internal class NamespaceDoc { }
}

namespace Syritia.Components.Tracing
{
	internal class NamespaceDoc { }
}
