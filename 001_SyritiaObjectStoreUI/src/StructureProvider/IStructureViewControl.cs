using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Syritia.ObjectStoreUI.StructureProvider
{
    /// <summary>
    /// View side of the pair. StructureProvider points to the provider and
    /// IStructureProvider.Control points back, so both have to be set for each side to reach the
    /// other.
    /// </summary>
    public interface IStructureViewControl : IComponent, IDisposable
    {
        event EventHandler<StructureViewEventArgs> ObjectChecked;

        event EventHandler<StructureViewEventArgs> SelectedObjectChanged;

        event EventHandler<StructureViewEventArgs> DropTargetSelected;

        /// <summary>
        /// Occurs when the control loads.
        /// </summary>
        event EventHandler Load;

        event EventHandler VisibleChanged;

        /// <summary>
        /// Occurs when the control is entered with the tab key.
        /// </summary>
        event EventHandler Enter;

        /// <summary>
        /// When false, IStructureProvider.Enabled is not called, as that member's remarks require.
        /// </summary>
        bool SupportEnabling { get; }
        /// <summary>
        /// Whether check boxes can show CheckState.Indeterminate as a third state besides Checked
        /// and Unchecked.
        /// </summary>
        bool SupportTriState { get; }

        IStructureProvider StructureProvider { get; set; }
        /// <summary>
        /// Single root. RootObjects is the form with several roots. Setting a new root is when
        /// IStructureProvider.OnRootChanged is called.
        /// </summary>
        object RootObject { get; set; }
        object[] RootObjects { get; set; }
        object SelectedObject { get; set; }

        /// <summary>
        /// Gets or sets which control borders are docked to its parent control and determines how a control is resized with its parent.
        /// </summary>
        DockStyle Dock { get; set; }

        /// <summary>
        /// Gets or sets the border style of the tree view control.
        /// </summary>
        BorderStyle BorderStyle { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the control and all its child controls are displayed.
        /// </summary>
        bool Visible { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether a check box is displayed next to each tree view node.
        /// </summary>
        bool ShowCheckBoxes { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the tree view control accepts items that are dragged and dropped on it.
        /// </summary>
        bool AllowDrop { get; set; }

        /// <summary>
        /// Gets or sets the selection mode of the control.
        /// </summary>
        StructureViewSelectionMode SelectionMode { get; set; }

        /// <summary>
        /// Gets or sets the name to be used as a context menu on right click.
        /// </summary>
        string ContextMenuName { get; set; }

        /// <summary>
        /// Ensures that the specified child is visible by expanding nodes
        /// and scrolling the control.
        /// </summary>
        /// <param name="parent"></param>
        /// <param name="child"></param>
        void EnsureVisible(object parent, object child);

        /// <summary>
        /// Refreshes the view.
        /// </summary>
        void UpdateView();

        /// <summary>
        /// Gets the object at the mouse position.
        /// </summary>
        /// <returns></returns>
        object GetObjectAtMousePosition();

        /// <summary>
        /// True if <paramref name="obj"/> is visible in the view, otherwise false.
        /// </summary>
        /// <param name="obj"></param>
        bool IsObjectVisible(object obj);

        /// <summary>
        /// Begins delay drawing.
        /// </summary>
        void BeginUpdate();

        /// <summary>
        /// Ends delay drawing.
        /// </summary>
        void EndUpdate();

        /// <summary>
        /// Begin editing of selected item.
        /// </summary>
        void BeginLabelEdit();
    }
}
