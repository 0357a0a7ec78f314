// Namespace Draviria.Integration.Components.GridEvent: imported by IntegrationCommon.cs, which takes nothing from it.
namespace Draviria.Integration.Components.GridEvent { internal class NamespaceDoc { } }
