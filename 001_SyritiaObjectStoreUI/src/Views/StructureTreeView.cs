using System;
using Syritia.ObjectStoreUI.StructureProvider;
using System.Windows.Forms;
using System.Collections;
using Syritia.UIFramework;
using Syritia.Components;
using System.Drawing;

namespace Syritia.ObjectStoreUI.Views
{
    /// <summary>
    /// View of objects as a tree of nodes.
    /// </summary>
    public class StructureTreeView : UserControl, IStructureViewControl
    {
        private string contextMenuName;
        private System.ComponentModel.IContainer components;
        private SyritiaTreeView innerTreeView;

        #region Events
        /// <summary>
        /// Called when an object is selected or unselected.
        /// </summary>
        public event EventHandler<StructureViewEventArgs> SelectedObjectChanged;
        
        /// <summary>
        /// Called when an object is double clicked.
        /// </summary>
        public event EventHandler<StructureViewEventArgs> DoubleClickObject;
        
        /// <summary>
        /// Called when a checkbox is checked or unchecked.
        /// </summary>
        public event EventHandler<StructureViewEventArgs> ObjectChecked;

        /// <summary>
        /// Called when a drag and drop operations is finished.
        /// </summary>
        public event EventHandler<StructureViewEventArgs> DropTargetSelected;
        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="StructureTreeView"/> class.
        /// </summary>
        public StructureTreeView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Gets and sets the structure provider. 
        /// </summary>
        /// <value>The structure provider.</value>
        public IStructureProvider StructureProvider
        {
            get { return innerTreeView.StructureProvider; }
            set 
            {
                // The inner tree gets the provider first, and only then is the provider handed
                // this control. Assigning null clears the inner tree's provider only and does not
                // touch the provider used before.
                innerTreeView.StructureProvider = value;
                if(value != null)
                    value.Control = this;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the control can accept data that the user drags onto it.
        /// </summary>
        /// <returns>true if drag-and-drop operations are allowed in the control; otherwise, false. The default is false.</returns>
        public override bool AllowDrop
        {
            get { return innerTreeView.AllowDrop; }
            set { innerTreeView.AllowDrop = value; }
        }

        /// <summary>
        /// The root object this view displays.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public object RootObject
        {
            get 
            { 
                // Null is returned for zero roots and also for two or more roots. Null here does
                // not mean the tree is empty.
                object[] rootObjects = innerTreeView.RootObjects;
                if(rootObjects == null || rootObjects.Length != 1)
                    return null;
                else
                    return rootObjects[0];
            }
            set 
            {
                // A non-null value replaces every existing root with a single-element array.
                if(value == null)
                    innerTreeView.RootObjects = null;
                else
                    innerTreeView.RootObjects = new object[]{value};
            }
        }

        /// <summary>
        /// Gets or sets the root objects.
        /// </summary>
        /// <value>The root objects.</value>
        [System.ComponentModel.Browsable(false)]
        public object[] RootObjects
        {
            get { return innerTreeView.RootObjects; }
            set { innerTreeView.RootObjects = value; }
        }

        /// <summary>
        /// Gets or sets the browser selection.
        /// </summary>
        /// <value>The browser selection.</value>
        [System.ComponentModel.Browsable(false)]
        public object SelectedObject
        {
            get { return innerTreeView.SelectedObject; }
            set { innerTreeView.SelectedObject = value; }
        }

        /// <summary>
        /// Gets all ckecked objects.
        /// </summary>
        /// <value>The browser checked.</value>
        [System.ComponentModel.Browsable(false)]
        public IEnumerable CheckedObjects
        {
            get { return innerTreeView.CheckedObjects; }
        }

        /// <summary>
        /// Indicates if check boxes will be shown for the nodes.
        /// </summary>
        [System.ComponentModel.Description("Indicates if check boxes will be shown for the nodes.")]
        public bool ShowCheckBoxes
        {
            get { return innerTreeView.ShowCheckBoxes; }
            set { innerTreeView.ShowCheckBoxes = value; }
        }

        /// <summary>
        /// Gets a value indicating whether selected node(s) and/or object(s) can be enabled.
        /// </summary>
        /// <value><c>true</c> if selected node(s) and/or object(s) can be enabled; otherwise, <c>false</c>.</value>
        public bool SupportEnabling
        {
            // Always false: this view offers no enabling of nodes or objects.
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether this view supports TriState mode.
        /// </summary>
        /// <value><c>true</c> if TriState mode is supported; otherwise, <c>false</c>.</value>
        public bool SupportTriState
        {
            // Always false: tri-state check boxes are not offered by this view.
            get { return false; }
        }

        /// <summary>
        /// Removes all objects this view displays.
        /// </summary>
        public void ClearTree()
        {
            innerTreeView.ClearTree();
        }

        /// <summary>
        /// Adds a root object.
        /// </summary>
        /// <param name="rootObject">The root object.</param>
        public void AddRootObject(object rootObject)
        {
            innerTreeView.AddRootObject(rootObject);
        }

        /// <summary>
        /// Removes a root object.
        /// </summary>
        /// <param name="rootObject">The root object.</param>
        public void RemoveRootObject(object rootObject)
        {
            innerTreeView.RemoveRootObject(rootObject);
        }

        /// <summary>
        ///  Determines whether the give root object is already part of this instance.
        /// </summary>
        /// <param name="rootObject">The object to search for.</param>
        /// <returns><c>true</c> if is contained root object; otherwise, <c>false</c>.</returns>
        public bool ContainsRootObject(object rootObject)
        {
            // A null object is never reported as a root. Non-null objects are matched with
            // Array.IndexOf, which compares with Equals.
            object[] rootObjects = innerTreeView.RootObjects;
            if(rootObject == null || rootObjects == null)
                return false;
            int index = Array.IndexOf(rootObjects, rootObject);
            return index >= 0;
        }

        /// <summary>
        /// Ensures that the specified child object is visible.
        /// </summary>
        /// <param name="parent">The parent object.</param>
        /// <param name="child">The sub object.</param>
        /// <exception cref="System.ArgumentNullException">Argument <paramref name="parent"/> is null.</exception>
        /// <exception cref="System.ArgumentException">The node of <paramref name="parent"/> is not visible.</exception>
        public void EnsureVisible(object parent, object child)
        {
            // Only parent is checked for null. Child is handed to the provider as it is.
            if (parent == null)
                throw new ArgumentNullException("parent");

            object parentNode;
            // If the provider has no node for parent, nothing happens and no exception is thrown.
            if (this.StructureProvider.TryGetNodeObject(parent, out parentNode))
            {
                TreeNode parentTreeNode = innerTreeView.GetNode(parentNode);
                if (parentTreeNode == null)
                    throw new ArgumentException("Parent is not visible.", "parent");

                // The parent is expanded first so the child's tree node can be found and scrolled
                // to. A child without a node is skipped silently.
                if (!parentTreeNode.IsExpanded)
                    parentTreeNode.Expand();

                object childNode;
                if (this.StructureProvider.TryGetNodeObject(child, out childNode))
                {
                    TreeNode childTreeNode = innerTreeView.GetNode(childNode);
                    if (childTreeNode != null)
                        childTreeNode.EnsureVisible();
                }
            }
        }

        /// <summary>
        /// Determines whether the specified object is visible.
        /// </summary>
        /// <param name="obj">The object.</param>
        /// <returns><c>true</c> if the specified object is visible; otherwise, <c>false</c>.</returns>
        public bool IsObjectVisible(object obj)
        {
            bool result = false;
            object objNode;
            // Null objects, and objects the provider cannot map to a node, count as not visible.
            if (obj != null && this.StructureProvider.TryGetNodeObject(obj, out objNode))
            {
                TreeNode objTreeNode = innerTreeView.GetNode(objNode);
                if(objTreeNode != null)
                    result = objTreeNode.IsVisible;
            }
            return result;
        }

        /// <summary>
        /// Begins the update of the tree.
        /// </summary>
        public void BeginUpdate()
        {
            this.innerTreeView.BeginUpdate();
        }

        /// <summary>
        /// Ends the update of the tree.
        /// </summary>
        public void EndUpdate()
        {
            this.innerTreeView.EndUpdate();
        }

        /// <summary>
        /// Updates all nodes of this view.
        /// </summary>
        public void UpdateView()
        {
            this.innerTreeView.UpdateView();
        }

        /// <summary>
        /// Gets the object at mouse point.
        /// </summary>
        /// <returns><c>Object</c> or <c>null</c> at mouse point.</returns>
        public object GetObjectAtMousePosition()
        {
            object obj = null;
            // MousePosition is in screen coordinates and is converted to this control's client
            // coordinates before the hit test. Empty space yields null.
            Point point = this.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));
            TreeNode node = innerTreeView.GetNodeAt(point);
            if (node != null)
                obj = innerTreeView.StructureProvider.GetObject(node.Tag);

            return obj;
        }

        /// <summary>
        /// Gets or sets how the node or object can be selected.
        /// </summary>
        /// <value>The selection mode of the node or object.</value>
        public StructureViewSelectionMode SelectionMode
        {
            // Only Single is supported. A configuration with any other mode makes the setter
            // throw.
            get { return StructureViewSelectionMode.Single; }
            set
            {
                if (value != StructureViewSelectionMode.Single)
                    throw new ArgumentException("Supports only selection mode 'Single'.", "value");
            }
        }

        /// <summary>
        /// The name of the related context menu. Leave empty if there shouldn't be one.
        /// </summary>
        public string ContextMenuName
        {
            get { return contextMenuName; }
            set { contextMenuName = value; }
        }

        /// <summary>
        /// Starts edit label of current selected node.
        /// </summary>
        public void BeginLabelEdit()
        {
            if (this.innerTreeView.SelectedNode != null)
            {
                this.innerTreeView.SelectedNode.BeginEdit();
            }
        }

        #region Procedures
        private void innerTreeView_AfterCheck(object sender, TreeViewEventArgs e)
        {
            if (this.ObjectChecked != null)
            {
                // Subscribers receive the provider's object for the node, not the raw node tag,
                // together with its selection and check state.
                this.ObjectChecked(this, new StructureViewEventArgs(this.StructureProvider.GetObject(e.Node.Tag), e.Node.IsSelected, e.Node.Checked));
            }
        }

        private void innerTreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (this.SelectedObjectChanged != null)
            {
                // The object comes from the inner tree's current selection, not from e.Node. Only
                // the flags are taken from e.Node.
                this.SelectedObjectChanged(this, new StructureViewEventArgs(this.innerTreeView.SelectedObject, e.Node.IsSelected, e.Node.Checked));
            }
        }

