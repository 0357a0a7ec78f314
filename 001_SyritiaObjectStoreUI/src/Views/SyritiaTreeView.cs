/*
 * A Windows Forms tree view that shows objects supplied by an IStructureProvider and adds drag and
 * drop, label editing and check boxes on top of TreeView. Root objects are mapped to provider node
 * objects and turned into TreeNodes by AddNode, which records each one in treeNodeTable and hands
 * the provider change handlers. Children load only when a node expands, replacing a placeholder
 * child, and are discarded again on collapse. Change events from the provider flow back through
 * bindingObject_PropertyChanged and bindingList_ListChanged into UpdateNode or into structural
 * edits of the loaded nodes. During a drag, OnDragOver picks the target node, insert position and
 * effect by asking the provider, and OnDragDrop carries it out. Painting is double-buffered in
 * WndProc so the drop line can be drawn over the native tree. StructureProvider must be set before
 * roots are assigned or added.
 */
using System;
using System.Drawing;
using System.Diagnostics;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices; //Needed forDllimport
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using Syritia.ObjectStoreUI.StructureProvider;
using Syritia.ObjectStoreUI;

namespace Syritia.ObjectStoreUI.Views
{
    /// <summary>
    /// Every node's Tag holds the provider's node object for it, except expand placeholders, whose
    /// Tag is null; most methods rely on that to tell loaded children from the placeholder.
    /// </summary>
    internal class SyritiaTreeView
        : TreeView
    {
        #region constants

        /// <summary>
        /// Bit values tested against DragEventArgs.KeyState, where 4 marks Shift, 8 Ctrl and 32
        /// Alt.
        /// </summary>
        protected const int ShiftKey = 4;
        protected const int CtrlKey = 8;
        protected const int AltKey = 32;

        #endregion

        #region fields

        /// <summary>
        /// Auto-scroll state: OnDragOver sets autoScrollDir and starts or stops
        /// autoScrollDragDropTimer, whose ticks scroll one row in that direction.
        /// </summary>
        private bool autoScrollEnabled;
            private int autoScrollBorder;
            private int autoScrollTimerInterval;
            private AutoScrollDirection autoScrollDir;
            private Timer autoScrollDragDropTimer;

        /// <summary>
        /// Auto-expand: the timer runs while the pointer rests on the same drop target, and each
        /// tick expands that node, which loads its children through OnBeforeExpand.
        /// </summary>
        private bool autoExpandEnabled;
            private int autoExpandNodeTimerInterval;
            private Timer expandDropTargetTimer;

        private bool highlightDropTarget;
            /// <summary>
            /// Node currently highlighted as the drop target; null outside a drag over a node and
            /// after CleanupAfterDragDrop.
            /// </summary>
            private TreeNode currentDropTargetNode;

            /// <summary>
            /// Colors the target had before it was highlighted; Color.Empty in both means nothing
            /// was saved, and restoring then falls back to the window colors.
            /// </summary>
            private Color originalBackColor = Color.Empty;
            private Color originalForeColor = Color.Empty;

        private bool drawDropLine = true;
            private Color dropLineColor = Color.Black;
            /// <summary>
            /// A yInsertLine of -1 means no drop line; otherwise the line runs from xInsertLineL to
            /// xInsertLineR at that y, in client coordinates.
            /// </summary>
            protected int yInsertLine = -1;
            protected int xInsertLineL = -1;
            protected int xInsertLineR = -1;

        /// <summary>
        /// Back buffer for the WM_PAINT path in WndProc; OnResize keeps it the size of the control.
        /// </summary>
        private Bitmap internalBitmap;
        private Graphics internalGraphics;

        /// <summary>
        /// The drag effect for which OnGiveFeedback swaps in the custom cursor or the plain arrow
        /// beside the ghost form.
        /// </summary>
        private DragDropEffects dragMode = DragDropEffects.Move;

        /// <summary>
        /// Node last pressed with the mouse; it is kept when a press hits empty space, and the
        /// ghost image is built from it through formDrag.Origin.
        /// </summary>
        protected TreeNode lastNode;
        private int dragImageIndex;

        private Color dragOverNodeForeColor = SystemColors.HighlightText;
        private Color dragOverNodeBackColor = SystemColors.Highlight;

        private Cursor dragCursor;
        private DragCursorType dragCursorType = DragCursorType.DragIcon;

        /// <summary>
        /// Drag preview form with a picture box and a label, moved to follow the pointer during
        /// OnDragOver.
        /// </summary>
        private FormDrag formDrag;

        private IStructureProvider structureProvider;

        /// <summary>
        /// Provider node objects for the root nodes; list order is the order of the root nodes,
        /// since ReloadTree and AddRootObject insert each at its list index.
        /// </summary>
        private List<object> rootNodeObjects = new List<object>();
        /// <summary>
        /// Maps each loaded node object to its TreeNode. Only nodes now in the tree have entries,
        /// so objects under collapsed or never-expanded nodes are absent. Dictionary.Add in
        /// RegisterObject throws if the same node object is registered twice.
        /// </summary>
        private Dictionary<object, TreeNode> treeNodeTable = new Dictionary<object, TreeNode>();

        /// <summary>
        /// Nesting depth of setWaitCursor calls; only the first call shows the wait cursor, and
        /// only the matching last reset restores the default.
        /// </summary>
        private int waitCursorReference;
        /// <summary>
        /// Node waiting for its second, real BeginEdit; set between the cancelled first edit
        /// request and SetEditableNodeText.
        /// </summary>
        private TreeNode editNode;
        /// <summary>
        /// Node dragged from this tree; the drag handlers refuse it as its own drop target.
        /// </summary>
        private TreeNode currentSourceNode;
        /// <summary>
        /// Insert position last computed by OnDragOver; OnDragDrop reuses it without computing it
        /// again.
        /// </summary>
        private InsertMode currentInsertMode;

        /// <summary>
        /// True while OnAfterCheck walks a subtree, so the AfterCheck raised by its own Checked
        /// assignments is ignored.
        /// </summary>
        private bool updateCheck;
        private bool showCheckBoxes;
        #endregion

        #region components

        /// <summary>
        /// Owns both image lists, so disposing it in Dispose releases them.
        /// </summary>
        private IContainer components;
            /// <summary>
            /// The tree's own image list, filled on demand by AddNode and UpdateNode under keys
            /// built from provider indices, so each base and overlay combination is composed once.
            /// </summary>
            private ImageList imageList;
            /// <summary>
            /// Entries 0, 1 and 2 hold the unchecked, checked and tristate glyphs that the
            /// StateImageIndex values 0, 1 and 2 select.
            /// </summary>
            private ImageList stateImageList;

        #endregion

        #region Windows API

        //See:  http://msdn.microsoft.com/en-us/library/aa770065(VS.85).aspx
        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        private static extern int SendMessage(IntPtr hWnd, int wMsg, IntPtr wParam, int lParam);
        #endregion

        //---------------------------------------------------------------

        #region events

        public new event PaintEventHandler Paint
        {
            // Handlers go straight to the base event; the constructor subscribes
            // DragDropTreeView_Paint here, and WndProc raises the event against the back buffer.
            add { base.Paint += value; }
            remove { base.Paint -= value; }
        }

        #endregion

        #region constructors

        /// <summary>
        /// Both timers stay stopped until a drag moves over the tree; OnDragOver starts them and
        /// CleanupAfterDragDrop stops them.
        /// </summary>
        public SyritiaTreeView()
        {
            this.InitializeComponent();

            // The auto-scroll band starts one row tall, for example 16 pixels when ItemHeight is
            // 16.
            this.autoScrollBorder = base.ItemHeight;
            this.autoExpandNodeTimerInterval = 1000;
            this.autoScrollTimerInterval = 250;

            this.autoScrollEnabled = true;
            this.autoExpandEnabled = true;

            this.highlightDropTarget = true;

            this.expandDropTargetTimer = new Timer();
            this.expandDropTargetTimer.Interval = this.autoExpandNodeTimerInterval;
            this.expandDropTargetTimer.Enabled = false;
            this.expandDropTargetTimer.Tick += new EventHandler(this.ExpandDropTargetTimerProcessor);

            this.autoScrollDragDropTimer = new Timer();
            this.autoScrollDragDropTimer.Interval = this.autoScrollTimerInterval;
            this.autoScrollDragDropTimer.Enabled = false;
            this.autoScrollDragDropTimer.Tick += new EventHandler(this.AutoScrollDragDropTimerProcessor);

            this.Paint += new PaintEventHandler(this.DragDropTreeView_Paint);

            this.SetStyle(ControlStyles.DoubleBuffer, true);

            // The preview form takes the tree's font and background and stays hidden until
            // OnDragOver shows it.
            this.formDrag = FormDrag.GetForm();
            this.formDrag.labelText.Font = this.Font;
            this.formDrag.BackColor = this.BackColor;

            if (this.dragCursorType == DragCursorType.Custom
                && this.dragCursor != null)
            {
                this.DragCursor = this.dragCursor;
            }

            this.formDrag.Visible = false;
        }

        #endregion

        //===============================================================

        #region properties

        // Property to enable/disable highlighting the drop target node.
        //

        public bool HighlightDropTarget
        {
            get { return this.highlightDropTarget; }
            set { this.highlightDropTarget = value; }
        }

        
        
        

            // Property to enable/disable auto scrolling.
            //
            public bool EnableDragDropAutoScrolling
            {
                get { return this.autoScrollEnabled; }
                set { this.autoScrollEnabled = value; }
            }

            // Property to enable/disable auto expanding.
            //
            public bool EnableDragDropAutoExpanding
            {
                get { return this.autoExpandEnabled; }
                set { this.autoExpandEnabled = value; }
            }

            // Property to get/set the auto scrolling border.
            //
            public int AutoScrollBorder
            {
                get { return this.autoScrollBorder; }

                set
                {
                    // Zero and negative values are ignored and the previous value stays; the two
                    // interval setters below follow the same rule.
                    if (value > 0)
                    {
                        this.autoScrollBorder = value;
                    }
                }
            }

            // Property to get/set the auto scrolling timer interval.
            //
            public int AutoScrollTimerInterval
            {
                get { return this.autoScrollTimerInterval; }

                set
                {
                    if (value > 0)
                    {
                        this.autoScrollTimerInterval = value;
                    }
                }
            }

            // Property to get/set the node expanding timer interval.
            //
            public int AutoExpandTimerInterval
            {
                get { return this.autoExpandNodeTimerInterval; }

                set
                {
                    if (value > 0)
                    {
                        this.autoExpandNodeTimerInterval = value;
                    }
                }
            }

        //---------------------------------------------------------------

        // Property to draw/not draw a line at the drop position.
        //
        public bool IsDrawingDragDropLine { get { return this.drawDropLine; } set { this.drawDropLine = value; } }

            // Property to set/get the drag drop line color.
            //
            public Color DragDropLineColor { get { return this.dropLineColor; } set { this.dropLineColor = value; } }

        //---------------------------------------------------------------

        // Property to set/get the drag cursor.
        //
        // May return null, in which case tree view's default cursor is used.
        //
        // The cursor is only used when the drag cursor type is Custom.
        //
        public Cursor DragCursor
        {
            get { return this.dragCursor; } 

            set
            {
                if (value == this.dragCursor)
                {
                    return;
                }

                this.dragCursor = value;
            }
        }

        // Property to set/get the drag cursor type.
        //
        public DragCursorType DragCursorType { get { return this.dragCursorType; } set { this.dragCursorType = value; } }

        // Property to set/get the node opacity.
        //
        public double DragNodeOpacity
        {
            get
            {
                // Form.Opacity runs from 0.0, fully transparent, to 1.0, opaque.
                return (this.formDrag.Opacity);
            }

            set
            {
                this.formDrag.Opacity = value;
            }
        }

        //---------------------------------------------------------------

        // Method to get the node with the matching tag.
        //
        public TreeNode GetNode(object tag)
        {
            // Returns null when the tag has no loaded node; a null tag makes the dictionary lookup
            // throw ArgumentNullException.
            TreeNode node;
            this.treeNodeTable.TryGetValue(tag, out node);
            return node;
        }

        // Property to set the image list.
        //
        internal ImageList DragImageList
        {
            get
            {
                return this.formDrag.imageList;
            }

            set
            {
                this.formDrag.imageList = value;

                // The picture changes only when the stored index falls inside the new list; an
                // index of 3 with a two-image list leaves the old picture in place.
                if (this.formDrag.imageList.Images.Count > this.dragImageIndex
                    && this.formDrag.imageList.Images[this.dragImageIndex] != null)
                {
                    this.formDrag.pictureBox.Image = this.formDrag.imageList.Images[this.dragImageIndex];
                    this.formDrag.Height = this.formDrag.pictureBox.Image.Height;
                }

                // Before the window handle exists only the preview form is updated.
                if (!this.IsHandleCreated)
                {
                    return;
                }

                // Enables the operating system to register the drag image from
                // the assigned image list or reset any previously registered drag image for the tree view.

                //See : http://msdn.microsoft.com/en-us/library/bb761248(VS.85).aspx
                SyritiaTreeView.SendMessage(new IntPtr(4361), 0, (value == null) ? IntPtr.Zero : value.Handle, 0);
            }
        }

        // Property to set the image index.
        //
        internal int DragImageIndex
        {
            get
            {
                // Returns -1 without a list and clamps an index past the end to the last entry: an
                // index of 7 with 5 images gives 4, and an empty list gives 0.
                if (this.formDrag.imageList == null)
                {
                    return -1;
                }

                if (this.dragImageIndex >= this.formDrag.imageList.Images.Count)
                {
                    return Math.Max(0, this.formDrag.imageList.Images.Count - 1);
                }

                return this.dragImageIndex;
            }

            set
            {
                // The form and its label take the image's height; the index is stored even when no
                // image is shown.
                if (this.formDrag.imageList.Images.Count > 0
                    && this.formDrag.imageList.Images[value] != null)
                {
                    this.formDrag.pictureBox.Image = this.formDrag.imageList.Images[value];

                    this.formDrag.Size = new Size(this.formDrag.Width,
                                                    this.formDrag.pictureBox.Image.Height);

                    this.formDrag.labelText.Size = new Size(this.formDrag.labelText.Width,
                                                            this.formDrag.pictureBox.Image.Height);
                }

                this.dragImageIndex = value;
            }
        }

        // Property to set the drag node font.
        //
        internal Font DragNodeFont
        {
            get
            {
                return this.formDrag.labelText.Font;
            }

            set
            {
                this.formDrag.labelText.Font = value;

                // Form and label height follow the font's line height, truncated, so a GetHeight
                // of 15.6 gives 15.
                this.formDrag.Size = new Size(this.formDrag.Width, (int)this.formDrag.labelText.Font.GetHeight());

                this.formDrag.labelText.Size = new Size(this.formDrag.labelText.Width,
                                                        (int)this.formDrag.labelText.Font.GetHeight());
            }
        }

        // Property to set the node back color.
        //
        internal Color DragOverNodeBackColor
        {
            get { return this.dragOverNodeBackColor; }
            set { this.dragOverNodeBackColor = value; }
        }

        // Property to set the node fore color.
        //
        internal Color DragOverNodeForeColor
        {
            get { return this.dragOverNodeForeColor; }
            set { this.dragOverNodeForeColor = value; }
        }

        // Property to set the drag mode.
        //
        internal DragDropEffects DragMode 
        { 
            get { return this.dragMode; }
            set { this.dragMode = value; }
        }

        public IStructureProvider StructureProvider
        {
            get { return structureProvider; }
            set 
            { 
                // Null is ignored and the old provider stays. Otherwise the tree is rebuilt from
                // the current rootNodeObjects, which were mapped by whatever provider was set when
                // they were added.
                if (value != null)
                {
                    this.setWaitCursor();
                    structureProvider = value;
                    this.ReloadTree();
                    this.resetWaitCursor();
                }
            }
        }

        [Browsable(false)]
        public object[] RootObjects
        {
            get 
            { 
                // Node objects are turned back into the caller's objects through GetObject; with
                // no provider the result is null rather than an empty array.
                if (structureProvider != null)
                {
                    List<object> result = new List<object>();
                    foreach (object rootObject in rootNodeObjects)
                    {
                        result.Add(structureProvider.GetObject(rootObject));
                    }

                    return result.ToArray();
                }

                return null;
            }
            set 
            { 
                this.setWaitCursor();
                try
                {
                    // The tree is cleared first, so a null value or a missing provider leaves the
                    // tree empty with no roots.
                    this.ClearTree();
                    if (value != null
                        && structureProvider != null)
                    {
                        foreach (object rootObject in value)
                        {
                            // Roots the provider maps to null are dropped without notice.
                            object nodeObject = structureProvider.GetNodeObject(rootObject);
                            if (nodeObject != null)
                            {
                                this.rootNodeObjects.Add(nodeObject);
                            }
                        }
                    }

                    // This second increment is matched by the reset just after ReloadTree; the
                    // reset in finally matches the one taken on entry.
                    this.setWaitCursor();
                    if (structureProvider != null)
                    {
                        // The provider hears of the new roots before the nodes are rebuilt.
                        structureProvider.OnRootChanged();
                        this.ReloadTree();
                    }
                    this.resetWaitCursor();
                }
                finally
                {
                    this.resetWaitCursor();
                }
            }
        }

        public object SelectedObject 
        { 
            get 
            {
                // Null when nothing is selected, when the selection is a placeholder with no Tag,
                // or when there is no provider.
                if (SelectedNode != null
                    && SelectedNode.Tag != null
                    && structureProvider != null)
                {
                    return (structureProvider.GetObject(SelectedNode.Tag));
                }

                return null;
            }
            set 
            {
                object nodeObject;

                // Null clears the selection; an object the provider cannot map, or whose node is
                // not loaded, leaves the selection unchanged.
                if (value != null)
                {
                    if (structureProvider != null
                        && structureProvider.TryGetNodeObject(value, out nodeObject))
                    {
                        NavigateTo(nodeObject);
                    }
                }
                else
                {
                    SelectedNode = null;
                }
            }
        }

        public IEnumerable CheckedObjects
        {
            get 
            {
                // Evaluated lazily over loaded nodes only, in dictionary order, which need not
                // match tree order. Tristate nodes are included because they carry Checked true.
                // Adding or removing nodes while enumerating makes the dictionary enumerator
                // throw.
                foreach (TreeNode node in this.treeNodeTable.Values)
                {
                    if (node.Checked)
                    {
                        yield return structureProvider.GetObject(node.Tag);
                    }
                }
            }
        }

        public bool ShowCheckBoxes
        {
            get { return showCheckBoxes; }
            set 
            { 
                // Nodes added later get state glyphs in AddNode; nodes that already exist get them
                // only when UpdateNode or UpdateView runs.
                showCheckBoxes = value;
                this.CheckBoxes = value;
            }
        }


        #endregion
        //---------------------------------------------------------------
        #region public methods

        public void RemoveRootObject(object rootObject)
        {
            if (rootObject == null)
            {
                throw new System.ArgumentNullException("rootObject");
            }
            if (structureProvider == null)
            {
                throw new System.InvalidOperationException("No structure provider available.");
            }
            // Objects that are not roots are ignored; RemoveNode unregisters the whole subtree
            // before the root leaves the list.
            object nodeObject = structureProvider.GetNodeObject(rootObject);
            if (rootNodeObjects.Contains(nodeObject))
            {
                this.RemoveNode(this.treeNodeTable[nodeObject]);
                this.rootNodeObjects.Remove(nodeObject);
            }
        }

        public void AddRootObject(object rootObject)
        {
            if (rootObject == null)
            {
                throw new System.ArgumentNullException("rootObject");
            }
            if (structureProvider == null)
            {
                throw new System.InvalidOperationException("No structure provider available.");
            }
            object nodeObject = structureProvider.GetNodeObject(rootObject);
            // A root already present is ignored. A new one is appended and inserted at its list
            // index, so with two roots the third goes to index 2.
            if (!rootNodeObjects.Contains(nodeObject))
            {
                rootNodeObjects.Add(nodeObject);
                this.AddNode(this.Nodes, nodeObject, this.rootNodeObjects.IndexOf(nodeObject));
            }
        }

        public void ClearTree()
        {
            // ClearRegistration calls the provider's NodeRemoved for every loaded object before
            // the table is emptied.
            rootNodeObjects.Clear();
            this.Nodes.Clear();
            this.ClearRegistration();
        }

        public void UpdateView()
        {
            // Called from another thread, Invoke blocks until the UI thread has run the refresh.
            if (this.InvokeRequired)
            {
                this.Invoke(new System.Threading.ThreadStart(UpdateView));
                return;
            }

            this.BeginUpdate();
            // The values are copied before the loop, and BeginUpdate and EndUpdate hold repainting
            // until every node is refreshed.
            List<TreeNode> nodes = new List<TreeNode>(this.treeNodeTable.Values);
            foreach (TreeNode node in nodes)
            {
                this.UpdateNode(node);
            }

            this.EndUpdate();
        }

        /// <summary>
        /// Works only on loaded nodes; EnsureVisible expands the node's ancestors and scrolls it
        /// into view.
        /// </summary>
        private void NavigateTo(object currentObject)
        {
            TreeNode node;
            if (currentObject != null
                && this.treeNodeTable.TryGetValue(currentObject, out node))
            {
                if (!node.IsVisible)
                {
                    node.EnsureVisible();
                }

                this.SelectedNode = node;
            }
        }

        #endregion

        //===============================================================

        #region private methods

        private void ReloadTree()
        {
            // Roots go in at indices 0, 1, 2 in list order; no children load here, and each root
            // with children gets only a placeholder.
            this.setWaitCursor();
            this.Nodes.Clear();
            this.ClearRegistration();
            int index = 0;
            foreach (object rootObject in rootNodeObjects)
            {
                this.AddNode(base.Nodes, rootObject, index++);
            }

            this.resetWaitCursor();
        }

        // Add a new node under parent in the tree.
        private TreeNode AddNode(TreeNodeCollection nodes, object tagObject, int index)
        {
            if (nodes == null)
            {
                throw new ArgumentNullException("nodes");
            }
            if (tagObject == null)
            {
                throw new ArgumentNullException("tagObject");
            }
            setWaitCursor();
            TreeNode treeNode = new TreeNode(structureProvider.GetDisplayName(tagObject));
            int imageIndex = structureProvider.GetImageIndex(tagObject);
            int overlayImageIndex = structureProvider.GetOverlayImageIndex(tagObject);
            string keyValue;
            // Image keys are the provider's index, such as "3", or index and overlay joined by a
            // dot, such as "3.1" for image 3 with overlay 1. A negative overlay index means no
            // overlay. Each key's image is copied or composed into the tree's own list the first
            // time it is seen.
            if (overlayImageIndex >= 0)
            {
                keyValue = imageIndex.ToString() + "." + overlayImageIndex.ToString();
                if (!imageList.Images.ContainsKey(keyValue))
                {
                    Image overlaidImage = GetOverlaidImage(imageIndex, overlayImageIndex);
                    imageList.Images.Add(keyValue, overlaidImage);
                }
                treeNode.ImageKey = keyValue;
            }
            else
            {
                keyValue = imageIndex.ToString();
                if (!imageList.Images.ContainsKey(keyValue))
                {
                    imageList.Images.Add(keyValue, structureProvider.ImageList.Images[imageIndex]);
                }
            }
            treeNode.ImageKey = keyValue;
            treeNode.SelectedImageKey = keyValue;

            treeNode.Tag = tagObject;
            treeNode.NodeFont = structureProvider.GetFont(tagObject, this.Font);
            treeNode.ForeColor = structureProvider.GetTextColor(tagObject, this.ForeColor);
            treeNode.ToolTipText = structureProvider.GetToolTipText(tagObject);
            // Unchecked maps to glyph 0, Checked to glyph 1 and any other state to the tristate
            // glyph 2, which still sets Checked to true.
            if (this.showCheckBoxes)
            {
                switch (structureProvider.GetCheckState(tagObject))
                {
                case CheckState.Unchecked:
                    treeNode.StateImageIndex = 0;
                    treeNode.Checked = false;
                    break;
                case CheckState.Checked:
                    treeNode.StateImageIndex = 1;
                    treeNode.Checked = true;
                    break;
                default:
                    treeNode.StateImageIndex = 2;
                    treeNode.Checked = true;
                    break;
                }
            }
            // The node is inserted before it is registered. A child with no Tag is added after
            // registration so that the expand glyph shows and OnBeforeExpand knows to fill the
            // node.
            nodes.Insert(index, treeNode);
            RegisterObject(tagObject, treeNode);
            if (structureProvider.HasChildren(tagObject))
            {
                treeNode.Nodes.Add(new TreeNode());
            }
            resetWaitCursor();
            return treeNode;
        }

        /// <summary>
        /// Draws the base image and then the overlay at the origin of a 16 by 16 bitmap. Any
        /// exception is swallowed and the base image returned, or null if looking up the base image
        /// failed.
        /// </summary>
        private Image GetOverlaidImage(int index, int overlayIndex)
        {
            Image image = null;
            try
            {
                image = structureProvider.ImageList.Images[index];
                if (image != null)
                {
                    Bitmap newImage = new Bitmap(16, 16);
                    using (Graphics gfx = Graphics.FromImage(newImage))
                    {
                        gfx.DrawImage(image, 0, 0);
                        gfx.DrawImage(structureProvider.OverlayImageList.Images[overlayIndex], 0, 0);
                        return newImage;
                    }
                }
            }
            catch
            {
            }
            return image;
        }

        // Populate a tree node with child nodes.
        private void FillNode(TreeNode node)
        {
            // The placeholder is removed only when it is the sole child. Children are inserted at
            // 0 to n-1 in the provider's list order, the one-to-one order that
            // bindingList_ListChanged relies on when it maps list indices to node indices. A null
            // list leaves the node with no children.
            setWaitCursor();
            if (!IsNodeInitialized(node))
            {
                node.Nodes.Clear();
            }
            object nodeObject = node.Tag;

            IList children = structureProvider.GetChildren(nodeObject);
            if (children != null)
            {
                int index = 0;
                foreach (object child in children)
                {
                    AddNode(node.Nodes, child, index);
                    index++;
                }
            }

            resetWaitCursor();
        }

        // Clear list of tree nodes under parent nodes.
        private void ClearNodeList(TreeNode parentNode)
        {
            // Depth first: each descendant with a Tag is unregistered before the child collection
            // is cleared; placeholders are skipped, and parentNode itself stays registered.
            foreach (TreeNode node in parentNode.Nodes)
            {
                if (node.Nodes.Count > 0)
                {
                    ClearNodeList(node);
                }

                object tagObject = node.Tag;
                if (tagObject != null)
                {
                    UnregisterObject(tagObject);
                }
            }
            parentNode.Nodes.Clear();
        }
        // Verify whether a node has been initialized or not.
        private static bool IsNodeInitialized(TreeNode node)
        {
            // False only when the sole child is a placeholder. One child with a null Tag gives
            // false; no children, or one child with a Tag, gives true.
            return ((node.Nodes.Count != 1) || (node.Nodes[0].Tag != null));
        }

        private void setWaitCursor()
        {
            if (waitCursorReference == 0)
            {
                Cursor.Current = Cursors.WaitCursor;
            }

            this.waitCursorReference++;
        }

        private void resetWaitCursor()
        {
            this.waitCursorReference--;

            if (this.waitCursorReference == 0)
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// The provider receives both handlers so it can attach them to the object's change events.
        /// Each call creates new delegate instances, but delegates with the same target and method
        /// compare equal, so the ones passed to NodeRemoved match those passed here.
        /// </summary>
        private void RegisterObject(object obj, TreeNode node)
        {
            treeNodeTable.Add(obj, node);
            structureProvider.NodeAdded(obj, new PropertyChangedEventHandler(bindingObject_PropertyChanged), new ListChangedEventHandler(bindingList_ListChanged));
        }

        private void UnregisterObject(object obj)
        {
            structureProvider.NodeRemoved(obj, new PropertyChangedEventHandler(bindingObject_PropertyChanged), new ListChangedEventHandler(bindingList_ListChanged));
            treeNodeTable.Remove(obj);
        }

        private void ClearRegistration()
        {
            // Every loaded object is reported as removed and the table emptied; the TreeNodes are
            // untouched, so callers clear Nodes themselves.
            foreach (object obj in treeNodeTable.Keys)
            {
                structureProvider.NodeRemoved(obj, new PropertyChangedEventHandler(bindingObject_PropertyChanged), new ListChangedEventHandler(bindingList_ListChanged));
            }
            treeNodeTable.Clear();
        }

        private void RemoveNode(TreeNode node)
        {
            // Descendants are unregistered first, then the node is detached from the tree, then
            // its own entry goes.
            this.ClearNodeList(node);
            node.Remove();
            this.UnregisterObject(node.Tag);
        }
        #endregion
        //===============================================================
        #region event handlers

        // Event triggered with a node is to be expanded
        protected override void OnBeforeExpand(TreeViewCancelEventArgs e)
        {
            base.OnBeforeExpand(e);
            // Children load on the first expand and again on each expand after a collapse.
            if (!IsNodeInitialized(e.Node))
            {
                FillNode(e.Node);
            }
        }

        // Event triggered when a node has collapsed.
        protected override void OnAfterCollapse(TreeViewEventArgs e)
        {
            base.OnAfterCollapse(e);
            // Children and their registrations are dropped and a placeholder put back, so the next
            // expand rebuilds from the provider and nested expansion is lost.
            ClearNodeList(e.Node);
            e.Node.Nodes.Add(new TreeNode());
        }

        #region context menu

        protected override bool IsInputKey(Keys keyData)
        {
            // Delete, Apps and F5 are taken as input keys so the tree's key events see them;
            // OnKeyUp handles Delete itself and passes Apps and F5 on through base.OnKeyUp.
            if (keyData == Keys.Delete)
            {
                return true;
            }

            if (keyData == Keys.Apps)
            {
                return true;
            }

            if (keyData == Keys.F5)
            {
                return true;
            }

            return base.IsInputKey(keyData);
        }

        // Event triggered when the node is simply clicked.
        protected override void OnMouseClick(MouseEventArgs e)
        {
            // A right click selects the node under the pointer before base raises MouseClick, so
            // handlers see it as SelectedNode.
            if (e.Button == MouseButtons.Right)
            {
                TreeNode node = GetNodeAt(e.Location);
                if ((node != null)
                    && (node != SelectedNode))
                {
                    this.SelectedNode = node;
                }
            }

            base.OnMouseClick(e);
        }

        #endregion

        // Event triggered when the node is double-clicked.
        protected override void OnDoubleClick(System.EventArgs e)
        {
            base.OnDoubleClick(e);

            // The pointer position is read from Cursor because these event arguments carry none;
            // only a hit inside the label's horizontal extent reaches the provider, so
            // double-clicks on the expand glyph or the icon are ignored.
            Point point = this.PointToClient(Cursor.Position);
            TreeNode node = GetNodeAt(point);
            if (node != null
                && node.Tag != null)
            {
                if ((point.X >= node.Bounds.X) && (point.X <= (node.Bounds.X + node.Bounds.Width)))
                {
                    structureProvider.OnDoubleClick(node.Tag);
                }
            }
        }

        // Event triggered before the editing of a node's label begins.
        protected override void OnBeforeLabelEdit(NodeLabelEditEventArgs e)
        {
            // If none of the nodes are being edited, make this node editable.
            // Otherwise, cancel eding. At any time only one node can be edited.
            //
            if (editNode == null)
            {
                object tagObject = e.Node.Tag;

                // A placeholder with no Tag, or a node the provider will not rename, has its edit
                // cancelled without starting the timer.
                if (tagObject != null
                    && structureProvider.CanRename(tagObject))
                {
                    editNode = e.Node;

                    // The native edit started here is cancelled below. A timer then runs
                    // SetEditableNodeText once this request has ended, to load the editable text
                    // and call BeginEdit again. editNode stays set until after BeginEdit, so that
                    // re-entry takes the else branch and the edit proceeds.
                    System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
                    timer.Interval = 50;
                    timer.Tick += delegate { timer.Dispose(); SetEditableNodeText(); };
                    timer.Start();
                }

                e.CancelEdit = true;
            }
            else
            {
                // This is the request raised by BeginEdit in SetEditableNodeText; passing it to
                // base opens the editor.
                base.OnBeforeLabelEdit(e);
            }
        }

        protected override void OnAfterLabelEdit(NodeLabelEditEventArgs e)
        {
            base.OnAfterLabelEdit(e);

            // Label is null when the edit was cancelled.
            if (e.Label != null)
            {
                e.Node.EndEdit(false);
                this.structureProvider.SetDisplayName(e.Node.Tag, e.Label);
                // Cancelling keeps the control from writing the typed label; the node's text
                // changes only when GetDisplayName is read again, for example by UpdateNode.
                e.CancelEdit = true;
            }
            else
            {
                e.Node.EndEdit(true);
                // Replaces the editable text that SetEditableNodeText put in with the normal
                // display name.
                e.Node.Text = this.structureProvider.GetDisplayName(e.Node.Tag);
                e.CancelEdit = true;
            }
        }

        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            if (!this.updateCheck)
            {
                try
                {
                    this.updateCheck = true;

                    base.OnAfterCheck(e);

                    // Breadth-first walk from the changed node over its loaded descendants. Every
                    // box is set from GetCheckState, so the provider's state, not the click,
                    // decides what is shown. A node without a Tag is not descended into.
                    Queue<TreeNode> nodes = new Queue<TreeNode>();
                    nodes.Enqueue(e.Node);

                    while (nodes.Count > 0)
                    {
                        var node = nodes.Dequeue();
                        if (node.Tag != null)
                        {
                            var state = this.structureProvider.GetCheckState(node.Tag);
                            switch (state)
                            {
                                case CheckState.Unchecked:
                                    node.StateImageIndex = 0;
                                    node.Checked = false;
                                    break;
                                case CheckState.Checked:
                                    node.StateImageIndex = 1;
                                    node.Checked = true;
                                    break;
                                default:
                                    node.StateImageIndex = 2;
                                    node.Checked = true;
                                    break;
                            }

                            foreach (TreeNode childNode in node.Nodes)
                            {
                                nodes.Enqueue(childNode);
                            }
                        }
                    }
                }
                finally
                {
                    this.updateCheck = false;
                }
            }
        }

        private delegate void SetNodeTextDelegate();

        // Method to set the edit text of a node because of threading issues.
        private void SetEditableNodeText()
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new SetNodeTextDelegate(SetEditableNodeText));
                return;
            }

            if (editNode != null)
            {
                // The editable text may differ from the displayed name. BeginEdit re-enters
                // OnBeforeLabelEdit while editNode is still set, which sends it down the base
                // path.
                editNode.Text = structureProvider.GetEditableDisplayName(editNode.Tag);
                editNode.BeginEdit();
                editNode = null;
            }
        }

        #region drag and drop

        // Event triggered when a drag operation starts.
        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            try
            {
                // The source node is selected before the provider builds the drag data from its
                // Tag; null data means no drag starts. DoDragDrop returns only after the drop or
                // cancel.
                this.currentSourceNode = e.Item as TreeNode;
                if (this.currentSourceNode != null)
                {
                    if (this.SelectedNode != this.currentSourceNode)
                    {
                        this.SelectedNode = this.currentSourceNode;
                    }

                    IDataObject dataObj = this.structureProvider.GetDragData(new object[] { this.currentSourceNode.Tag });
                    if (dataObj != null)
                    {
                        DoDragDrop(dataObj, DragDropEffects.Copy | DragDropEffects.Move | DragDropEffects.Link | DragDropEffects.Scroll);
                    }
                }
                else
                {
                    TreeNode node = e.Item as TreeNode;
                    if (node != null)
                    {
                        this.currentSourceNode = node;
                        if (this.SelectedNode != node)
                        {
                            this.SelectedNode = node;
                        }

                        IDataObject dataObj = this.structureProvider.GetDragData(new object[] { node.Tag });
                        if (dataObj != null)
                        {
                            DoDragDrop(dataObj, DragDropEffects.Copy | DragDropEffects.Move | DragDropEffects.Link | DragDropEffects.Scroll);
                        }
                    }
                }
            }
            catch
            {
                // Any exception during the drag is swallowed after the source node is cleared.
                this.currentSourceNode = null;
            }

            if (e.Item is TreeNode)
            {
                // The cast assumes the dragged node belongs to a SyritiaTreeView.
                this.formDrag.Origin = (SyritiaTreeView)((TreeNode)e.Item).TreeView;
                if (((TreeNode)e.Item).TreeView != null)
                {
                    this.DragImageList = this.imageList;
                    this.DragImageIndex = this.imageList.Images.IndexOfKey(((TreeNode)e.Item).ImageKey);
                }
            }

            base.OnItemDrag(e);
        }

        // Event triggered when the drag enters the drop target.
        protected override void OnDragEnter(DragEventArgs e)
        {
            // Ctrl asks for Copy and Alt for Link, masked by what the source allows, so Ctrl with
            // only Move allowed gives None. Without modifiers Move is preferred, then Copy, then
            // Link.
            if ((e.KeyState & CtrlKey) == CtrlKey)
            {
                e.Effect = (DragDropEffects.Copy & e.AllowedEffect);
            }
            else if ((e.KeyState & AltKey) == AltKey)
            {
                e.Effect = (DragDropEffects.Link & e.AllowedEffect);
            }
            else if ((e.AllowedEffect & DragDropEffects.Move) == DragDropEffects.Move)
            {
                e.Effect = DragDropEffects.Move;
            }
            else if ((e.AllowedEffect & DragDropEffects.Copy) == DragDropEffects.Copy)
            {
                e.Effect = DragDropEffects.Copy;
            }
            else if ((e.AllowedEffect & DragDropEffects.Link) == DragDropEffects.Link)
            {
                e.Effect = DragDropEffects.Link;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }

            base.OnDragEnter(e);
        }

        // Event triggered when the drag moves over the drop target.
        protected override void OnDragOver(DragEventArgs e)
        {
            Point pt = base.PointToClient(new Point(e.X, e.Y));
            TreeNode node = GetNodeAt(pt);

            bool drawLines = false;
            DragDropEffects allowedEffect;
            // The modifier narrows the effects; with no modifier all effects the source allows
            // stay possible, and the final choice is made further down.
            if ((e.KeyState & CtrlKey) == CtrlKey)
            {
                allowedEffect = (DragDropEffects.Copy & e.AllowedEffect);
            }
            else if ((e.KeyState & AltKey) == AltKey)
            {
                allowedEffect = (DragDropEffects.Link & e.AllowedEffect);
            }
            else
            {
                allowedEffect = e.AllowedEffect;
            }

            // If the mouse is moving over the same node then we need to draw the drag lines.
            // Otherwise, the currently selected node should be highlighted to denote it is
            // the current drop target node.
            //
            if (node != null)
            {
                // Resting on the same target keeps the expand timer running.
                if (node == currentDropTargetNode)
                {
                    if (autoExpandEnabled
                        && (expandDropTargetTimer.Enabled == false))
                    {
                        expandDropTargetTimer.Start();
                    }

                    drawLines = drawDropLine;
                }
                else
                {
                    if (highlightDropTarget)
                    {
                        // Remove the highlight from the current drop target
                        // node and highlight the new one.
                        //
                        if (currentDropTargetNode != null)
                        {
                            // The previous target gets its saved colors back, or the window colors
                            // when none were saved.
                            if ((originalBackColor == Color.Empty)
                                && (originalForeColor == Color.Empty))
                            {
                                currentDropTargetNode.BackColor = SystemColors.Window;
                                currentDropTargetNode.ForeColor = SystemColors.WindowText;
                            }
                            else
                            {
                                currentDropTargetNode.BackColor = originalBackColor;
                                currentDropTargetNode.ForeColor = originalForeColor;
                                originalBackColor = Color.Empty;
                                originalForeColor = Color.Empty;
                            }
                        }
                    }

                    // Stopping the timer makes the expand delay count again for the new target.
                    expandDropTargetTimer.Stop();
                    currentDropTargetNode = node;

                    // With highlighting off, drawLines stays false on the move onto a new node, so
                    // the line appears from the next DragOver over that same node.
                    if (highlightDropTarget)
                    {
                        drawLines = drawDropLine;

                        originalBackColor = currentDropTargetNode.BackColor;
                        originalForeColor = currentDropTargetNode.ForeColor;

                        currentDropTargetNode.BackColor = SystemColors.Highlight;
                        currentDropTargetNode.ForeColor = SystemColors.HighlightText;
                    }
                }
            }

            // Define autoscroll region.
            //
            if (autoScrollEnabled)
            {
                // The band is autoScrollBorder pixels inside the top and bottom edges; outside
                // both bands scrolling stops.
                if (pt.Y < (base.ClientRectangle.Top + autoScrollBorder))
                {
                    this.autoScrollDir = AutoScrollDirection.Up;
                    if (this.autoScrollDragDropTimer.Enabled == false)
                    {
                        this.autoScrollDragDropTimer.Start();
                    }
                }
                else if (pt.Y > (base.ClientRectangle.Bottom - autoScrollBorder))
                {
                    autoScrollDir = AutoScrollDirection.Down;
                    if (this.autoScrollDragDropTimer.Enabled == false)
                    {
                        this.autoScrollDragDropTimer.Start();
                    }
                }
                else
                {
                    autoScrollDir = AutoScrollDirection.None;
                    this.autoScrollDragDropTimer.Stop();
                }
            }

            // Set the drop target line.
            //
            if (drawLines)
            {
                // Non-leaf targets have three zones. With Bounds.Y 40 and Height 18, a y up to 45
                // inserts above, 46 to 53 as a child with no line, and 54 or more below.
                if (!this.structureProvider.IsLeaf(node.Tag))
                {
                    if ((node.Bounds.Y + 5) >= pt.Y)
                    {
                        yInsertLine = node.Bounds.Y;
                        this.currentInsertMode = InsertMode.AboveSibling;
                    }
                    else if (((node.Bounds.Y + 5) < pt.Y) && ((node.Bounds.Y + node.Bounds.Height - 5) >= pt.Y))
                    {
                        yInsertLine = -1;
                        this.currentInsertMode = InsertMode.Child;
                    }
                    else
                    {
                        yInsertLine = node.Bounds.Y + node.Bounds.Height;
                        this.currentInsertMode = InsertMode.BelowSibling;
                    }
                }
                else
                {
                    // Leaves split at the middle: with Bounds.Y 40 and Height 18, a y up to 49
                    // inserts above and 50 or more below, so a leaf never takes children.
                    if ((node.Bounds.Y + node.Bounds.Height / 2) >= pt.Y)
                    {
                        yInsertLine = node.Bounds.Y;
                        this.currentInsertMode = InsertMode.AboveSibling;
                    }
                    else
                    {
                        yInsertLine = node.Bounds.Y + node.Bounds.Height;
                        this.currentInsertMode = InsertMode.BelowSibling;
                    }
                }

                // The line spans the target's label bounds.
                xInsertLineL = node.Bounds.X;
                xInsertLineR = node.Bounds.X + node.Bounds.Width;

                Invalidate();
            }
            else
            {
                // When drawLines is false, currentInsertMode keeps the value the last computation
                // left.
                yInsertLine = -1;
                Invalidate();
            }

            // The ghost uses the tree where the drag began, or this tree when none is recorded;
            // with no pressed node the method returns here and e.Effect keeps its earlier value.
            if (dragCursorType == DragCursorType.DragIcon)
            {
                // Move the image.
                //
                if (this.formDrag.Origin == null)
                {
                    this.formDrag.Origin = this;
                }

                DragImageList = formDrag.Origin.ImageList;

                if (this.formDrag.Origin.lastNode != null)
                {
                    DragImageIndex = this.formDrag.Origin.ImageList.Images.IndexOfKey(formDrag.Origin.lastNode.ImageKey);
                }
                else
                {
                    return;
                }

                this.UpdateGhostIcon();
                // The preview sits 5 pixels right of and above the pointer, in screen coordinates.
                formDrag.Location = new Point(e.X + 5, e.Y - 5);
                formDrag.Visible = true;
            }

            // Set the drop effect.
            //

            if (node != null)
            {
                // A target other than the source tries Move, Copy, then Link; the first that the
                // narrowed effects allow and the provider accepts for currentInsertMode wins. With
                // Ctrl held only Copy remains to be tried.
                if ((this.currentSourceNode == null) || (this.currentSourceNode != node))
                {
                    if (((allowedEffect & DragDropEffects.Move) == DragDropEffects.Move)
                        && this.structureProvider.CanMove(e.Data, node.Tag, this.currentInsertMode))
                    {
                        e.Effect = DragDropEffects.Move;
                        base.OnDragOver(e);
                        return;
                    }
                    if (((allowedEffect & DragDropEffects.Copy) == DragDropEffects.Copy)
                        && this.structureProvider.CanCopy(e.Data, node.Tag, this.currentInsertMode))
                    {
                        e.Effect = DragDropEffects.Copy;
                        base.OnDragOver(e);
                        return;
                    }
                    if (((allowedEffect & DragDropEffects.Link) == DragDropEffects.Link)
                        && this.structureProvider.CanLink(e.Data, node.Tag, this.currentInsertMode))
                    {
                        e.Effect = DragDropEffects.Link;
                        base.OnDragOver(e);
                        return;
                    }
                }
            }

            // Reached with no node under the pointer, over the source node itself, or when the
            // provider refuses every allowed effect.
            e.Effect = DragDropEffects.None;
            base.OnDragOver(e);
        }

        // Event triggered when the drag finishes.
        protected override void OnDragDrop(DragEventArgs e)
        {
            base.OnDragDrop(e);

            // Cleanup restores the target's colors and hides the ghost before the provider acts,
            // and the chosen operation is checked with the provider again before it runs.
            CleanupAfterDragDrop();
            this.formDrag.Origin = null;

            this.setWaitCursor();

            Point pt = this.PointToClient(new Point(e.X, e.Y));
            TreeNode node = this.GetNodeAt(pt);
            if (node != null)
            {
                if ((this.currentSourceNode == null) || (this.currentSourceNode != node))
                {
                    if (e.Effect == DragDropEffects.Move)
                    {
                        if (structureProvider.CanMove(e.Data, node.Tag, this.currentInsertMode))
                        {
                            this.structureProvider.Move(e.Data, node.Tag, this.currentInsertMode);
                        }
                    }
                    else if (e.Effect == DragDropEffects.Copy)
                    {
                        if (structureProvider.CanCopy(e.Data, node.Tag, this.currentInsertMode))
                        {
                            this.structureProvider.Copy(e.Data, node.Tag, this.currentInsertMode);
                        }
                    }
                    else if (e.Effect == DragDropEffects.Link)
                    {
                        if (structureProvider.CanLink(e.Data, node.Tag, this.currentInsertMode))
                        {
                            this.structureProvider.Link(e.Data, node.Tag, this.currentInsertMode);
                        }
                    }
                }
            }

            this.currentSourceNode = null;
            this.resetWaitCursor();
        }

        private void UpdateNode(TreeNode node)
        {
            // Each property is assigned only when the provider's value differs from the node's.
            string newText = this.structureProvider.GetDisplayName(node.Tag);
            if (node.Text != newText)
            {
                node.Text = newText;
            }

            int imageIndex = this.structureProvider.GetImageIndex(node.Tag);
            int overlayImageIndex = this.structureProvider.GetOverlayImageIndex(node.Tag);

            string keyValue;
            // Same key scheme as AddNode: "3" for a plain image, "3.1" for image 3 with overlay 1,
            // each composed once.
            if (overlayImageIndex >= 0)
            {
                keyValue = imageIndex.ToString() + "." + overlayImageIndex.ToString();
                if (!imageList.Images.ContainsKey(keyValue))
                {
                    Image overlaidImage = GetOverlaidImage(imageIndex, overlayImageIndex);
                    imageList.Images.Add(keyValue, overlaidImage);
                }
                node.ImageKey = keyValue;
            }
            else
            {
                keyValue = imageIndex.ToString();
                if (!imageList.Images.ContainsKey(keyValue))
                {
                    imageList.Images.Add(keyValue, structureProvider.ImageList.Images[imageIndex]);
                }
            }
            if (node.ImageKey != keyValue)
            {
                node.ImageKey = keyValue;
                node.SelectedImageKey = keyValue;
            }

            string newTooltipText = this.structureProvider.GetToolTipText(node.Tag);
            if (node.ToolTipText != newTooltipText)
            {
                node.ToolTipText = newTooltipText;
            }
            Font newFont = this.structureProvider.GetFont(node.Tag, this.Font);
            if (node.NodeFont != newFont)
            {
                node.NodeFont = newFont;
            }

            Color newTextColor = this.structureProvider.GetTextColor(node.Tag, this.ForeColor);
            if (node.ForeColor != newTextColor)
            {
                node.ForeColor = newTextColor;
            }

            // Same check state mapping as AddNode; skipped entirely while ShowCheckBoxes is false.
            if (showCheckBoxes)
            {
                switch (this.structureProvider.GetCheckState(node.Tag))
                {
                    case CheckState.Unchecked:
                        node.StateImageIndex = 0;
                        node.Checked = false;
                        break;
                    case CheckState.Checked:
                        node.StateImageIndex = 1;
                        node.Checked = true;
                        break;
                    default:
                        node.StateImageIndex = 2;
                        node.Checked = true;
                        break;
                }
            }
        }

        private void bindingObject_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Called from another thread, the handler is re-run on the UI thread, and Invoke
            // blocks until it finishes.
            if (this.InvokeRequired)
            {
                this.Invoke(new PropertyChangedEventHandler(this.bindingObject_PropertyChanged), sender, e);
                return;
            }

            TreeNode node;
            // The sender is the node object itself; objects without a loaded node are ignored.
            if (this.treeNodeTable.TryGetValue(sender, out node))
            {
                this.BeginUpdate();
                this.UpdateNode(node);
                this.EndUpdate();
            }
        }

        private void bindingList_ListChanged(object sender, ListChangedEventArgs e)
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new ListChangedEventHandler(this.bindingList_ListChanged), sender, e);
                return;
            }

            TreeNode node;
            // The sender is the parent node object whose child list changed; list indices map
            // straight to node indices because FillNode builds the children in list order.
            if (this.treeNodeTable.TryGetValue(sender, out node))
            {
                if (node.IsExpanded)
                {
                    if (e.ListChangedType == ListChangedType.ItemAdded)
                    {
                        // The new child is read from the provider at NewIndex and inserted there,
                        // so NewIndex 2 becomes the third child.
                        object newItem = this.structureProvider.GetChildren(sender)[e.NewIndex];
                        this.AddNode(node.Nodes, newItem, e.NewIndex);
                    }
                    else if (e.ListChangedType == ListChangedType.ItemDeleted)
                    {
                        // For a deletion NewIndex gives the position the removed item held.
                        this.RemoveNode(node.Nodes[e.NewIndex]);
                    }
                    else if (e.ListChangedType == ListChangedType.ItemChanged)
                    {
                        object newItem = this.structureProvider.GetChildren(sender)[e.NewIndex];
                        // Compared by reference: a different object at the index replaces the
                        // node, the same object just refreshes it.
                        if (newItem != node.Nodes[e.NewIndex].Tag)
                        {
                            this.RemoveNode(node.Nodes[e.NewIndex]);
                            this.AddNode(node.Nodes, newItem, e.NewIndex);
                        }
                        else
                        {
                            this.bindingObject_PropertyChanged(newItem, new PropertyChangedEventArgs(e.PropertyDescriptor != null ? e.PropertyDescriptor.Name : null));
                        }
                    }
                    else if (e.ListChangedType == ListChangedType.ItemMoved)
                    {
                        // For a move, the node is taken out first and then inserted at NewIndex,
                        // which is already its final position. For example, OldIndex 1 and
                        // NewIndex 4 put the node back at position 4.
                        TreeNode temp = node.Nodes[e.OldIndex];
                        node.Nodes.RemoveAt(e.OldIndex);
                        node.Nodes.Insert(e.NewIndex, temp);
                    }
                    else
                    {
                        // Resets and other change types rebuild the child list; if the rebuild
                        // lost the selected object's node, the selection moves to that object's
                        // new node.
                        object currentObject = this.SelectedObject;
                        this.ClearNodeList(node);
                        this.FillNode(node);

                        object nodeObject;
                        TreeNode currentNode;
                        if ((currentObject != null)
                            && (currentObject != this.SelectedObject)
                            && this.structureProvider.TryGetNodeObject(currentObject, out nodeObject)
                            && this.treeNodeTable.TryGetValue(nodeObject, out currentNode)
                            && (this.SelectedNode != currentNode))
                        {
                            this.SelectedNode = currentNode;
                        }
                    }
                }
                else
                {
                    // A collapsed node only keeps its placeholder in step: the first child
                    // appearing adds one so the expand glyph shows, and the last child
                    // disappearing clears it.
                    if ((node.Nodes.Count == 0) && this.structureProvider.HasChildren(node.Tag))
                    {
                        node.Nodes.Add(new TreeNode());
                        return;
                    }
                    if ((node.Nodes.Count > 0) && (!this.structureProvider.HasChildren(node.Tag)))
                    {
                        node.Nodes.Clear();
                    }
                }
            }
        }

        private void DisposeInternal()
        {
            if (this.internalGraphics != null)
            {
                // The Graphics is released before the bitmap it draws on.
                this.internalGraphics.Dispose();
            }

            if (this.internalBitmap != null)
            {
                this.internalBitmap.Dispose();
            }
        }

        protected override void OnResize(EventArgs e)
        {
            // The buffer is rebuilt only when the size changes; a zero width or height keeps the
            // old buffer.
            if ((this.internalBitmap == null)
                || (this.internalBitmap.Width != this.Width)
                || (this.internalBitmap.Height != this.Height))
            {
                if ((this.Width > 0)
                    && (this.Height > 0))
                {
                    DisposeInternal();
                    this.internalBitmap = new Bitmap(this.Width, this.Height);
                    this.internalGraphics = Graphics.FromImage(this.internalBitmap);
                }
            }

            base.OnResize(e);
        }

        protected override void OnGiveFeedback(GiveFeedbackEventArgs e)
        {
            // Only the configured drag effect gets the custom cursor, or the arrow beside the
            // ghost form; every other effect uses the system drag cursors.
            if (e.Effect == this.dragMode)
            {
                e.UseDefaultCursors = false;

                if ((dragCursorType == DragCursorType.Custom)
                    && (this.dragCursor != null))
                {
                    base.Cursor = this.dragCursor;
                }
                else if (dragCursorType == DragCursorType.DragIcon)
                {
                    base.Cursor = Cursors.Default;
                }
                else
                {
                    e.UseDefaultCursors = true;
                }
            }
            else
            {
                e.UseDefaultCursors = true;
                base.Cursor = Cursors.Default;
            }
        }

        internal void UpdateGhostIcon()
        {
            if (this.formDrag.Origin.lastNode == null)
            {
                this.formDrag.Visible = false;
                return;
            }

            // The width is the label width plus 16, scaled by 1.05 and truncated: a 100 pixel
            // label gives 121. The height is one row of the origin tree.
            int imageSize = (int)((this.formDrag.Origin.lastNode.Bounds.Width + 16) * 1.05);
            this.formDrag.Size = new Size(imageSize, formDrag.Origin.ItemHeight);
            this.formDrag.labelText.Size = new Size(imageSize, this.formDrag.labelText.Size.Height);
            this.formDrag.labelText.Text = this.formDrag.Origin.lastNode.Text;
        }

        protected override void WndProc(ref Message message)
        {
            // This is the code to support a transparent background
            // for the tree view or a background image.
            //
            switch (message.Msg)
            {
                case 0x14:  // Tell Windows not to erase the background.
                    return;
                    
                case 0xf:   // WM_PAINT
                    {
                        // The buffer is created here when no resize has happened yet.
                        if (this.internalGraphics == null)
                        {
                            this.OnResize(EventArgs.Empty);
                        }

                        Win32.RECT updateRect = new Win32.RECT();
                        // A zero result means nothing is invalid, so painting is left to the base
                        // handler.
                        if (Win32.GetUpdateRect(message.HWnd, ref updateRect, false) == 0)
                        {
                            break;
                        }

                        Win32.PAINTSTRUCT ps = new Win32.PAINTSTRUCT();
                        IntPtr graphicsHandle = Win32.BeginPaint(message.HWnd, ref ps);
                        try
                        {
                            using (Graphics graphics = Graphics.FromHdc(graphicsHandle))
                            {
                                IntPtr graphicsInternal = this.internalGraphics.GetHdc();
                                // WM_PRINTCLIENT makes the native tree draw itself into the back
                                // buffer's device context. The context is released before GDI+
                                // draws on the same Graphics, OnPaint then raises Paint, including
                                // the drop line, and the whole bitmap is copied to the screen.
                                Message message2 = Message.Create(this.Handle, Win32.WM_PRINTCLIENT, graphicsInternal, IntPtr.Zero);

                                this.DefWndProc(ref message2);
                                this.internalGraphics.ReleaseHdc(graphicsInternal);
                                this.OnPaint(new PaintEventArgs(this.internalGraphics, Rectangle.FromLTRB(
                                                    updateRect.left, 
                                                    updateRect.top, 
                                                    updateRect.right, 
                                                    updateRect.bottom)));
                                graphics.DrawImage(internalBitmap, 0, 0);
                            }
                        }
                        catch (Exception exception)
                        {
                            // Exceptions are only logged; EndPaint always runs, and the return
                            // skips base.WndProc because the paint has already been handled.
                            Debug.WriteLine(exception.ToString());
                        }
                        finally
                        {
                            Win32.EndPaint(message.HWnd, ref ps);
                        }

                        return;
                    }

                // Clear the drop line once the left mouse button is no longer pressed.
                case 0x0200: // WM_MOUSEMOVE
                    {
                        // The drag origin is cleared along with the line.
                        if ((message.WParam.ToInt32() & 1) == 0)
                        {
                            this.formDrag.Origin = null;
                            this.yInsertLine = -1;
                            this.Invalidate();
                        }

                        break;
                    }
            }

            base.WndProc(ref message);
        }

        protected override void OnDragLeave(EventArgs e)
        {
            // Leaving the tree removes the highlight, line and ghost and stops both timers.
            CleanupAfterDragDrop();
            base.OnDragLeave(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // The pressed node becomes lastNode and this tree the drag origin, which OnDragOver
            // reads to build the ghost.
            var point = new Point(e.X, e.Y);
            var node = this.GetNodeAt(point);
            if (node != null)
            {
                this.lastNode = node;
            }

            this.formDrag.Origin = this;

            base.OnMouseDown(e);
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            // Escape hides the ghost and resets the cursor without passing the key on.
            if (e.KeyCode == Keys.Escape)
            {
                this.Cursor = Cursors.Default;
                this.formDrag.Visible = false;
                return;
            }

            if (e.KeyCode == Keys.Delete)
            {
                // Delete goes to the provider only if it allows it; the tree changes only through
                // the provider's change notifications, and KeyUp subscribers never see Delete.
                if ((this.SelectedNode != null)
                    && (this.SelectedNode.Tag != null)
                    && (this.structureProvider != null)
                    && (this.structureProvider.CanDelete(this.SelectedNode.Tag)))
                {
                    this.structureProvider.Delete(this.SelectedNode.Tag);
                }
            }
            else
            {
                base.OnKeyUp(e);
            }
        }

        private void ExpandDropTargetTimerProcessor(object o, EventArgs e)
        {
            // Fires on every tick while the timer runs; Expand on an already expanded node changes
            // nothing.
            if (currentDropTargetNode != null)
            {
                currentDropTargetNode.Expand();
            }
        }

        private void AutoScrollDragDropTimerProcessor(object o, EventArgs e)
        {
            if (this.autoScrollDir == AutoScrollDirection.Up)
            {
                if (base.TopNode != null)
                {
                    TreeNode node = base.TopNode.PrevVisibleNode;
                    if (node != null)
                    {
                        node.EnsureVisible();
                    }
                }
            }
            else if (this.autoScrollDir == AutoScrollDirection.Down)
            {
                // Points at the last fully visible row: with a client height of 200 and ItemHeight
                // 18, 11 rows fit and y is 197, and the node after it is scrolled into view.
                Point pt = new Point(0, ((base.ClientSize.Height / this.ItemHeight) * this.ItemHeight) - 1);
                TreeNode node = base.GetNodeAt(pt);

                if (node != null)
                {
                    node = node.NextVisibleNode;
                    if (node != null)
                    {
                        node.EnsureVisible();
                    }
                }
            }
        }

        // Method to clear up internal state after a drag drop.
        //
        private void CleanupAfterDragDrop()
        {
            // Resets all drag visuals and timers; it is shared by OnDragDrop and OnDragLeave.
            yInsertLine = -1;
            this.formDrag.Visible = false;
            base.Cursor = Cursors.Default;

            this.autoScrollDragDropTimer.Stop();
            this.expandDropTargetTimer.Stop();

            if (currentDropTargetNode != null)
            {
                if ((originalBackColor == Color.Empty)
                    && (originalForeColor == Color.Empty))
                {
                    currentDropTargetNode.BackColor = SystemColors.Window;
                    currentDropTargetNode.ForeColor = SystemColors.WindowText;
                }
                else
                {
                    currentDropTargetNode.BackColor = originalBackColor;
                    currentDropTargetNode.ForeColor = originalForeColor;
                    originalBackColor = Color.Empty;
                    originalForeColor = Color.Empty;
                }

                currentDropTargetNode = null;
            }
        }

        #endregion

        private void DragDropTreeView_Paint(object sender, PaintEventArgs e)
        {
            // Draws a 3-pixel line with square ends; a yInsertLine of -1 draws nothing.
            using (Pen customPen = new Pen(this.dropLineColor, 3))
            {
                customPen.StartCap = LineCap.SquareAnchor;
                customPen.EndCap = LineCap.SquareAnchor;

                if (yInsertLine != -1)
                {
                    e.Graphics.DrawLine(customPen, xInsertLineL, yInsertLine, xInsertLineR, yInsertLine);
                }
            }
        }
        #endregion
        //===============================================================
        #region component management code

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The components container owns and disposes both image lists; DisposeInternal
                // then frees the back buffer.
                if (this.components != null)
                {
                    this.components.Dispose();
                }

                this.DisposeInternal();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Builds both image lists under the components container, loads the state glyphs in the
        /// order unchecked, checked, tristate that StateImageIndex 0 to 2 selects, and turns on
        /// dropping and label editing for the tree.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SyritiaTreeView));

            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.stateImageList = new System.Windows.Forms.ImageList(this.components);

            this.SuspendLayout();

            // 
            // imageList
            // 
            this.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            resources.ApplyResources(this.imageList, "imageList");
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;

            // 
            // stateImageList
            // 
            this.stateImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("stateImageList.ImageStream")));
            this.stateImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.stateImageList.Images.SetKeyName(0, "UncheckedState.bmp");
            this.stateImageList.Images.SetKeyName(1, "CheckedState.bmp");
            this.stateImageList.Images.SetKeyName(2, "Tristate.bmp");
            
            this.AllowDrop = true;
            HideSelection = false;
            resources.ApplyResources(this, "$this");
            ImageList = this.imageList;
            LabelEdit = true;
            LineColor = Color.Black;
            StateImageList = this.stateImageList;

            this.ResumeLayout(false);
        }

        #endregion
    }
}
