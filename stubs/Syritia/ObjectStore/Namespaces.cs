// Stand-in for the host framework "Syritia" (not in the repo): namespaces that the callers import but take nothing
// from.
namespace Syritia.ObjectStore.Persistence { internal class NamespaceDoc { } }
namespace Syritia.Aop { internal class NamespaceDoc { } }
namespace Syritia.Transactions { internal class NamespaceDoc { } }
namespace Syritia.ObjectStoreExtensions { internal class NamespaceDoc { } }
namespace Syritia.ObjectStore.Commands { internal class NamespaceDoc { } }