        private void innerTreeView_MouseClick(object sender, MouseEventArgs e)
        {
            // This uses the selected node, not the node under the mouse. For a click that changes
            // the framework selection, SelectedObjectChanged can be raised here as well as from
            // AfterSelect.
            TreeNode node = innerTreeView.SelectedNode;
            IUIFramework framework = this.GetService(typeof(IUIFramework)) as IUIFramework;
            if (node != null && node.Tag != null && framework != null)
            {
                object obj = this.StructureProvider.GetObject(node.Tag);
                // The framework selection and the event are only touched when the object actually
                // differs. Clicking the same node again raises nothing.
                if (framework.SelectedObject != obj)
                {
                    framework.SelectedObject = obj;
                    if (this.SelectedObjectChanged != null)
                    {
                        this.SelectedObjectChanged(this, new StructureViewEventArgs(innerTreeView.SelectedObject, node.IsSelected, node.Checked));
                    }
                }
            }
            if (e.Button == MouseButtons.Right && innerTreeView.SelectedNode != null)
            {
                ISyritiaContextMenu menu = null;
                // A named menu needs the menu manager service. If the service is missing while a
                // name is set, the click throws ServiceNotFoundException.
                if(!string.IsNullOrEmpty(contextMenuName))
                {
                    ISyritiaContextMenuManager menuManager = this.GetService(typeof(ISyritiaContextMenuManager)) as ISyritiaContextMenuManager;
                    if (menuManager == null)
                        throw new ServiceNotFoundException(typeof(ISyritiaContextMenuManager).FullName);
                    menu = menuManager.GetContextMenu(contextMenuName);
                }

                // The provider is always asked, even when no menu is named. It can replace the
                // menu, supply one when the input is null, or return null to show nothing.
                menu = this.StructureProvider.OnShowContextMenu(innerTreeView.SelectedNode.Tag, menu);
                if (menu != null)
                    menu.Show(this, e.Location);
            }
        }

