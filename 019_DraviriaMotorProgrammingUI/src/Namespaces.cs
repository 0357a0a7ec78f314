// Empty namespaces for usings that name namespaces of another version (ProgrammingEditor.Delegates.cs's header and a few
// lines in the TasksAndToolbox, ImportExportAndEdit, FindReplace and SourceLoading pieces and
// FindReplace/SearchDialogCreateInfo.cs): nothing is taken from them.
namespace Syritia.Components.CustomMultiTabControlSpace { }
namespace Syritia.ObjectStore.Transactions { }
namespace Syritia.UIFramework.Navigation { }
namespace Draviria.IntegrationDomain.Domain { }
namespace Draviria.IntegrationDomain.Event { }
namespace Draviria.IntegrationData { }
namespace Draviria.Programming.Message { }
namespace Draviria.Integration.Data { }
namespace Draviria.Integration.Filters { }
namespace Draviria.Integration.Setup { }
namespace Draviria.Integration.Metadata { }
namespace Draviria.Integration.Services { }
namespace Draviria.DeviceContainer.V3.FdtDeviceContainer.FieldbusInstallConfiguration { }
namespace Draviria.MotorProgrammingData.TransferSupport.RowData { }
namespace Draviria.MotorProgrammingInfo.Plugin { }
namespace Draviria.MotorProgrammingInfo.Compiler.Hex { }
namespace Draviria.MotorProgrammingMessage.Globalization { }
namespace Draviria.MotorProgrammingUI.CodeEditor { }
namespace Draviria.MotorProgrammingUI.MessageManager.Globalization { }
namespace Draviria.MotorProgrammingUI.Converter { }
namespace Draviria.MotorProgrammingCommon.UI.CustomControl { }
namespace Draviria.MotorProgrammingCommon.Globalization { }
namespace Draviria.MotorProgrammingCommon.Util { }
namespace Draviria.MotorProgrammingCommon.Types { }
