using Draviria.Integration;
using Draviria.IntegrationDomain;
using Syritia.ObjectStore;
using Syritia.UIFramework;

namespace Draviria.IntegrationViews
{
    /// <summary>A control shown as an editor window; it learns the frame that holds it.</summary>
    public interface IEditorControl
    {
        IEditorFrame EditorFrame { get; set; }
    }

    /// <summary>A window that keeps its own transaction domain; the command hub makes it current while the window has the focus.</summary>
    public interface ITransactionProvider
    {
        ITransactionDomain TransactionDomain { get; }
    }

    /// <summary>A device's program editor, made from the program configuration by type name.</summary>
    public interface IProgramEditorControl : IEditorControl
    {
        IDevice Device { get; set; }
        IProgramData ProgramData { get; set; }
        /// <summary>True when the device's definition supports programs; read after Device is set.</summary>
        bool CheckSupport { get; }
        bool IsDirty { get; }
        bool SaveProgramToProject();
    }
}

// Imported by 013 (MonitorGraphSet) and 019 (ProgrammingEditor) with nothing taken from them.
namespace Draviria.IntegrationViews.Util { internal class NamespaceDoc { } }
namespace Draviria.IntegrationViews.Transactions { internal class NamespaceDoc { } }