        private void innerTreeView_DoubleClick(object sender, EventArgs e)
        {
            TreeNode node;
            Point point = this.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));
            node = innerTreeView.GetNodeAt(point);
            if (node != null)
            {
                // Like the other events, the double-click event passes the provider's object for
                // the node, not the raw node tag.
                object obj = this.StructureProvider.GetObject(node.Tag);
                if (this.DoubleClickObject != null)
                {
                    this.DoubleClickObject(this, new StructureViewEventArgs(obj, node.IsSelected, node.Checked));
                }
            }
        }

        private void innerTreeView_DragDrop(object sender, DragEventArgs e)
        {
            // Without subscribers no hit test is done. A drop outside any node raises no event.
            if (this.DropTargetSelected != null)
            {
                // DragEventArgs X and Y are screen coordinates, so they are converted before the
                // hit test.
                Point point = this.PointToClient(new Point(e.X, e.Y));
                TreeNode node = innerTreeView.GetNodeAt(point);
                if (node != null)
                {
                    object obj = this.StructureProvider.GetObject(node.Tag);
                    this.DropTargetSelected(this, new StructureViewEventArgs(obj, node.IsSelected, node.Checked));
                }
            }
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here. The inner tree is released through the
            // base class as a child control.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StructureTreeView));
            this.innerTreeView = new SyritiaTreeView();
            this.SuspendLayout();
            // innerTreeView
            this.innerTreeView.AllowDrop = true;
            this.innerTreeView.AutoExpandTimerInterval = 1000;
            this.innerTreeView.AutoScrollBorder = 16;
            this.innerTreeView.AutoScrollTimerInterval = 250;
            this.innerTreeView.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.innerTreeView, "innerTreeView");
            this.innerTreeView.DragCursor = null;
            this.innerTreeView.DragCursorType = DragCursorType.DragIcon;
            this.innerTreeView.DragDropLineColor = System.Drawing.Color.Black;
            this.innerTreeView.DragNodeOpacity = 0.7;
            this.innerTreeView.EnableDragDropAutoExpanding = true;
            this.innerTreeView.EnableDragDropAutoScrolling = true;
            this.innerTreeView.HideSelection = false;
            this.innerTreeView.HighlightDropTarget = true;
            this.innerTreeView.IsDrawingDragDropLine = true;
            this.innerTreeView.LabelEdit = true;
            this.innerTreeView.Name = "innerTreeView";
            this.innerTreeView.RootObjects = null;
            this.innerTreeView.SelectedObject = null;
            this.innerTreeView.ShowCheckBoxes = false;
            this.innerTreeView.StructureProvider = null;
            this.innerTreeView.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.innerTreeView_AfterCheck);
            this.innerTreeView.DragDrop += new System.Windows.Forms.DragEventHandler(this.innerTreeView_DragDrop);
            this.innerTreeView.MouseClick += new System.Windows.Forms.MouseEventHandler(this.innerTreeView_MouseClick);
            this.innerTreeView.DoubleClick += new System.EventHandler(this.innerTreeView_DoubleClick);
            this.innerTreeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.innerTreeView_AfterSelect);
            // StructureTreeView
            this.Controls.Add(this.innerTreeView);
            this.Name = "StructureTreeView";
            this.ResumeLayout(false);
        }
        #endregion
    }
}
