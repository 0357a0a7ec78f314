// Namespaces that this part's files import but take nothing from (ProjectTreeView, MonitorGraphSet, CompareButton);
// none of the parts or stand-ins holds them.
namespace Draviria.IntegrationUI.Wizards { internal class NamespaceDoc { } }
namespace Draviria.IntegrationUI.Commands { internal class NamespaceDoc { } }
namespace Draviria.DeviceSchema.ParameterSchema { internal class NamespaceDoc { } }
namespace Draviria.DeviceSchema.CommandSchema { internal class NamespaceDoc { } }
namespace Syritia.ObjectStoreUI.Control { internal class NamespaceDoc { } }
namespace Syritia.ObjectStoreUI.Controls.ObjectExplorer { internal class NamespaceDoc { } }
