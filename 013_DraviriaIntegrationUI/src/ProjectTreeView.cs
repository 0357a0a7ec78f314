/*
 * Shows a project's object structure in a Windows Forms tree and serves as the command target for
 * device, monitor, program and user-template operations. UpdateView prunes nodes whose objects
 * have left the structure, rebuilds the image list, and creates nodes for the root objects through
 * the IStructureProvider. Project, configuration, monitor-manager and solution change events lead
 * back into UpdateView, or into smaller node updates for fonts, icons and display names. Commands,
 * context-menu Opening handlers and double clicks turn a node's Tag back into a live IDevice or
 * IMonitor by searching the configuration or the monitor manager. They then open editor frames
 * through the UI framework, or run ObjectStore commands in one lazily created transaction domain
 * whose transactions are cleared after use.
 */
using System;
using System.Threading;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationUI.Commands;
using Draviria.IntegrationUI.Wizards;
using Draviria.IntegrationDomain;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStore.Commands;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.StructureProvider;
using Syritia.UIFramework;
using NationalInstruments.UI;
using NationalInstruments.UI.WindowsForms;

using Image = System.Drawing.Image;
using Point = System.Drawing.Point;
using Microsoft.VisualBasic.FileIO;
using System.Globalization;

namespace Draviria.IntegrationUI
{
    /// <summary>Configuration Editor に表示されるツリービューの処理を行うクラスです。 </summary>
    public partial class ProjectTreeView : System.Windows.Forms.TreeView,
            IStructureViewControl
        ,   Draviria.IntegrationViews.ITransactionProvider
        ,   IConfigurationCommand       
        ,   IConfigurationConnectCommand
        ,   IConfigurationDisconnectCommand
        ,   IConfigurationScanCommand
        ,   IConfigurationDeleteCommand
        ,   IConfigurationSettingsCommand
        ,   IConfigurationNewUserTemplateCommand
        ,   IConfigurationImportUserTemplateCommand
        ,   IConfigurationOpenUserTemplateCommand
        ,   IConfigurationDeleteUserTemplateCommand
        ,   IWizardCommand
        ,   IMonitorCommand
        ,   IMonitorDeleteCommand
        ,   IMonitorSettingsCommand
        ,   IMonitorGraphSettingsCommand
        ,   IMonitorStartCommand
        ,   IMonitorStopCommand
        ,   IMonitorZoomOutCommand
        ,   IMonitorZoomInCommand
        ,   IMonitorImportCommand
        ,   IMonitorExportCommand
        ,   IUserTemplateCommands
    {
        #region 定数

        // OnlineStatus, DeviceStatusでの画像キー
        private const string ImageKeyError = "ERROR";
        /// <summary>
        /// Added to the image list by UpdateView next to ImageKeyError, so UpdateDeviceStatus can
        /// point a device node at either icon by key instead of by index.
        /// </summary>
        private const string ImageKeyWarning = "WARNING";

        #endregion
		                
        #region フィールド

        /// <summary><see cref="ContextMenuName"/> プロパティの値を保持します。</summary>
        private string mContextMenuName;
        /// <summary><see cref="StructureProvider"/> プロパティの値を保持します。</summary>
        private IStructureProvider mStructureProvider;
        /// <summary><see cref="RootObject"/> プロパティの値を保持します。</summary>
        private List<object> mRootObjects;
        /// <summary><see cref="TransactionDomain"/> プロパティの値を保持します。</summary>
        private ITransactionDomain mTransactionDomain;
        /// <summary><see cref="UIFramework"/> プロパティの値を保持します。</summary>
        private IUIFramework mUIFramework;
        /// <summary><see cref="ObjectStore"/> プロパティの値を保持します。</summary>
        private IObjectStore mObjectStore;
        /// <summary><see cref="Configuration"/> プロパティの値を保持します。</summary>
        private IConfiguration mConfiguration;
        /// <summary><see cref="DeviceContainerConfiguration"/> プロパティの値を保持します。</summary>
        private IDeviceContainerConfiguration mDeviceContainerConfiguration;
        /// <summary><see cref="MonitorManager"/> プロパティの値を保持します。</summary>
        private IMonitorManager mMonitorManager;

        /// <summary><see cref="Load"/> イベントに対応するデリゲートです。</summary>
        private EventHandler LoadEvent;
        /// <summary><see cref="SelectedObjectChanged"/> イベントに対応するデリゲートです。</summary>
        private EventHandler<StructureViewEventArgs> SelectedObjectChangedEvent;
        /// <summary><see cref="ObjectChecked"/> イベントに対応するデリゲートです。</summary>
        private EventHandler<StructureViewEventArgs> ObjectCheckedEvent;
        /// <summary><see cref="DropTargetSelected"/> イベントに対応するデリゲートです。</summary>
        private EventHandler<StructureViewEventArgs> DropTargetSelectedEvent;

        /// <summary>
        /// Designer container that owns the context menus created in InitializeComponent, so they
        /// are disposed together with it; the menu and item fields below are created and laid out
        /// there.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private ContextMenuStrip contextMenuStripMonitorCollection;
        private ToolStripMenuItem toolStripMenuItemMonitorNew;
        /// <summary>
        /// Device context menu whose items after toolStripSeparator2 are removed and rebuilt from
        /// the selected device's functions whenever the menu opens, so its tail does not keep items
        /// from an earlier device.
        /// </summary>
        private ContextMenuStrip contextMenuStripDevice;
        private ToolStripMenuItem toolStripMenuItemDeviceConnect;
        private ToolStripMenuItem toolStripMenuItemDeviceDisconnect;
        private ToolStripSeparator toolStripSeparator1;
        private ContextMenuStrip contextMenuStripMonitor;
        private ToolStripMenuItem toolStripMenuItemMonitorDelete;
        private ToolStripMenuItem toolStripMenuItemMonitorConfiguration;
        private ToolStripMenuItem toolStripMenuItemMonitorOpen;
        private ContextMenuStrip contextMenuStripConfiguration;
        private ToolStripMenuItem toolStripMenuItemConfigurationOpen;
        private ContextMenuStrip contextMenuStripParameter;
        private ToolStripMenuItem toolStripMenuItemDeviceDelete;
        private ToolStripMenuItem toolStripMenuItemDeviceScan;
        /// <summary>
        /// contextMenuStripDevice_Opening finds this separator by its Name key and treats it as the
        /// boundary after which dynamic function items are placed; its Name has to stay
        /// toolStripSeparator2 for that lookup to find it.
        /// </summary>
        private ToolStripSeparator toolStripSeparator2;
        private ContextMenuStrip contextMenuStripProgram;
        private ToolStripMenuItem toolStripMenuItemProgramOpen;
        private ToolStripMenuItem toolStripMenuItemProgramDelete;
        private ContextMenuStrip contextMenuStripProgramCollection;
        private ToolStripMenuItem toolStripMenuItemProgramNew;
        /// <summary>
        /// Shortcut items on the device menu that share the parameter and program open handlers;
        /// contextMenuStripDevice_Opening enables them and stores the child node's data in the
        /// parameter or program menu's Tag, which is what those handlers read.
        /// </summary>
        private ToolStripMenuItem toolStripMenuItemParameterOpen2;
        private ToolStripMenuItem toolStripMenuItemProgramOpen2;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripMenuItem toolStripMenuItemParameterOpen;
        private ToolStripMenuItem toolStripMenuItemConfigurationAddDevice;
        private ContextMenuStrip contextMenuStripUserTemplateCollection;
        private ContextMenuStrip contextMenuStripUserTemplate;
        private ToolStripMenuItem toolStripMenuItemUserTemplateOpen;
        private ToolStripMenuItem toolStripMenuItemUserTemplateDelete;
        private ToolStripMenuItem toolStripMenuItemUserTemplateCollectionNew;
        /// <summary>
        /// OpenMonitorDataFile sets its filter and shows it each time; after an OK result its
        /// FileName feeds both the import parser and the monitor graph window opened for the
        /// imported data.
        /// </summary>
        private OpenFileDialog PlotDataOpenFileDialog;
        private ToolStripMenuItem toolStripMenuItemUserTemplateCollectionImport;

        /// <summary>
        /// Set by OnNodeMouseClick to the clicked node when the click lands inside the node's label
        /// bounds, and to null otherwise; OnNodeMouseDoubleClick reads it, so a double click on the
        /// expand glyph or empty row area opens nothing.
        /// </summary>
        private TreeNode selectedNodeForDoubleClick;

        #endregion

        #region 作成処理

        /// <summary>コンストラクタです。</summary> 
        public ProjectTreeView()
        {
            // InitializeComponent has to run first, because the Click subscriptions below attach
            // to menu items that it creates and that are null before it runs.
            this.InitializeComponent();

            // The view starts with no roots, so RootObject returns null and UpdateView creates no
            // top-level nodes until one of the root setters is called.
            mContextMenuName = string.Empty;
            mRootObjects = new List<object>();
            // Keeps the selected node highlighted while focus sits in another window, such as an
            // editor opened from this tree.
            this.HideSelection = false;

            // Disposed closes the transaction domain, and HandleCreated subscribes to
            // configuration events and raises Load, so both depend on the control's lifetime
            // rather than on construction.
            this.Disposed += new EventHandler(ProjectTreeView_Disposed);
            this.HandleCreated += new EventHandler(ProjectTreeView_HandleCreated);
            this.Enter += new EventHandler(ProjectTreeView_Enter);
            this.AfterCheck += new TreeViewEventHandler(ProjectTreeView_AfterCheck);
            // Selection changes are forwarded through OnSelectedObjectChanged, which maps root
            // nodes to a null selection before raising SelectedObjectChanged.
            this.AfterSelect += new TreeViewEventHandler(ProjectTreeView_AfterSelect);
            // Collapse and expand swap the open and closed folder image keys of user-template
            // collection nodes; other nodes keep their keys.
            this.AfterCollapse += new TreeViewEventHandler(ProjectTreeView_AfterCollapse);
            this.AfterExpand += new TreeViewEventHandler(ProjectTreeView_AfterExpand);

            toolStripMenuItemConfigurationOpen.Click += new EventHandler(toolStripMenuItemConfigrationOpen_Click);
            toolStripMenuItemConfigurationAddDevice.Click += new EventHandler(toolStripMenuItemConfigurationAddDevice_Click);

            toolStripMenuItemDeviceConnect.Click += new EventHandler(toolStripMenuItemDeviceConnect_Click);
            toolStripMenuItemDeviceDisconnect.Click += new EventHandler(toolStripMenuItemDeviceDisconnect_Click);
            toolStripMenuItemDeviceScan.Click += new EventHandler(toolStripMenuItemDeviceScan_Click);
            toolStripMenuItemDeviceDelete.Click += new EventHandler(toolStripMenuItemDeviceDelete_Click);
            toolStripMenuItemParameterOpen.Click += new EventHandler(toolStripMenuItemParameterOpen_Click);
            toolStripMenuItemProgramNew.Click += new EventHandler(toolStripMenuItemProgramNew_Click);
            toolStripMenuItemProgramOpen.Click += new EventHandler(toolStripMenuItemProgramOpen_Click);
            toolStripMenuItemProgramDelete.Click += new EventHandler(toolStripMenuItemProgramDelete_Click);

            toolStripMenuItemMonitorNew.Click += new EventHandler(toolStripMenuItemMonitorNew_Click);
            toolStripMenuItemMonitorOpen.Click += new EventHandler(toolStripMenuItemMonitorOpen_Click);
            toolStripMenuItemMonitorDelete.Click += new EventHandler(toolStripMenuItemMonitorDelete_Click);
            toolStripMenuItemMonitorConfiguration.Click += new EventHandler(toolStripMenuItemMonitorConfiguration_Click);

            // The parameter and program open handlers are each attached to two menu items, so they
            // take their target from the owning context menu's Tag instead of from the sender.
            this.toolStripMenuItemParameterOpen2.Click += new EventHandler(toolStripMenuItemParameterOpen_Click);
            this.toolStripMenuItemProgramOpen2.Click += new EventHandler(toolStripMenuItemProgramOpen_Click);
            
            toolStripMenuItemUserTemplateCollectionNew.Click += new EventHandler(toolStripMenuItemUserTemplateCollectionNew_Click);
            toolStripMenuItemUserTemplateCollectionImport.Click += new EventHandler(toolStripMenuItemUserTemplateCollectionImport_Click);
            toolStripMenuItemUserTemplateOpen.Click += new EventHandler(toolStripMenuItemUserTemplateOpen_Click);
            toolStripMenuItemUserTemplateDelete.Click += new EventHandler(toolStripMenuItemUserTemplateDelete_Click);
        }

        #endregion

        #region IStructureViewControl メンバ

        /// <summary>この操作がサポートされているかどうかを示す値を取得します。</summary>
        public virtual bool SupportEnabling
        {
            // Reports no support for enabling or disabling objects, so hosts should not rely on
            // that feature in this view.
            get { return false; }
        }

        /// <summary>この操作がサポートされているかどうかを示す値を取得します。</summary>
        public virtual bool SupportTriState
        {
            // Tri-state check boxes are not supported; ShowCheckBoxes only switches ordinary
            // two-state boxes.
            get { return false; }
        }

        /// <summary>
        /// 選択モードを取得または設定します。
        /// </summary>
        public virtual StructureViewSelectionMode SelectionMode
        {
            // Selection is fixed to single; the setter accepts a value but changes nothing.
            get { return StructureViewSelectionMode.Single; }
            set { /* Do nothing. */ }
        }

        /// <summary>
        /// チェックボックスの表示を取得または設定します。
        /// </summary>
        public virtual bool ShowCheckBoxes
        {
            // Maps straight onto TreeView.CheckBoxes; when boxes are shown, AfterCheck raises
            // ObjectChecked through OnObjectChecked.
            get { return CheckBoxes; }
            set { CheckBoxes = value; }
        }

        /// <summary>
        /// コンテクストメニューの名前を取得または設定します。
        /// </summary>
        public virtual string ContextMenuName
        {
            get { return mContextMenuName; }
            set { mContextMenuName = value; }
        }

        /// <summary>
        /// ストラクチャプロバイダを取得または設定します。
        /// </summary>
        public virtual IStructureProvider StructureProvider
        {
            get { return mStructureProvider; }
            set 
            {
                // Only the first non-null provider is accepted; later assignments, including null,
                // are ignored, which also keeps the SolutionCreated handler from being attached
                // more than once.
                if (mStructureProvider == null && value != null)
                {
                    mStructureProvider = value;
                    // A newly created solution triggers a full UpdateView, so the tree is rebuilt
                    // from the current roots as soon as the structure behind them is replaced.
                    mStructureProvider.ObjectStore.Solution.SolutionCreated += 
                        new EventHandler<SolutionEventArgs>(Solution_SolutionCreated);
                }
            }
        }

        /// <summary>
        /// ルートオブジェクトを取得または設定します。
        /// </summary>
        public virtual object RootObject
        {
            // With several roots this returns the first one; with an empty list it returns null.
            get { return mRootObjects.Count < 1 ? null : mRootObjects[0]; }
            set 
            {
                // Detaches the handler from every current IProject root before the list is
                // cleared, so a replaced project no longer triggers refreshes of this view.
                foreach (object item in mRootObjects)
                {
                    IProject project = item as IProject;
                    if (project != null)
                    {
                        project.PropertyChanged -= new PropertyChangedEventHandler(Project_PropertyChanged);
                    }
                }

                // The old roots are dropped before the new value is added, so RootObject replaces
                // the whole root list with at most one entry.
                mRootObjects.Clear();
                
                if (value != null)
                {
                    mRootObjects.Add(value);
                    IProject project = value as IProject;
                    if (project != null)
                    {
                        // Removing before adding keeps a single subscription when the same project
                        // is assigned again; without it, one property change would rebuild the
                        // tree twice.
                        project.PropertyChanged -= new PropertyChangedEventHandler(Project_PropertyChanged);
                        project.PropertyChanged += new PropertyChangedEventHandler(Project_PropertyChanged);
                    }
                }
                // The setter rebuilds in every case; with a structure provider present, a null
                // value leaves no roots, so pruning removes every top-level node.
                UpdateView();
            }
        }

        /// <summary>
        /// ルートオブジェクトのコレクションを取得または設定します。
        /// </summary>
        public virtual object[] RootObjects
        {
            // ToArray returns a copy, so changing the returned array does not change the roots
            // held by the view.
            get { return mRootObjects.ToArray(); }
            set
            {
                foreach (object item in mRootObjects)
                {
                    IProject project = item as IProject;
                    if (project != null)
                    {
                        project.PropertyChanged -= new PropertyChangedEventHandler(Project_PropertyChanged);
                    }
                }

                this.mRootObjects.Clear();
                // A null array leaves the root list empty; each IProject in a non-null array gets
                // the same remove-then-add handler guard as in RootObject.
                if (value != null)
                {
                    this.mRootObjects.AddRange(value);
                    foreach (object item in value)
                    {
                        IProject project = item as IProject;
                        if (project != null)
                        {
                            project.PropertyChanged -= new PropertyChangedEventHandler(Project_PropertyChanged);
                            project.PropertyChanged += new PropertyChangedEventHandler(Project_PropertyChanged);
                        }
                    }
                }

                UpdateView();
            }
        }

        /// <summary>
        /// 選択オブジェクトを取得または設定します。
        /// </summary>
        public virtual object SelectedObject
        {
            get 
            {
                // An unselected tree and a selected top-level root node both report null, so a
                // root object is not exposed through SelectedObject.
                TreeNode node = this.SelectedNode;
                if (node == null || this.Nodes.Contains(node))
                {
                    return null;
                }

                object tag = node.Tag;
                // Device and monitor nodes carry data objects as tags; these are mapped to the
                // matching live IDevice or IMonitor so commands can act on them, and the raw tag
                // is returned when no match is found.
                if (tag is IDeviceData)
                {
                    IDevice device = this.FindDeviceFromTag(tag);
                    if (device != null)
                    {
                        tag = device;
                    }
                }
                else if (tag is IMonitorData)
                {
                    IMonitor monitor = this.FindMonitorFromTag(tag);
                    if (monitor != null)
                    {
                        tag = monitor;
                    }
                }

                return tag;
            }
            set 
            {
                object obj;
                // Reverses the getter's mapping: a live device or monitor is turned back into the
                // data object that node tags actually hold; any other value is searched as given.
                if (value is IDevice)
                {
                    obj = ((IDevice)value).DeviceData;
                } 
                else if (value is IMonitor)
                {
                    obj = ((IMonitor)value).MonitorData; 
                } 
                else
                {
                    obj = value;
                }
                // Searches the whole tree depth-first; when nothing carries the object,
                // SelectedNode becomes null and the current selection is cleared.
                TreeNode findNode = this.FindTreeNodeFromTag(this.Nodes, obj);
                this.SelectedNode = findNode;
            }
        }


        /// <summary>
        /// 指定した親ノードと子ノードを表示します。
        /// </summary>
        /// <param name="parent">親ノード</param>
        /// <param name="child">子ノード</param>
        public virtual void EnsureVisible(object parent, object child)
        {
            // The child is searched only beneath the first node tagged with parent; if either is
            // missing, the call does nothing.
            TreeNode pnode = this.FindTreeNodeFromTag(this.Nodes, parent);
            TreeNode cnode = pnode == null ? null : this.FindTreeNodeFromTag(pnode.Nodes, child);
            if (cnode != null)
            {
                cnode.EnsureVisible();
            }
        }

        /// <summary>
        /// 指定したオブジェクトが表示されているかどうかを示す値を取得します。
        /// </summary>
        /// <param name="obj">オブジェクト</param>
        /// <returns>指定したオブジェクトが表示されている場合は true、それ以外の場合は false</returns>
        public virtual bool IsObjectVisible(object obj)
        {
            TreeNode node = this.FindTreeNodeFromTag(this.Nodes, obj);
            // False when no node carries obj; otherwise TreeNode.IsVisible, which is false for a
            // node scrolled out of view or inside a collapsed parent.
            return node == null ? false : node.IsVisible;
        }

        /// <summary>
        /// マウスカーソル座標にあるオブジェクトを取得します。
        /// </summary>
        /// <returns>オブジェクト</returns>
        public virtual object GetObjectAtMousePosition()
        {
            // マウスカーソル座標に置かれているノードから、表示しているオブジェクトを取得
            Point p = this.PointToClient(Cursor.Position);
            // Unlike SelectedObject, this returns the raw tag without mapping to live devices or
            // monitors, and it does include root nodes.
            TreeViewHitTestInfo info = this.HitTest(p);
            TreeNode node = info.Node;
            return node == null ? null : node.Tag;
        }

        /// <summary>
        /// 表示を更新します。
        /// </summary>
        public virtual void UpdateView()
        {
            // BeginUpdate stops repainting while nodes are pruned and recreated; the finally block
            // makes sure EndUpdate runs even when node creation throws.
            BeginUpdate();
            try
            {
                // Pruning comes first, so nodes whose objects have left the structure are gone
                // before CreateNode is called for the current roots.
                RemoveNeedlessNode(null);

                // The image list is created the first time the view updates, with 16 by 16 images
                // at 24-bit colour depth.
                if (ImageList == null)
                {
                    ImageList imageList = new ImageList();
                    imageList.ColorDepth = ColorDepth.Depth24Bit;
                    imageList.ImageSize = new Size(16, 16);
                    ImageList = imageList;
                }
                ImageList.ImageCollection images = ImageList.Images;
                // Images are cleared and re-added on every update; index 0 becomes a blank 16 by
                // 16 bitmap whose black pixels are treated as transparent.
                images.Clear();
                images.Add(new Bitmap(16, 16), Color.Black);

                // CommonResources reads its icons through the control's Site; the error and
                // warning icons are stored under the keys that UpdateDeviceStatus assigns to
                // device nodes.
                CommonResources resources = new CommonResources(Site);
                images.Add(ImageKeyError, resources.ErrorIcon);
                images.Add(ImageKeyWarning, resources.WarningIcon);

                // Without a structure provider no nodes are created; RemoveNeedlessNode also
                // returns early in that case, so existing nodes stay as they are.
                if (mStructureProvider != null)
                {
                    foreach (object rootObj in mRootObjects)
                    {
                        // Each root is converted to its node object by the provider before
                        // CreateNode is called with the top-level collection and index 0.
                        CreateNode(Nodes, mStructureProvider.GetNodeObject(rootObj), 0);
                    }
                }
            }
            finally
            {
                EndUpdate();
            }
        }
        #endregion

        #region IStructureViewControl 関連イベント

        /// <summary>
        /// Raised by OnLoad from the HandleCreated handler, after the configuration events have
        /// been hooked.
        /// </summary>
        public event EventHandler Load
        {
            add { LoadEvent += value; }
            remove { LoadEvent -= value; }
        }

        /// <summary>
        /// Raised from OnSelectedObjectChanged on AfterSelect and on Enter; the Enter path
        /// re-announces the current selection when focus returns to the tree.
        /// </summary>
        public event EventHandler<StructureViewEventArgs> SelectedObjectChanged
        {
            add { SelectedObjectChangedEvent += value; }
            remove { SelectedObjectChangedEvent -= value; }
        }

        /// <summary>
        /// Raised from AfterCheck with the checked node's raw tag, selection state and check state.
        /// </summary>
        public event EventHandler<StructureViewEventArgs> ObjectChecked
        {
            add { ObjectCheckedEvent += value; }
            remove { ObjectCheckedEvent -= value; }
        }

        public event EventHandler<StructureViewEventArgs> DropTargetSelected
        {
            add { DropTargetSelectedEvent += value; }
            remove { DropTargetSelectedEvent -= value; }
        }

        #endregion

        #region IStructureViewControl/IRenameAbility メンバ

        /// <summary>
        /// ラベルの編集を開始します。
        /// </summary>
        public void BeginLabelEdit()
        {
            // Returns without starting a label edit, so renaming through this interface has no
            // effect on the tree.
            return;
        }

        #endregion

        #region ITransactionProvider メンバ

        /// <summary>
        /// トランザクションドメインを取得します。
        /// </summary>
        public virtual ITransactionDomain TransactionDomain
        {
            get
            {
                // The domain is created once from the ObjectStore on first access and shared by
                // every command in this view until ProjectTreeView_Disposed closes it; while no
                // ObjectStore is available the getter returns null and a later call tries again.
                if (mTransactionDomain == null)
                {
                    IObjectStore objectStore = ObjectStore;
                    if (objectStore != null)
                    {
                        mTransactionDomain = objectStore.CreateTransactionDomain();
                    }
                }
                return mTransactionDomain;
            }
        }

        #endregion

        #region コマンド メンバ

        /// <summary>
        /// The state queries catch every exception and report Disabled, so a failing lookup greys
        /// the command out instead of surfacing an error.
        /// </summary>
        CommandStates IConfigurationConnectCommand.GetCommandState()
        {
            try
            {
                // SelectedObject maps a device node to its IDevice; any other selection gives
                // null, which GetConnectCommandState turns into Disabled.
                return GetConnectCommandState(SelectedObject as IDevice);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                return CommandStates.Disabled;
            }
        }

        void IConfigurationConnectCommand.Execute()
        {
            try
            {
                // Execute reads the selection again instead of trusting the earlier state query,
                // and returns quietly when the selection is no longer a device.
                IDevice device = SelectedObject as IDevice;
                if (device == null)
                {
                    return;
                }

                IConfiguration configuration = this.Configuration;
                if (configuration == null)
                {
                    // A missing configuration service is raised as an exception so that the catch
                    // block below reports it to the user in a message box.
                    string message = Draviria.IntegrationUI.Properties.Messages.ConfigurationIsNotAvailable;
                    throw new InvalidOperationException(message);
                }
                configuration.Connect(device);
            }
            catch (Exception ex)
            {
                // Errors are logged through Tracing and shown in a modal box titled with the
                // application name, rather than being passed on to the command framework.
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        CommandStates IConfigurationDisconnectCommand.GetCommandState()
        {
            try
            {
                // Disconnect uses the same selection mapping as connect; GetDisconnectCommandState
                // enables it only while the device reports IsConnecting.
                return GetDisconnectCommandState(SelectedObject as IDevice);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                return CommandStates.Disabled;
            }
        }

        /// <summary>
        /// Same flow as the connect command, with Disconnect called on the configuration service
        /// instead of Connect.
        /// </summary>
        void IConfigurationDisconnectCommand.Execute()
        {
            try
            {
                IDevice device = SelectedObject as IDevice;
                if (device == null)
                {
                    return;
                }

                IConfiguration configuration = this.Configuration;
                if (configuration == null)
                {
                    string message = Draviria.IntegrationUI.Properties.Messages.ConfigurationIsNotAvailable;
                    throw new InvalidOperationException(message);
                }
                configuration.Disconnect(device);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        CommandStates IConfigurationScanCommand.GetCommandState()
        {
            try
            {
                // GetScanCommandState enables scanning only for unlocked controller and indexer
                // devices.
                return GetScanCommandState(SelectedObject as IDevice);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                return CommandStates.Disabled;
            }
        }

        void IConfigurationScanCommand.Execute()
        {
            try
            {
                IDevice device = SelectedObject as IDevice;
                if (device == null)
                {
                    return;
                }

                // The scan dialog is shown modally with the site, the device and the configuration
                // service, and this call returns when the dialog closes.
                DeviceScan dialog = new DeviceScan(this.Site, device, Configuration);
                dialog.ShowDialog();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        CommandStates IConfigurationDeleteCommand.GetCommandState()
        {
            try
            {
                // Device deletion is enabled for any unlocked device, regardless of its connection
                // state.
                return GetDeleteDeviceCommandState(SelectedObject as IDevice);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                return CommandStates.Disabled;
            }
        }

        void IConfigurationDeleteCommand.Execute()
        {
            try
            {
                IDevice device = SelectedObject as IDevice;
                if (device == null)
                {
                    return;
                }

                // Deletion runs through ConfigurationHelper with this view's shared transaction
                // domain; UpdateView is not called here, unlike the program and user-template
                // deletions in this class.
                ConfigurationHelper helper = new ConfigurationHelper(Site);
                helper.DeleteDevice(device, this.TransactionDomain);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Reports Disabled unconditionally, and the matching Execute does nothing; the monitor
        /// graph, start, stop, zoom, import and export commands below follow the same pattern.
        /// </summary>
        CommandStates IConfigurationSettingsCommand.GetCommandState()
        {
            CommandStates state = CommandStates.Disabled;
            return state;
        }

        void IConfigurationSettingsCommand.Execute()
        {
        }

        /// <summary>
        /// Enabled when the selected node is a device node, or lies one or two levels below one,
        /// and that device reports UserTemplateAvailable.
        /// </summary>
        CommandStates IConfigurationNewUserTemplateCommand.GetCommandState()
        {
            CommandStates state = CommandStates.Disabled;
            try
            {
                TreeNode node = SelectedNode;
                if (node == null)
                {
                    return state;
                }
                // デバイスのノードまでさかのぼる
                if (!(node.Tag is IDeviceData) && node.Parent != null)
                {
                    node = node.Parent;
                    if (!(node.Tag is IDeviceData) && node.Parent != null)
                    {
                        node = node.Parent;
                    }
                }
                // After climbing at most two parents, a tag that is still not device data makes
                // FindDeviceFromTag return null, so the state stays Disabled. Example: a template
                // item under a collection under a device climbs to the collection, then to the
                // device.
                IDevice device = FindDeviceFromTag(node.Tag);
                if (device != null && device.UserTemplateAvailable)
                {
                    state = CommandStates.Enabled;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
            return state;
        }

        void IConfigurationNewUserTemplateCommand.Execute()
        {
            try
            {
                // Repeats the state query's climb of at most two levels to reach the device node
                // before looking for its template collection.
                TreeNode deviceNode = SelectedNode;
                if (!(deviceNode.Tag is IDeviceData))
                {
                    deviceNode = deviceNode.Parent;
                    if (!(deviceNode.Tag is IDeviceData))
                    {
                        deviceNode = deviceNode.Parent;
                    }
                }
                IDevice device = FindDeviceFromTag(deviceNode.Tag);

                TreeNode collectionNode = null;
                // The first child tagged as a template collection is the target; CreateChildNodes
                // places that collection directly under device nodes.
                foreach (TreeNode child in deviceNode.Nodes)
                {
                    if (child.Tag is IUserTemplateStoreDataCollection)
                    {
                        collectionNode = child;
                        break;
                    }
                }

                // The device, the collection node, its tag and template availability all have to
                // be present; otherwise the command ends without a dialog or a refresh.
                if (device != null && collectionNode != null && collectionNode.Tag != null && device.UserTemplateAvailable)
                {
                    // ユーザーテンプレート登録ダイアログボックス
                    NewUserTemplateDialog(device, collectionNode.Tag as IUserTemplateStoreDataCollection);
                    // The created template returned by the dialog method is not used here; the
                    // rebuild is what makes the new item appear in the tree.
                    UpdateView();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Uses the same availability rule as the new-template command, so import and new are
        /// enabled and disabled together.
        /// </summary>
        CommandStates IConfigurationImportUserTemplateCommand.GetCommandState()
        {
            CommandStates state = CommandStates.Disabled;
            try
            {
                TreeNode node = SelectedNode;
                if (node == null)
                {
                    return state;
                }
                // デバイスのノードまでさかのぼる
                if (!(node.Tag is IDeviceData) && node.Parent != null)
                {
                    node = node.Parent;
                    if (!(node.Tag is IDeviceData) && node.Parent != null)
                    {
                        node = node.Parent;
                    }
                }
                IDevice device = FindDeviceFromTag(node.Tag);
                if (device != null && device.UserTemplateAvailable)
                {
                    state = CommandStates.Enabled;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
            return state;
        }

        void IConfigurationImportUserTemplateCommand.Execute()
        {
            try
            {
                TreeNode deviceNode = SelectedNode;
                if (!(deviceNode.Tag is IDeviceData))
                {
                    deviceNode = deviceNode.Parent;
                    if (!(deviceNode.Tag is IDeviceData))
                    {
                        deviceNode = deviceNode.Parent;
                    }
                }
                // Same device and collection lookup as the new-template command; only the dialog
                // that follows differs.
                IDevice device = FindDeviceFromTag(deviceNode.Tag);

                TreeNode collectionNode = null;
                foreach (TreeNode child in deviceNode.Nodes)
                {
                    if (child.Tag is IUserTemplateStoreDataCollection)
                    {
                        collectionNode = child;
                        break;
                    }
                }

                if (device != null && collectionNode != null && collectionNode.Tag != null && device.UserTemplateAvailable)
                {
                    // ユーザーテンプレート登録ダイアログボックス
                    ImportUserTemplateDialog(device, collectionNode.Tag as IUserTemplateStoreDataCollection);
                    // The tree is rebuilt after the dialog returns, whether or not a template was
                    // imported.
                    UpdateView();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        CommandStates IConfigurationOpenUserTemplateCommand.GetCommandState()
        {
            CommandStates state = CommandStates.Disabled;
            try
            {
                if (SelectedNode == null)
                {
                    return state;
                }
                // Only a user-template item node enables this; its device is found two levels up,
                // item then collection then device, matching the layout CreateChildNodes builds.
                if (SelectedNode.Tag is IUserTemplateStoreData)
                {
                    IDevice device = FindDeviceFromTag(SelectedNode.Parent.Parent.Tag);
                    if (device != null && device.UserTemplateAvailable)
                    {
                        state = CommandStates.Enabled;
                    }
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
            return state;
        }

        void IConfigurationOpenUserTemplateCommand.Execute()
        {
            try
            {
                // The selected template is edited in place through the dialog, and the rebuild
                // shows a changed display name.
                IDevice device = FindDeviceFromTag(SelectedNode.Parent.Parent.Tag);
                IUserTemplateStoreData data = SelectedNode.Tag as IUserTemplateStoreData;
                OpenUserTemplateDialog(data, device);
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        CommandStates IConfigurationDeleteUserTemplateCommand.GetCommandState()
        {
            CommandStates state = CommandStates.Disabled;
            try
            {
                if (SelectedNode == null)
                {
                    return state;
                }
                if (SelectedNode.Tag is IUserTemplateStoreData)
                {
                    IDevice device = FindDeviceFromTag(SelectedNode.Parent.Parent.Tag);
                    if (device != null && device.UserTemplateAvailable)
                    {
                        state = CommandStates.Enabled;
                    }
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
            return state;
        }

        void IConfigurationDeleteUserTemplateCommand.Execute()
        {
            try
            {
                // The tag type is checked first; the collection is the parent node's tag and the
                // device is the grandparent node's tag.
                if (SelectedNode.Tag is IUserTemplateStoreData)
                {
                    IDevice device = FindDeviceFromTag(SelectedNode.Parent.Parent.Tag);
                    TreeNode node = SelectedNode;
                    IUserTemplateStoreDataCollection collection = node.Parent.Tag as IUserTemplateStoreDataCollection;
                    IUserTemplateStoreData data = node.Tag as IUserTemplateStoreData;
                    // DeleteUserTemplate asks for confirmation and removes the template from the
                    // device before the store; the rebuild runs even when the user cancels.
                    DeleteUserTemplate(device, collection, data);
                    UpdateView();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        CommandStates IMonitorDeleteCommand.GetCommandState()
        {
            try
            {
                // Monitor deletion is disabled while an open list or graph editor for the monitor
                // reports that it is running.
                return GetDeleteMonitorCommandState(SelectedObject as IMonitor);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                return CommandStates.Disabled;
            }
        }

        void IMonitorDeleteCommand.Execute()
        {
            try
            {
                // A non-monitor selection passes null, which DeleteMonitor ignores without a
                // prompt.
                DeleteMonitor(SelectedObject as IMonitor);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        CommandStates IMonitorSettingsCommand.GetCommandState()
        {
            try
            {
                // Same rule as deletion: settings cannot be changed while the monitor is running
                // in an open editor.
                return GetMonitorSettingsCommandState(SelectedObject as IMonitor);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                return CommandStates.Disabled;
            }
        }

        void IMonitorSettingsCommand.Execute()
        {
            try
            {
                IMonitor monitor = SelectedObject as IMonitor;
                if (monitor != null)
                {
                    // A non-null monitor opens MonitorSet in edit mode; passing null is reserved
                    // for creating a new monitor from the collection menu.
                    OpenMonitorSetting(monitor);
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        CommandStates IMonitorGraphSettingsCommand.GetCommandState()
        {
            return CommandStates.Disabled;
        }

        void IMonitorGraphSettingsCommand.Execute()
        {
        }

        CommandStates IMonitorStartCommand.GetCommandState()
        {
            return CommandStates.Disabled;
        }

        void IMonitorStartCommand.Execute()
        {
        }

        CommandStates IMonitorStopCommand.GetCommandState()
        {
            return CommandStates.Disabled;
        }

        void IMonitorStopCommand.Execute()
        {
        }

        CommandStates IMonitorZoomOutCommand.GetCommandState()
        {
            return CommandStates.Disabled;
        }

        void IMonitorZoomOutCommand.Execute()
        {
        }

        CommandStates IMonitorZoomInCommand.GetCommandState()
        {
            return CommandStates.Disabled;
        }

        void IMonitorZoomInCommand.Execute()
        {
        }

        CommandStates IMonitorImportCommand.GetCommandState()
        {
            return CommandStates.Disabled;
        }

        void IMonitorImportCommand.Execute()
        {
        }

        CommandStates IMonitorExportCommand.GetCommandState()
        {
            return CommandStates.Disabled;
        }

        void IMonitorExportCommand.Execute()
        {
        }

        #endregion

        #region IStructureViewControl

        /// <summary>
        /// UIFrameworkを取得します。
        /// </summary>
        private IUIFramework UIFramework
        {
            get 
            {
                // These service properties cache the first non-null GetService result; while the
                // lookup returns null, for example before the control is sited, every access tries
                // again.
                if (mUIFramework == null)
                {
                    mUIFramework = (IUIFramework)GetService(typeof(IUIFramework));
                }
                return mUIFramework; 
            }
        }

        /// <summary>
        /// ObjectStoreを取得します。
        /// </summary>
        private IObjectStore ObjectStore
        {
            get
            {
                if (mObjectStore == null)
                {
                    // The ObjectStore backs the transaction domain and every create or delete
                    // command issued from this view.
                    mObjectStore = (IObjectStore)GetService(typeof(IObjectStore));
                }
                return mObjectStore;
            }
        }

        /// <summary>
        /// Configurationを取得します。
        /// </summary>
        private IConfiguration Configuration
        {
            get
            {
                if (mConfiguration == null)
                {
                    // The configuration service supplies device lookups, connect and disconnect,
                    // and the change events hooked in ProjectTreeView_HandleCreated.
                    mConfiguration = (IConfiguration)GetService(typeof(IConfiguration));
                }
                return mConfiguration;
            }
        }

        /// <summary>
        /// DeviceContainerConfigurationを取得します。
        /// </summary>
        private IDeviceContainerConfiguration DeviceContainerConfiguration
        {
            get
            {
                if (mDeviceContainerConfiguration == null)
                {
                    // Only ExecuteFunction uses this service, to run device functions chosen from
                    // menus or command hosts.
                    mDeviceContainerConfiguration = (IDeviceContainerConfiguration)GetService(typeof(IDeviceContainerConfiguration));
                }
                return mDeviceContainerConfiguration;
            }
        }

        /// <summary>
        /// MonitorManager を取得します。
        /// </summary>
        private IMonitorManager MonitorManager
        {
            get
            {
                if (mMonitorManager == null)
                {
                    // The first successful lookup also hooks MonitorChanged, so the tree only
                    // follows monitor changes once some code has read this property.
                    mMonitorManager = (IMonitorManager)GetService(typeof(IMonitorManager));
                    if(mMonitorManager != null)
                    {
                        // Removing before adding keeps exactly one MonitorChanged subscription on
                        // the manager.
                        mMonitorManager.MonitorChanged -= new EventHandler(MonitorManager_MonitorChanged);
                        mMonitorManager.MonitorChanged += new EventHandler(MonitorManager_MonitorChanged);
                    }
                }
                return mMonitorManager;
            }
        }

        /// <summary>
        /// Solution_SolutionCreated メソッドは、SolutionCreated イベントを発生させる場合に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Solution イベントのデータを格納する EventArgs</param>
        private void Solution_SolutionCreated(object sender, SolutionEventArgs e)
        {
            try
            {
                // A new solution replaces the structure behind the roots, so the whole tree is
                // rebuilt.
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Project_PropertyChanged メソッドは、プロジェクトのプロパティが変更を発生させる場合に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">PropertyChanged イベントのデータを格納する EventArgs</param>
        private void Project_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            try
            {
                // Any project property change rebuilds the whole tree; errors here are only
                // traced, without a message box.
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
        }

        /// <summary>
        /// Configuration_ConfigurationChanged メソッドは、システム構成に変更があった場合に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">ConfigurationChanged イベントのデータを格納する EventArgs</param>
        private void Configuration_ConfigurationChanged(object sender, EventArgs e)
        {
            try
            {
                // Structural configuration changes such as added or removed devices rebuild the
                // full tree.
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Configuration_OnlineStatusChanged メソッドは、オンライン際時の状態に変更があった場合に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">OnlineStatusChanged イベントのデータを格納する EventArgs</param>
        private void Configuration_OnlineStatusChanged(object sender, OnlineStatusChangedEventArgs e)
        {
            try
            {
                // Online status affects both the node font, bold while connecting or connected,
                // and through UpdateDeviceStatus the node icon.
                UpdateOnlineStatus(e.Device);
                UpdateDeviceStatus(e.Device);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Configuration_DeviceStatusChanged メソッドは、Deviceの状態に変更があった場合に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">DeviceStatusChanged イベントのデータを格納する EventArgs</param>
        private void Configuration_DeviceStatusChanged(object sender, OnlineStatusChangedEventArgs e)
        {
            try
            {
                // A status-only change updates the icon key and leaves the font alone.
                UpdateDeviceStatus(e.Device);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// MonitorManager_MonitorChanged メソッドは、モニタの構成情報に変更があった場合に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">MonitorManager_MonitorChanged イベントのデータを格納する EventArgs</param>
        private void MonitorManager_MonitorChanged(object sender, EventArgs e)
        {
            try
            {
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }


        /// <summary>
        /// Device_PropertyChanged メソッドは、デバイスのプロパティに変更があった場合に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Device_PropertyChanged イベントのデータを格納する EventArgs</param>
        private void Device_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            try
            {
                IDevice device = sender as IDevice;
                // A display-name change is patched into the existing node's text instead of
                // rebuilding the tree.
                if (device != null && e.PropertyName == "DisplayName")
                {
                    object tag = device.DeviceData;
                    TreeNode treeNode = FindTreeNodeFromTag(Nodes, tag);
                    if (treeNode != null)
                    {
                        treeNode.Text = mStructureProvider.GetDisplayName(tag);
                    }
                }
                // An OperationLock change rebuilds, because the lock decides whether program and
                // parameter nodes are drawn grey in CreateChildNodes.
                if (device != null && e.PropertyName == "OperationLock")
                {
                    UpdateView();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Monitor_PropertyChanged メソッドは、モニタのプロパティが変更を発生させる場合に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Monitor_PropertyChanged イベントのデータを格納する EventArgs</param>
        private void Monitor_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            try
            {
                IMonitor monitor = sender as IMonitor;
                // Only display-name changes matter here; the monitor's node text is replaced in
                // place, and other properties are ignored.
                if (monitor != null && e.PropertyName == "DisplayName")
                {
                    object tag = monitor.MonitorData;
                    TreeNode treeNode = FindTreeNodeFromTag(Nodes, tag);
                    if (treeNode != null)
                    {
                        treeNode.Text = mStructureProvider.GetDisplayName(tag);
                    }
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ProjectExplorer_Disposed メソッドは、破棄時の処理を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Disposed イベントのデータを格納する EventArgs</param>
        private void ProjectTreeView_Disposed(object sender, EventArgs e)
        {
            try
            {
                // Nothing is closed if the domain was never created; the field is set to null
                // afterwards, so a second Disposed call does nothing.
                if (mTransactionDomain != null)
                {
                    mTransactionDomain.Close();

                    // トランザクションドメインを破棄する際は、呼び出しもとがObjectStore/CurrentTransactionDomainを
                    // 参照していないかどうかも確認し、参照している場合はnullに設定しないと、
                    // CurrentTransactionDomain.XXXXXの呼び出しのholderのハンドルがNULLの場合があります。
                    IObjectStore objectstore = ObjectStore;
                    // The comparison is by reference, so a current domain that belongs to another
                    // component is left in place.
                    if (objectstore != null && objectstore.CurrentTransactionDomain == mTransactionDomain)
                    {
                        objectstore.CurrentTransactionDomain = null;
                    }

                    mTransactionDomain = null;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
        }


        /// <summary>
        /// ProjectExplorer_HandleCreated メソッドは、ウィンドウのハンドル作成後に呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">HandleCreated イベントのデータを格納する EventArgs</param>
        private void ProjectTreeView_HandleCreated(object sender, EventArgs e)
        {
            try
            {
                // Configuration events are hooked when the window handle is created; if the
                // service is not available at that point, they are not hooked but Load is still
                // raised.
                IConfiguration configuration = Configuration;
                if (configuration != null)
                {
                    configuration.ConfigurationChanged +=
                        new EventHandler(Configuration_ConfigurationChanged);
                    configuration.OnlineStatusChanged +=
                        new EventHandler<OnlineStatusChangedEventArgs>(Configuration_OnlineStatusChanged);
                    configuration.DeviceStatusChanged +=
                        new EventHandler<OnlineStatusChangedEventArgs>(Configuration_DeviceStatusChanged);
                }
                // Load fires after the configuration events are hooked, so handlers of Load can
                // rely on those subscriptions being in place.
                OnLoad();
                toolStripMenuItemConfigurationAddDevice.Visible = true;
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ProjectExplorer_Enter メソッドは、コントロールにフォーカスが入ったときに、呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Enter イベントのデータを格納する EventArgs</param>
        private void ProjectTreeView_Enter(object sender, EventArgs e)
        {
            try
            {
                // Re-raising on Enter lets listeners pick up the current selection when focus
                // returns to the tree without any selection change.
                OnSelectedObjectChanged(SelectedNode);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ProjectExplorer_AfterSelect メソッドは、コントロールにフォーカスが入ったときに、呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">AfterSelect イベントのデータを格納する TreeViewEventArgs</param>
        private void ProjectTreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            try
            {
                // Selection changes reach listeners through the same method as Enter, with the
                // node from the event.
                OnSelectedObjectChanged(e.Node);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ProjectExplorer_AfterCheck メソッドは、コントロールにフォーカスが入ったときに、呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">AfterCheck イベントのデータを格納する TreeViewEventArgs</param>
        private void ProjectTreeView_AfterCheck(object sender, TreeViewEventArgs e)
        {
            try
            {
                // Check changes are forwarded with the node's raw tag and state.
                OnObjectChecked(e.Node);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ProjectTreeView_MouseDown メソッドは、右クリック時にマウス位置のノードを選択します。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">MouseDown イベントのデータを格納する MouseEventArgs</param>
        private void ProjectTreeView_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                // A right click first selects the node under the cursor, so context-menu handlers
                // that read SelectedNode act on the clicked node and not on the previous
                // selection.
                if (e.Button == MouseButtons.Right)
                {
                    Point p = this.PointToClient(Cursor.Position);
                    TreeViewHitTestInfo info = this.HitTest(p);
                    TreeNode node = info.Node;
                    if (node != null)
                    {
                        SelectedNode = node;
                    }
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        protected override void OnNodeMouseClick(TreeNodeMouseClickEventArgs e)
        {
            // Node bounds cover only the label, so a click on the expand glyph, a check box or the
            // empty part of the row records null.
            if (!e.Node.Bounds.Contains(e.Location))
            {
                selectedNodeForDoubleClick = null;
            }
            else
            {
                selectedNodeForDoubleClick = e.Node;
            }
            // The base handler still runs, so NodeMouseClick subscribers are notified after the
            // field is updated.
            base.OnNodeMouseClick(e);
        }

        /// <summary>
        /// ProjectExplorer_MouseDoubleClick メソッドは、マウスダブルクリック時に、呼び出されます。
        /// </summary>
        /// <param name="e">制御状況と位置がディスプレイで表示される TreeNodeMouseClickEventArgs</param>
        protected override void OnNodeMouseDoubleClick(TreeNodeMouseClickEventArgs e)
        {
            try
            {
                object value = null;

                // The node from the preceding single click is used instead of e.Node, so a double
                // click outside a label opens nothing.
                if (selectedNodeForDoubleClick != null)
                {
                    value = selectedNodeForDoubleClick.Tag;
                }

                // Dispatch depends on the tag type; device, parameter, program and template
                // editors open only when the owning device is not under user operation lock.
                if (value is IConfigurationData)
                {
                    // Configuration のデータの場合は Configuration エディタウインドウを開く
                    OpenConfigurationWindow();
                }
                else if (value is IDeviceData)
                {
                    // A device view opens only for an unlocked device that the configuration can
                    // resolve; OpenDeviceViewWindow filters further by device type.
                    IDevice device = FindDeviceFromTag(value);
                    if (device != null && !device.UserOperationLock)
                    {
                        // Deviceのタグ情報から Device監視エディタウインドウを開く
                        OpenDeviceViewWindow((IDeviceData)value);
                    }
                }
                else if (value is IParameterListData)
                {
                    // Parameter and program nodes sit directly under their device node, so the
                    // parent's tag is the device data.
                    IDevice device = FindDeviceFromTag(e.Node.Parent.Tag);
                    if (device != null && !device.UserOperationLock)
                    {
                        // パラメータエディタウインドウを開く
                        OpenParameterWindow((IParameterListData)value);
                    }
                }
                else if (value is IMonitorData)
                {
                    // モニタのタグ情報から Monitor エディタウインドウを開く
                    IMonitor monitor = FindMonitorFromTag(value);
                    // Monitors have no lock check; a null result from FindMonitorFromTag is
                    // ignored by OpenMonitorWindow.
                    OpenMonitorWindow(monitor);
                }
                else if (value is IProgramData)
                {
                    IDevice device = FindDeviceFromTag(e.Node.Parent.Tag);
                    if (device != null && !device.UserOperationLock)
                    {
                        // データ作成エディタウインドウを開く
                        OpenProgramWindow((IProgramData)value);
                    }
                }
                else if (value is IUserTemplateStoreData)
                {
                    // Template items sit two levels below their device: item, then collection,
                    // then device.
                    IDevice device = FindDeviceFromTag(e.Node.Parent.Parent.Tag);
                    if (device != null && !device.UserOperationLock)
                    {
                        OpenUserTemplateDialog((IUserTemplateStoreData)value, device);
                    }
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // The base handler runs after the dispatch, including after a caught error.
            base.OnNodeMouseDoubleClick(e);
        }

        /// <summary>
        /// ユーザテンプレートコレクションのイメージキーを設定
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ProjectTreeView_AfterExpand(object sender, TreeViewEventArgs e)
        {
            TreeNode node = e.Node;
            // Only user-template collection nodes change icon on expand; AfterCollapse sets the
            // closed key back.
            if (node.Tag is IUserTemplateStoreDataCollection)
            {
                node.ImageKey = "OpenFolderIcon";
                node.SelectedImageKey = "OpenFolderIcon";
            }
        }

        /// <summary>
        /// ユーザテンプレートコレクションのイメージキーを設定
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ProjectTreeView_AfterCollapse(object sender, TreeViewEventArgs e)
        {
            TreeNode node = e.Node;
            if (node.Tag is IUserTemplateStoreDataCollection)
            {
                node.ImageKey = "ClosedFolderIcon";
                node.SelectedImageKey = "ClosedFolderIcon";
            }
        }

        private void MonitorEditor_MonitorChanged(object sender, EventArgs e)
        {
            try
            {
                // Rather than trusting sender, every open monitor editor is rescanned and the bold
                // or regular font is reapplied to its monitor's node from the editor's running
                // status.
                BeginUpdate();
                IUIFramework uiframework = UIFramework;
                if (uiframework == null)
                {
                    string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                    throw new InvalidOperationException(message);
                }
                foreach (IEditorFrame info in uiframework.Editors)
                {
                    Control control = info.Control;
                    bool monitorStatus;
                    IMonitor monitor;
                    // Editors that are neither MonitorList nor MonitorGraph are skipped and keep
                    // their nodes unchanged.
                    if (control is MonitorList)
                    {
                        MonitorList list = control as MonitorList;
                        monitorStatus = list.MonitorStatus;
                        monitor = list.Monitor;
                    }
                    else if (control is MonitorGraph)
                    {
                        MonitorGraph graph = control as MonitorGraph;
                        monitorStatus = graph.MonitorStatus;
                        monitor = graph.Monitor;
                    }
                    else
                    {
                        continue;
                    }
                    this.UpdateMonitorStatus(monitor, monitorStatus);
                }

            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // EndUpdate in finally pairs with BeginUpdate at the start of the try, even when a
                // missing UI framework raises the exception shown above.
                EndUpdate();
            }
        }

        /// <summary>
        /// contextMenuStripDevice_Opening メソッドは、タグ情報設定を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void contextMenuStripDevice_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                // The resolved device is stored in the menu's Tag; the Click handlers read it from
                // there, so they act on the device that was selected when the menu opened.
                IDevice device = SelectedObject as IDevice;
                contextMenuStripDevice.Tag = device;

                // Both shortcut items start disabled and are enabled only if the device has a
                // parameter list or program child and is not locked; with several matching
                // children, the last one sets the Tag.
                toolStripMenuItemParameterOpen2.Enabled = false;
                toolStripMenuItemProgramOpen2.Enabled = false;
                foreach (TreeNode node in SelectedNode.Nodes)
                {
                    if (node.Tag is IParameterListData && ! device.UserOperationLock)
                    {
                        this.toolStripMenuItemParameterOpen2.Enabled = true;
                        this.contextMenuStripParameter.Tag = node.Tag;
                    }
                    if (node.Tag is IProgramData && ! device.UserOperationLock)
                    {
                        this.toolStripMenuItemProgramOpen2.Enabled = true;
                        this.contextMenuStripProgram.Tag = node.Tag;
                    }
                }

                // Each item is enabled for Enabled or Checked and ticked only for Checked, the
                // same mapping used for the monitor menu.
                CommandStates connectState = GetConnectCommandState(device);
                toolStripMenuItemDeviceConnect.Enabled = connectState == CommandStates.Enabled || connectState == CommandStates.Checked;
                toolStripMenuItemDeviceConnect.Checked = connectState == CommandStates.Checked;

                CommandStates disconnectState = GetDisconnectCommandState(device);
                toolStripMenuItemDeviceDisconnect.Enabled = disconnectState == CommandStates.Enabled || disconnectState == CommandStates.Checked;
                toolStripMenuItemDeviceDisconnect.Checked = disconnectState == CommandStates.Checked;

                CommandStates scanState = GetScanCommandState(device);
                toolStripMenuItemDeviceScan.Enabled = scanState == CommandStates.Enabled || scanState == CommandStates.Checked;
                toolStripMenuItemDeviceScan.Checked = scanState == CommandStates.Checked;

                CommandStates deleteState = GetDeleteDeviceCommandState(device);
                toolStripMenuItemDeviceDelete.Enabled = deleteState == CommandStates.Enabled || deleteState == CommandStates.Checked;
                toolStripMenuItemDeviceDelete.Checked = deleteState == CommandStates.Checked;

                // コマンドメニューの追加処理
                int index = this.contextMenuStripDevice.Items.IndexOfKey("toolStripSeparator2");
                int count = this.contextMenuStripDevice.Items.Count;
                // Items after the separator were added on an earlier opening; removing at index
                // plus one repeatedly trims the tail. Example: the separator sits at 8, and with
                // 12 items the loop runs three times, removing the items at 9, 10 and 11.
                for (int i = index + 1; i < count; i++)
                {
                    this.contextMenuStripDevice.Items.RemoveAt(index + 1);
                }

                // Function items are added only for an unlocked device, so a locked device shows
                // the fixed items alone.
                if (device != null && ! device.UserOperationLock)
                {
                    // コマンド追加
                    IFunction[] standardCommands = device.StandardFunctions;
                    for (int i = 0; i < standardCommands.Length; i++)
                    {
                        // DecisionCommFunction filters the standard functions; each accepted one
                        // fills its own menu item and is stored in the item's Tag for
                        // ToolStripMenuItemDeviceFunction_Click.
                        if (device.DecisionCommFunction(standardCommands[i]))
                        {
                            ToolStripMenuItem commandItem = new ToolStripMenuItem();
                            standardCommands[i].SetFunctionMenu(commandItem);
                            commandItem.Tag = standardCommands[i];
                            commandItem.Click += new EventHandler(this.ToolStripMenuItemDeviceFunction_Click);
                            this.contextMenuStripDevice.Items.Add(commandItem);
                        }
                    }

                    IFunction deviceFunction = device.Function;
                    ToolStripMenuItem orgItem = new ToolStripMenuItem();
                    // The device's root function fills orgItem and returns the items it built;
                    // only Command, SaveMemo and LoadMemo items are wired here to run the function
                    // on click.
                    IList<ToolStripMenuItem> commands = deviceFunction.SetFunctionMenu(orgItem);

                    foreach (ToolStripMenuItem item in commands)
                    {
                        // コマンドの場合
                        IFunction function = item.Tag as IFunction;
                        if (function != null)
                        {
                            switch (function.Type)
                            {
                                case FunctionTypes.Command:    // コマンド
                                case FunctionTypes.SaveMemo:    // 不具合履歴メモ保存
                                case FunctionTypes.LoadMemo:    // 不具合履歴メモ読込
                                    item.Click += new EventHandler(this.ToolStripMenuItemDeviceFunction_Click);
                                    break;
                            }
                        }
                    }

                    // orgItem is appended last, after the standard function items.
                    this.contextMenuStripDevice.Items.Add(orgItem);
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// contextMenuStripParameter_Opening メソッドは、タグ情報設定を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void contextMenuStripParameter_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                object tag = null;
                TreeNode node = SelectedNode;
                if (node != null)
                {
                    // The parameter node's parent has to resolve to an unlocked device; otherwise
                    // the Tag stays null and the menu is disabled.
                    IDevice device = FindDeviceFromTag(node.Parent.Tag);
                    if (device != null && !device.UserOperationLock)
                    {
                        tag = node.Tag;
                    }
                }
                // toolStripMenuItemParameterOpen_Click reads this Tag, so the menu state and the
                // click target come from the same check.
                contextMenuStripParameter.Tag = tag;
                if (tag == null)
                {
                    contextMenuStripParameter.Enabled = false;
                }
                else
                {
                    contextMenuStripParameter.Enabled = true;
                }
            }    
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// プロジェクトコレクションの作成画面制御
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void contextMenuStripProgramCollection_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                object tag = null;
                TreeNode node = SelectedNode;
                if (node != null)
                {
                    // Program collection nodes are expected directly under their device node,
                    // whose tag resolves the device.
                    IDevice device = FindDeviceFromTag(node.Parent.Tag);
                    if (device != null && !device.UserOperationLock)
                    {
                        tag = node.Tag;
                    }
                }
                contextMenuStripProgramCollection.Tag = tag;
                if (tag == null)
                {
                    contextMenuStripProgramCollection.Enabled = false;
                }
                else
                {
                    contextMenuStripProgramCollection.Enabled = true;
                }
            }    
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// contextMenuStripProgram_Opening メソッドは、タグ情報設定を行います。
        /// 個別プログラムの削除に関するオペレーションを制御
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void contextMenuStripProgram_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                object tag = null;
                TreeNode tagNode = null;

                TreeNode node = SelectedNode;
                if (node != null)
                {
                    // tag and tagNode are set only when the parent node resolves to an unlocked
                    // device.
                    IDevice device = FindDeviceFromTag(node.Parent.Tag);
                    if (device != null && !device.UserOperationLock)
                    {
                        tag = node.Tag;
                        tagNode = node.Parent;
                    }
                }
                contextMenuStripProgram.Tag = tag;
                if (tag == null)
                {
                    contextMenuStripProgram.Enabled = false;
                }
                else
                {
                    contextMenuStripProgram.Enabled = true;
                }

                //個別プログラムの削除に対するオペレーションを制御
                bool isProgramCollection = tagNode != null && tagNode.Tag is IProgramCollectionData;
                // The delete item is shown when the recorded parent node is tagged as a program
                // collection, and hidden otherwise.
                if (isProgramCollection)
                {
                    toolStripMenuItemProgramDelete.Visible = true;
                }
                else
                {
                    toolStripMenuItemProgramDelete.Visible = false;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// contextMenuStrip_Opening メソッドは、通信設定で設定したモニタ情報毎にタグ及びコンテキスト
        /// メニュー情報設定を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void contextMenuStripMonitorCollection_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                // A missing monitor manager is reported with the configuration-unavailable message
                // and leaves the item state unchanged.
                IMonitorManager monitorManager = MonitorManager;
                if (monitorManager == null)
                {
                    string message = Draviria.IntegrationUI.Properties.Messages.ConfigurationIsNotAvailable;
                    throw new InvalidOperationException(message);
                }
                // The manager decides whether another monitor may be added, and the New item
                // follows that decision each time the menu opens.
                if (monitorManager.IsAllowedToAddMonitor)
                {
                    toolStripMenuItemMonitorNew.Enabled = true;
                }
                else
                {
                    toolStripMenuItemMonitorNew.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// contextMenuStripMonitor_Opening メソッドは、タグ情報及びメニュー状態の設定を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void contextMenuStripMonitor_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                // A non-monitor selection leaves a null Tag, which both state queries below turn
                // into Disabled.
                IMonitor monitor = SelectedObject as IMonitor; 
                contextMenuStripMonitor.Tag = monitor;

                CommandStates settingsState = GetMonitorSettingsCommandState(monitor);
                toolStripMenuItemMonitorConfiguration.Enabled = settingsState == CommandStates.Enabled || settingsState == CommandStates.Checked;
                toolStripMenuItemMonitorConfiguration.Checked = settingsState == CommandStates.Checked;

                CommandStates deleteState = GetDeleteMonitorCommandState(monitor);
                toolStripMenuItemMonitorDelete.Enabled = deleteState == CommandStates.Enabled || deleteState == CommandStates.Checked;
                toolStripMenuItemMonitorDelete.Checked = deleteState == CommandStates.Checked;
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemConfigrationOpen_Click メソッドは、Configurationインスタンスを開きます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemConfigrationOpen_Click(object sender, EventArgs e)
        {
            try
            {
                OpenConfigurationWindow();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemConfigurationAddDevice_Click メソッドは、デバイス追加ウインドウを開きます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemConfigurationAddDevice_Click(object sender, EventArgs e)
        {
            try
            {
                OpenAddDeviceWindow();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemDeviceConnect_Click メソッドは、Deviceの接続を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemDeviceConnect_Click(object sender, EventArgs e)
        {
            try
            {
                // Reads the device stored when the menu opened rather than the current selection.
                IDevice device = contextMenuStripDevice.Tag as IDevice;
                if (device == null)
                {
                    return;
                }

                IConfiguration configuration = this.Configuration;
                if (configuration == null)
                {
                    string message = Draviria.IntegrationUI.Properties.Messages.ConfigurationIsNotAvailable;
                    throw new InvalidOperationException(message);
                }
                configuration.Connect(device);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemDeviceDisconnect_Click メソッドは、Deviceの接続解除を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemDeviceDisconnect_Click(object sender, EventArgs e)
        {
            try
            {
                IDevice device = contextMenuStripDevice.Tag as IDevice;
                if (device == null)
                {
                    return;
                }

                IConfiguration configuration = this.Configuration;
                if (configuration == null)
                {
                    string message = Draviria.IntegrationUI.Properties.Messages.ConfigurationIsNotAvailable;
                    throw new InvalidOperationException(message);
                }
                configuration.Disconnect(device);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemDeviceScan_Click メソッドは、Deviceのスキャンを行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemDeviceScan_Click(object sender, EventArgs e)
        {
            try
            {
                IDevice device = contextMenuStripDevice.Tag as IDevice;
                if (device == null)
                {
                    return;
                }

                // The scan dialog gets the device from the menu Tag, while the command-interface
                // path uses the current selection.
                DeviceScan dialog = new DeviceScan(this.Site, device, Configuration);
                dialog.ShowDialog();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemDeviceDelete_Click メソッドは、Deviceの削除を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemDeviceDelete_Click(object sender, EventArgs e)
        {
            try
            {
                IDevice device = contextMenuStripDevice.Tag as IDevice;
                if (device == null)
                {
                    return;
                }
                
                // Same deletion path as IConfigurationDeleteCommand.Execute, using the device
                // stored in the menu Tag.
                ConfigurationHelper helper = new ConfigurationHelper(Site);
                helper.DeleteDevice(device, this.TransactionDomain);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ToolStripMenuItemDeviceFunction_Click メソッドは、デバイスのコマンド実行を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void ToolStripMenuItemDeviceFunction_Click(object sender, EventArgs e)
        {
            try
            {
                // デバイスを取得
                IDevice device = contextMenuStripDevice.Tag as IDevice;
                // 選択された項目を取得
                IFunction command;
                // The clicked item carries its IFunction in Tag, set when
                // contextMenuStripDevice_Opening built the menu.
                ToolStripItem clickItem = sender as ToolStripItem;
                if (clickItem == null)
                {
                    command = null;
                }
                else
                {
                    command = clickItem.Tag as IFunction;
                }

                // 各コマンド実行の呼び出し
                if (device != null && command != null)
                {
                    // ExecuteFunction throws when the device container configuration is
                    // unavailable, and the catch below shows that error.
                    ExecuteFunction(device, command);
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemParameterOpen_Click メソッドは、パラメータを開きます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemParameterOpen_Click(object sender, EventArgs e)
        {
            try
            {
                // Handles both the parameter menu item and its shortcut on the device menu, which
                // share contextMenuStripParameter.Tag.
                OpenParameterWindow(contextMenuStripParameter.Tag as IParameterListData);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemProgramNew_Click メソッドは、プログラムの新規作成を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemProgramNew_Click(object sender, EventArgs e)
        {
            try
            {
                // The collection was stored in the menu Tag when it opened; AddNewProgram ignores
                // null.
                AddNewProgram(contextMenuStripProgramCollection.Tag as IProgramCollectionData);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemProgramOpen_Click メソッドは、プログラムを開きます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemProgramOpen_Click(object sender, EventArgs e)
        {
            try
            {
                // Shared by the program menu item and its device-menu shortcut through
                // contextMenuStripProgram.Tag.
                OpenProgramWindow(contextMenuStripProgram.Tag as IProgramData);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemProgramDelete_Click メソッドは、プログラムを削除します。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemProgramDelete_Click(object sender, EventArgs e)
        {
            try
            {
                DeleteProgram(contextMenuStripProgram.Tag as IProgramData);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemMonitorNew_Click メソッドは、通信設定で設定したモニタ情報の新規作成を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemMonitorNew_Click(object sender, EventArgs e)
        {
            try
            {
                // Passing null makes OpenMonitorSetting create a new monitor, then open its window
                // and select it.
                OpenMonitorSetting(null);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemMonitorOpen_Click メソッドは、モニタを開きます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemMonitorOpen_Click(object sender, EventArgs e)
        {
            try
            {
                // OpenMonitorWindow ignores a null Tag and activates an already open editor for
                // the same monitor.
                OpenMonitorWindow(contextMenuStripMonitor.Tag as IMonitor);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemMonitorConfiguration_Click メソッドは、モニタの設定変更を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemMonitorConfiguration_Click(object sender, EventArgs e)
        {
            try
            {
                IMonitor monitor = contextMenuStripMonitor.Tag as IMonitor;
                if (monitor == null)
                {
                    return;
                }
                OpenMonitorSetting(monitor);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemMonitorDelete_Click メソッドは、モニタの削除を行います。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">Opening イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemMonitorDelete_Click(object sender, EventArgs e)
        {
            try
            {
                DeleteMonitor(contextMenuStripMonitor.Tag as IMonitor);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// PropertyChanged メソッドは、プロジェクトデータ変更時に、呼び出されます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">PropertyChanged イベントのデータを格納する EventArgs</param>
        private void ProgramData_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            try
            {
                // Only display-name changes rebuild the tree; errors are traced without a message
                // box.
                if (e.PropertyName == "DisplayName")
                {
                    UpdateView();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
        }
        /// <summary>
        /// AddNewProgram メソッドは、プログラムを追加します。
        /// </summary>
        /// <param name="programCollectionData">プログラムコレクションデータ</param>
        private void AddNewProgram(IProgramCollectionData programCollectionData)
        {
            if (programCollectionData == null)
            {
                return;
            }

            // インストール済みプログラム設定情報を取得
            IDevice device = FindDeviceFromTag(FindDeviceFromProgramData(programCollectionData));
            // FindDeviceFromProgramData locates the device node above the collection in the tree,
            // so the collection has to be displayed already.
            ProgramConfigurationListItem programConfigurationListItem = null;
            if (device != null)
            {
                // The installed-program configuration for this device type names the assembly and
                // the interface type that new program data should use.
                ISyritiaConfigurationService configurationService = (ISyritiaConfigurationService)GetService(typeof(ISyritiaConfigurationService));
                programConfigurationListItem = ProgramConfigurationListItem.GetProgramConfiguration(configurationService, device.Information);
            }

            // インストール済みプログラム設定情報から、プログラムデータの型を取得する
            Type programDataInterfaceType = null;
            if (programConfigurationListItem != null)
            {
                // The assembly is loaded by simple name; when no configuration is found,
                // programDataInterfaceType stays null and is handed to the command as is.
                Assembly assembly = Assembly.Load(new AssemblyName() { Name = programConfigurationListItem.DomainObjectAssemblyName });
                if (assembly != null)
                {
                    programDataInterfaceType = assembly.GetType(programConfigurationListItem.DomainObjectInterfaceType);
                }
            }

            // 新規プログラム作成処理をコマンド化して実行する
            CreateNewProgramCommand command = new CreateNewProgramCommand(ObjectStore);
            // The command runs in the shared transaction domain, and the domain's recorded
            // transactions are cleared straight afterwards.
            command.ProgramCollectionData = programCollectionData;
            command.ProgramDataInterfaceType = programDataInterfaceType;
            ITransactionDomain transactionDomain = this.TransactionDomain;
            command.Execute(TransactionDomain);
            transactionDomain.ClearTransactions();

            // The rebuild shows the newly created program under its collection.
            UpdateView();
        }

        /// <summary>
        /// DeleteProgram メソッドは、プログラムを削除します。
        /// </summary>
        /// <param name="programData">プログラムデータ</param>
        private void DeleteProgram(IProgramData programData)
        {
            if (programData == null)
            {
                return;
            }

            // 対応するデバイスコンフィグレーションを取得
            IDeviceData deviceData = this.FindDeviceFromProgramData(programData);
            // Returns before any prompt when the program's device node cannot be found in the
            // tree.
            if (deviceData == null)
            {
                return;
            }

            // Msg_Del_Check is formatted with the program's display name as its single argument.
            string message = string.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Del_Check, programData.DisplayName);
            string project = CommonResources.GetApplicationName(Site);
            DialogResult result = MessageBox.Show(message, project, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
            if (result == DialogResult.OK)
            {
                // 追加されたプログラムウィンドウがあったら閉じておく
                CloseProgramWindow(programData);

                // 削除処理をコマンド化して実行する
                DeleteProgramCommand command = new DeleteProgramCommand(ObjectStore);
                // The program's editor window has already been closed above, before the command
                // removes the data.
                command.DeviceData = deviceData;
                command.DeleteProgramData = programData;
                ITransactionDomain transactionDomain = this.TransactionDomain;
                command.Execute(transactionDomain);
                transactionDomain.ClearTransactions();
            }
            // The tree is rebuilt even when the user cancels the deletion.
            UpdateView();
        }

        /// <summary>
        /// OpenMonitorSetting メソッドは、モニタ編集ダイアログを表示します。
        /// </summary>
        /// <param name="monitor">モニタ</param>
        /// <remarks>
        /// モニタ編集ダイアログの表示中にメインウィンドウ上の Close を押下しても両方閉じないけど、それはよしとする
        /// </remarks>
        public void OpenMonitorSetting(IMonitor monitor)
        {
            // Reading MonitorManager here makes sure its MonitorChanged subscription exists before
            // the dialog can add or change a monitor.
            IMonitorManager monitorManager = this.MonitorManager;
            MonitorSet settingForm = new MonitorSet(Site, monitor);
            settingForm.ShowDialog();
            // With null the dialog creates a monitor; when one was created, its window is opened
            // and it becomes the tree selection.
            if (monitor == null)
            {
                IMonitor newMonitor = settingForm.Monitor;
                if (newMonitor != null)
                {
                    this.OpenMonitorWindow(settingForm.Monitor);
                    this.SelectedObject = newMonitor;
                }
            }
            else
            {
                IUIFramework uiframework = this.UIFramework;
                if (uiframework != null)
                {
                    // The UI framework's selection is set to null and then back, so listeners see
                    // a fresh selection change for the edited monitor.
                    object obj = uiframework.SelectedObject;
                    uiframework.SelectedObject = null;
                    uiframework.SelectedObject = obj;
                }
            }
        }
        
        /// <summary>
        /// OpenMonitorDataFile メソッドは、データファイル指定のダイアログを表示します。
        /// </summary>
        /// <param name="monitor">モニタ</param>
        public void OpenMonitorDataFile(IMonitor monitor)
        {
            IMonitorManager monitorManager = this.MonitorManager;

            // The dialog is shown with the monitor file filter; any other result than OK leaves
            // the method without changes.
            this.PlotDataOpenFileDialog.Filter = Draviria.IntegrationUI.Properties.Strings.MonitorFileFilter;

            DialogResult result = this.PlotDataOpenFileDialog.ShowDialog();
            if (result == DialogResult.OK)
            {
                List<string[]> itemInfo;
                List<double[]> dataList;
                int itemCount;
                int interval;
                // GetImportParameter fills itemInfo, itemCount and interval from the file; false
                // means the file was rejected and a message has already been shown.
                bool fResult = this.GetImportParameter(this.PlotDataOpenFileDialog.FileName, out itemInfo, out dataList, out itemCount, out interval);
                if (fResult)
                {
                    bool fSetting = true;
                    // The command is built as a plot-graph monitor with the interval from the
                    // file; it is executed only if every item row passes the checks below.
                    CreateNewMonitorCommand command = new CreateNewMonitorCommand(ObjectStore, monitorManager);
                    command.Interval = interval;
                    command.MonitorType = Draviria.IntegrationDomain.MonitorTypes.PlotGraph;
                    for (int i = 0; i < itemCount; i++)
                    {
                        // itemInfo[i][0]    "Item" string  クリックんしたアイテムの行が何番目かを表す
                        // itemInfo[i][1]    "ItemDeviceName" string    Device Name
                        // itemInfo[i][2]    "ItemId" string Parameter Info Id
                        // itemInfo[i][3]    "ItemName" string    Parameter Info Name
                        // itemInfo[i][4]    "ItemRatio" string    Ratio
                        // itemInfo[i][5]    "ItemLowerRangeValue" string    Lower Range Value
                        // itemInfo[i][6]    "ItemUpperRangeValue" string    Upper Range Value
                        // itemInfo[i][7]    "ItemBackcolor" string    BackGround Color
                        // itemInfo[i][8]    "ItemOffset" string    Offset

                        if (itemInfo[i].Length < 6)
                        {
                            // An item row with fewer than six fields rejects the whole file.
                            fSetting = false;
                            break;
                        }

                        // The device is looked up by the name in field 1; an unknown device
                        // rejects the file.
                        IDevice device = Configuration.GetDeviceByName(itemInfo[i][1]);
                        if ( device == null)
                        {
                            fSetting = false;
                            break;
                        }


                        IParameterItemInfo parameterInfo = null;
                        // The parameter whose Id equals field 2 is searched among the observer's
                        // items for the device's system tag; no match rejects the file.
                        IProcessObserver observer = monitorManager.GetProcessObserver(this);            // モニタ観測用インタフェース

                        IDictionary<string, IParameterItemInfo> paramList = observer.GetItemList(device.SystemTag);
                        foreach (IParameterItemInfo info in paramList.Values)
                        {
                            if (info.Id == itemInfo[i][2])
                            {
                                parameterInfo = info;
                                break;
                            }
                        }
                        if (parameterInfo == null)
                        {
                            fSetting = false;
                            break;
                        }

                        // Field 3 becomes the scale unit and field 4 the scale, which has to be
                        // present and parse as a decimal; 1.0 is only the starting value before
                        // TryParse replaces it.
                        string scaleUnit = itemInfo[i][3];
                        decimal scale = 1.0m;
                        if (!string.IsNullOrEmpty(itemInfo[i][4]))
                        {
                            if (!decimal.TryParse(itemInfo[i][4], out scale))
                            {
                                fSetting = false;
                                break;
                            }
                        }
                        else
                        {
                            fSetting = false;
                            break;
                        }

                        decimal lower;
                        // The parameter's own lower bound is converted to decimal: a DateTime
                        // becomes its tick count, and a value that fails to parse becomes 0.
                        object value = parameterInfo.LowerRangeValue;
                        if (value is DateTime)
                        {
                            DateTime dt = (DateTime)value;
                            lower = (decimal)dt.Ticks;
                        }
                        else
                        {
                            try
                            {
                                lower = decimal.Parse(value.ToString());
                            }
                            catch
                            {
                                lower = 0;
                            }
                        }

                        // The upper bound is converted the same way as the lower bound.
                        decimal upper;
                        value = parameterInfo.UpperRangeValue;
                        if (value is DateTime)
                        {
                            DateTime dt = (DateTime)value;
                            upper = (decimal)dt.Ticks;
                        }
                        else
                        {
                            try
                            {
                                upper = decimal.Parse(value.ToString());
                            }
                            catch
                            {
                                upper = 0;
                            }
                        }

                        // Fields 5 and 6 override the range when they are not empty; a parse
                        // failure gives 0, because TryParse writes 0 on failure.
                        decimal lowerValue = lower;
                        if (!string.IsNullOrEmpty(itemInfo[i][5]))
                        {
                            decimal.TryParse(itemInfo[i][5], out lowerValue);
                        }

                        decimal upperValue = upper;
                        if (!string.IsNullOrEmpty(itemInfo[i][6]))
                        {
                            decimal.TryParse(itemInfo[i][6], out upperValue);
                        }

                        // An empty or inverted range falls back to the parameter's range. Example:
                        // parameter range 0 to 100 with file fields 50 and 20 gives 50 and 20, and
                        // since 20 is not above 50, the range reverts to 0 to 100.
                        if (upperValue <= lowerValue)
                        {
                            lowerValue = lower;
                            upperValue = upper;
                        }

                        List<System.Drawing.Color> defaultColor = new List<System.Drawing.Color>(MonitorItem.DefaultColors);
                        // The default colour is picked from MonitorItem.DefaultColors by item
                        // position, so the number of defaults limits how many items a file can
                        // hold.
                        Color p1ValueColor = defaultColor[i];
                        string[] changeCode = new string[] { this.Culture.TextInfo.ListSeparator };
                        // Field 7 can override the colour with four list-separator-delimited
                        // integers read as alpha, red, green and blue; a malformed value keeps the
                        // default.
                        string[] colorElements = itemInfo[i][7].Split(changeCode, StringSplitOptions.None);
                        if (colorElements.Length >= 4)
                        {
                            try
                            {
                                p1ValueColor = Color.FromArgb(int.Parse(colorElements[0]), int.Parse(colorElements[1]), int.Parse(colorElements[2]), int.Parse(colorElements[3]));
                            }
                            catch
                            {
                            }
                        }

                        // Field 8 gives the offset; a missing or unparsable value leaves 0.
                        decimal p1Offset = 0m;
                        if (!string.IsNullOrEmpty(itemInfo[i][8]))
                        {
                            decimal.TryParse(itemInfo[i][8], out p1Offset);
                        }

                        MonitorParameterInfo param = new MonitorParameterInfo(device, parameterInfo, scale, scaleUnit, lowerValue, upperValue, p1ValueColor, p1Offset);
                        command.Parameters.Add(param);
                    }

                    if (fSetting)
                    {
                        // The monitor is created in the shared transaction domain, then opened as
                        // a graph window loaded from the chosen file and selected in the tree.
                        ITransactionDomain transactionDomain = this.TransactionDomain;
                        command.Execute(transactionDomain);
                        transactionDomain.ClearTransactions();
                        IMonitor newMonitor = command.CreatedMonitor;
                        if (newMonitor != null)
                        {
                            OpenMonitorWindow(command.CreatedMonitor, this.PlotDataOpenFileDialog.FileName);
                            this.SelectedObject = newMonitor;
                        }
                    }
                    else
                    {
                        // A rejected file produces one warning titled with the file name, and no
                        // monitor is created.
                        MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.MonitorInfoError, Path.GetFileName(this.PlotDataOpenFileDialog.FileName), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }
        }

        public CultureInfo Culture
        {
            get
            {
                // The culture is captured from the current thread on first read and kept, so later
                // thread culture changes do not alter the list separator used for parsing.
                if (this.mCulture == null)
                {
                    this.mCulture = Thread.CurrentThread.CurrentCulture;
                }
                return mCulture;
            }
        }

        private CultureInfo mCulture;

        /// <summary>
        /// GetImportParameter メソッドは、指定されたファイルのファイル形式を確認し、読み込みます.
        /// </summary>
        /// <param name="filePath">読み込むファイルの完全パス。</param>
        /// <param name="itemInfo">モニタアイテム毎の情報</param>
        /// <param name="dataList">モニタアイテムの記録データ</param>
        /// <param name="itemCount">モニタアイテム数</param>
        /// <param name="interval">モニタサイクル</param>
        /// <returns></returns>
        private bool GetImportParameter(string filePath, out List<string[]> itemInfo, out List<double[]> dataList, out int itemCount, out int interval)
        {
            bool fResult = false;
            itemInfo = null;
            dataList = null;
            itemCount = 0;
            // Outputs start from their defaults, including an interval of 200, so a rejected file
            // still returns defined values.
            interval = 200;

            if (filePath == null || !File.Exists(filePath))
            {
                MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.FileNothing, Path.GetFileName(filePath), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return fResult;
            }

            TextFieldParser parser = new TextFieldParser(filePath, Encoding.Default);
            if (parser == null)
            {
                MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.FileNothing, Path.GetFileName(filePath), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return fResult;
            }

            parser.TrimWhiteSpace = false;
            parser.TextFieldType = FieldType.Delimited;
            // Fields are split on the culture's list separator, the same separator later used to
            // split colour values, so files have to be read under a culture with a matching
            // separator.
            parser.SetDelimiters(new string[] { this.Culture.TextInfo.ListSeparator });
            try
            {
                // The first record identifies the format; only FileVer20110 is accepted, and the
                // rest of the parser is handed to ReadMonitorDataFile2.
                string[] records = parser.ReadFields();
                if (records == null || records.Length <= 0)
                {
                    throw new System.ApplicationException(Draviria.IntegrationUI.Properties.Messages.MonitorInfoError);
                }
                switch (records[0])
                {
                    case "FileVer20110":
                        fResult = this.ReadMonitorDataFile2(parser, out itemInfo, out dataList, out itemCount, out interval);
                        break;
                    default:
                        throw new System.ApplicationException(Draviria.IntegrationUI.Properties.Messages.MonitorInfoError);
                }
            }
            catch (System.Exception ex)
            {
                // Any read or format error is shown as a warning and leaves fResult false, so the
                // caller builds no monitor.
                dataList = null;
                MessageBox.Show(ex.Message, Path.GetFileName(filePath), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            finally
            {
                // The parser is closed whether or not reading succeeded.
                parser.Close();
            }

            return fResult;
        }

        /// <summary>
        /// ReadMonitorDataFile2 メソッドは、プロットグラフ形式(20110)のファイルを読み込んで、
        /// モニタアイテム毎の情報とＸＹデータをリストとして返します。
        /// </summary>
        /// <param name="parser">テキストファイルを読み込むオブジェクト。</param>
        /// <param name="itemInfo">出力パラメータ。モニタアイテム毎の情報。</param>
        /// <param name="dataList">出力パラメータ。モニタアイテムの記録データ。</param>
        /// <param name="itemCount">出力パラメータ。モニタアイテム数。</param>
        /// <param name="interval">出力パラメータ。モニタサイクル。</param>
        /// <returns>書き出しの成功は真、失敗は偽。</returns>
        private bool ReadMonitorDataFile2(TextFieldParser parser, out List<string[]> itemInfo, out List<double[]> dataList, out int itemCount, out int interval)
        {
            // Header rows are read, keyed by field 0, until a Time1 row, and later rows are data
            // rows of X and Y pairs.
            itemCount = 0;
            interval = 200;
            dataList = new List<double[]>();
            int dataNum = 0;
            int row = 0;
            bool fInfo = false;
            itemInfo = new List<string[]>();
            IDictionary<int, string[]> newItem = new Dictionary<int, string[]>();

            while (!parser.EndOfData)
            {
                string[] records2 = parser.ReadFields();
                if (records2 == null || records2.Length < 1)
                {
                    throw new System.ApplicationException(Draviria.IntegrationUI.Properties.Messages.MonitorInfoError);
                }
                if (!fInfo)
                {
                    // 下記は、上位行のヘッダー情報部
                    if (records2.Length < 2)
                    {
                        // A header row needs a key and a value; a header row with a single field
                        // rejects the file.
                        throw new System.ApplicationException(Draviria.IntegrationUI.Properties.Messages.MonitorInfoError);
                    }
                    switch (records2[0])
                    {
                        case "Title":
                            break;
                        case "CycleTimeSetting":
                            // int.Parse throws on malformed numbers, which GetImportParameter
                            // catches and reports.
                            interval = int.Parse(records2[1]);
                            break;
                        case "DataRowCount":
                            dataNum = int.Parse(records2[1]);
                            break;
                        // Two arrays are allocated per item, X then Y, each sized by DataRowCount,
                        // so DataRowCount has to come first; otherwise the arrays have length 0.
                        // Example: DataRowCount 100 then MonitorItemCount 3 gives six arrays of
                        // 100 doubles.
                        case "MonitorItemCount":
                            itemCount = int.Parse(records2[1]);
                            for (int i = 0; i < itemCount; i++ )
                            {
                                // データ記録用のコレクションを作る。
                                // XYグラフのため、モニタアイテム一つにつき記録用コレクション２つ必要。一つはＸ値、一つはＹ値を扱う
                                dataList.Add(new double[dataNum]);
                                dataList.Add(new double[dataNum]);
                            }
                            break;
                        // Item rows are kept whole, including the Item key in field 0, so the
                        // other fields keep the positions used by OpenMonitorDataFile.
                        case "Item":
                            // モニタアイテム情報
                            itemInfo.Add(records2);
                            break;
                        // A Time1 row ends the header, and every row after it is treated as data.
                        case "Time1":
                            if (newItem.Count == 0)
                            {
                                fInfo = true;
                            }
                            else
                            {
                                string message = Draviria.IntegrationUI.Properties.Messages.MonitorInfoUnmatch;
                                foreach (int key in newItem.Keys)
                                {
                                    string[] items = newItem[key];
                                    message += "\n" + string.Format(Draviria.IntegrationUI.Properties.Messages.MonitorInfoUnmatchItem, key.ToString(), items[1], items[2], items[3], items[4]);
                                }
                                throw new System.ApplicationException(message);
                            }
                            break;
                        default:
                            break;
                    }
                    // Header rows with unknown keys, including Title, are skipped without error.
                    continue;
                }
                // 下記はモニタ記録データ部
                if ( records2.Length != itemCount * 2 )
                {
                    // A data row needs exactly two columns per item. Example: three items need six
                    // columns, and column c goes to dataList[c] at the current row.
                    throw new System.ApplicationException(Draviria.IntegrationUI.Properties.Messages.MonitorDataError);
                }
                if (dataList.Count < dataNum)
                {
                    for (int columnNum = 0; columnNum < records2.Length; columnNum++)
                    {
                        // Unparsable cells are stored as 0, because TryParse writes its out value
                        // even on failure.
                        double.TryParse(records2[columnNum], out dataList[columnNum][row]);
                    }
                    row++;
                }
            }
            // Returns true once the end of the file is reached; problems are reported by
            // exceptions instead of the return value.
            return true;
        }
        
        /// <summary>
        /// DeleteMonitor メソッドは、モニタを削除します。
        /// </summary>
        /// <param name="monitor">モニタ</param>
        private void DeleteMonitor(IMonitor monitor)
        {
            if (monitor == null)
            {
                return;
            }

            // The confirmation text names the monitor; cancelling leaves both the monitor and its
            // window untouched.
            string message = string.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Del_Check, monitor.DisplayName);
            string project = CommonResources.GetApplicationName(Site);
            DialogResult result = MessageBox.Show(message, project, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
            if (result == DialogResult.OK)
            {
                // 追加されたモニタウィンドウがあったら閉じておく
                CloseMonitorWindow(monitor);

                // 削除処理をコマンド化して実行する
                DeleteMonitorCommand command = new DeleteMonitorCommand(ObjectStore, this.mMonitorManager);
                command.DeleteMonitor = monitor;
                ITransactionDomain transactionDomain = this.TransactionDomain;
                command.Execute(transactionDomain);
                transactionDomain.ClearTransactions();
            }
        }

        /// <summary>
        /// IsMonitoringStart メソッドは、モニタのステータスを取得します。
        /// </summary>
        /// <param name="monitor">モニタ</param>
        /// <returns>モニタのステータス、false：停止中、true：モニタ中。</returns>
        private bool IsMonitoringStart(IMonitor monitor)
        {
            if (monitor == null)
            {
               return false;
            }

            IUIFramework uiframework = UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }

            // Returns the status of the first open MonitorList or MonitorGraph editor bound to
            // this monitor, or false when none is open; a missing UI framework throws to the
            // caller.
            bool fStatus = false;
            foreach (IEditorFrame info in uiframework.Editors)
            {
                Control control = info.Control;

                if (control is MonitorList)
                {
                    MonitorList list = control as MonitorList;
                    if (list.Monitor != monitor)
                    {
                        continue;
                    }
                    fStatus = list.MonitorStatus;
                    break;
                }
                else if (control is MonitorGraph)
                {
                    MonitorGraph graph = control as MonitorGraph;
                    if (graph.Monitor == monitor)
                    {
                        fStatus = graph.MonitorStatus;
                        break;
                    }
                }
            }
            return fStatus;
        }


        /// <summary>
        /// RemoveNeedlessNode メソッドは、存在しないノードを削除します。
        /// </summary>
        /// <param name="node">対象ノードコレクション。</param>
        protected void RemoveNeedlessNode(TreeNode node)
        {
            // Without a provider nothing is pruned, matching UpdateView, which then creates
            // nothing.
            if (mStructureProvider == null)
            {
                return;
            }
            List<TreeNode> deleteNodes = new List<TreeNode>();
            TreeNodeCollection nodes = (node == null) ? this.Nodes : node.Nodes;
            // At the top level the expected objects are the roots; below it, they are the
            // provider's children of the node's tag.
            IList targetChilren = (node == null) ? this.mRootObjects : mStructureProvider.GetChildren(node.Tag);

            foreach (TreeNode childNode in nodes)
            {
                object tag = childNode.Tag;
                bool isExist = false;

                foreach (object targetChild in targetChilren)
                {
                    // Channel objects get no nodes of their own; their children appear directly
                    // under the parent, so a node is also matched against each channel's children.
                    if (targetChild is IChannelData)
                    {
                        IList grandChilren = mStructureProvider.GetChildren(targetChild);
                        foreach (object grandChild in grandChilren)
                        {
                            // Matching uses reference equality, so an equal but distinct object
                            // counts as removed and its node is deleted.
                            if (tag == grandChild)
                            {
                                isExist = true;
                                break;
                            }
                        }
                    }
                    else
                    {
                        if (tag == targetChild)
                        {
                            isExist = true;
                            break;
                        }
                    }
                }

                // Nodes are collected first and removed afterwards, because removing them while
                // enumerating the same collection would disturb the enumeration.
                if (!isExist)
                {
                    deleteNodes.Add(childNode);
                }
            }

            foreach (TreeNode deleteNode in deleteNodes)
            {
                IDevice device = this.FindDeviceFromTag(deleteNode.Tag);
                if (device != null)
                {
                    device.PropertyChanged -= new EventHandler<PropertyChangedEventArgs>(Device_PropertyChanged);
                }
                // A removed device node's PropertyChanged handler is detached just before the node
                // leaves the tree.
                nodes.Remove(deleteNode);
            }

            // Recurses into the surviving nodes so stale nodes deeper in the tree are pruned too.
            foreach (TreeNode child in nodes)
            {
                this.RemoveNeedlessNode(child);
            }
        }

        /// <summary>
        /// CreateChildNodes メソッドは、parentValue 以下のノードを nodes 以下に作成します。
        /// </summary>
        /// <param name="nodes">親ノードコレクション。</param>
        /// <param name="parentValue">設定を取得する親ノード。</param>
        protected void CreateChildNodes(TreeNodeCollection nodes, object parentValue)
        {
            // Program data gets no child nodes at all.
            if (parentValue is IProgramData)
            {
                return;
            }

            IList children = mStructureProvider.GetChildren(parentValue);
            if (children != null)
            {
                // index counts the nodes created so far and is passed to CreateNode, and the node
                // just created is read back as nodes[index] to set its colour.
                int index = 0;
                List<IChannelData> channels = new List<IChannelData>();
                int count = children.Count;

                for (int i = 0; i < count; i++)
                {
                    object child = children[i];
                    // Channels are set aside here and their children are added last, flattened
                    // under this parent.
                    if (child is IChannelData)
                    {
                        channels.Add((IChannelData)child);
                    }
                    else if (child is IPersistPropertyData || child is IMonitorItemData)
                    {
                        // 表示しないもの
                    }
                    else if (child is IProgramData)
                    {
                        // プログラム可能なデバイスのみ表示する
                        IDevice device = this.FindDeviceFromTag(parentValue);
                        // Programs are listed only for programmable devices; a locked device's
                        // program and parameter nodes are drawn grey, otherwise black.
                        if (device != null && device.Programable)
                        {
                            CreateNode(nodes, child, index);
                            if (device.UserOperationLock)
                            {
                                nodes[index].ForeColor = Color.Gray;
                            }
                            else
                            {
                                nodes[index].ForeColor = Color.Black;
                            }
                            index++;
                        }
                    }
                    else if (child is IParameterListData)
                    {
                        IDevice device = this.FindDeviceFromTag(parentValue);
                        if (device != null)
                        {
                            CreateNode(nodes, child, index);
                            if (device != null && device.UserOperationLock)
                            {
                                nodes[index].ForeColor = Color.Gray;
                            }
                            else
                            {
                                nodes[index].ForeColor = Color.Black;
                            }
                            index++;
                        }
                    }
                    else
                    {
                        CreateNode(nodes, child, index);
                        index++;
                    }
                }

                // ユーザーテンプレートコレクションを作成
                IDeviceData deviceData = parentValue as IDeviceData;
                // The device's user-template collection follows its regular children.
                if (deviceData != null && deviceData.UserTemplateDataCollection != null)
                {
                    CreateNode(nodes, deviceData.UserTemplateDataCollection, index);
                    index++;
                }

                // ユーザーテンプレートを作成
                IUserTemplateStoreDataCollection userTemplateStoreDataCollection = parentValue as IUserTemplateStoreDataCollection;
                // A user-template collection lists its template items after any children from the
                // provider.
                if (userTemplateStoreDataCollection != null && userTemplateStoreDataCollection.Items != null)
                {
                    foreach (IUserTemplateStoreData userTemplateStoreData in userTemplateStoreDataCollection.Items)
                    {
                        CreateNode(nodes, userTemplateStoreData, index);
                        index++;
                    }
                }

                // デバイスを追加
                foreach (IChannelData deviceNode in channels)
                {
                    // Example: children A, channel C and B, with C holding D1 and D2, give the
                    // order A, B, the template collection when the parent is a device, then D1 and
                    // D2.
                    IList grandChildren = mStructureProvider.GetChildren(deviceNode);
                    int grandCount = grandChildren.Count;
                    for (int j = 0; j < grandCount; j++)
                    {
                        CreateNode(nodes, grandChildren[j], index);
                        index++;
                    }
                }
            }
        }

        /// <summary>
        /// GetConnectCommandState メソッドは、デバイス接続コマンドの状態を取得します。
        /// </summary>
        /// <param name="selectedDevice">選択デバイス。</param>
        /// <returns>選択デバイスコマンドの状態。</returns>
        protected CommandStates GetConnectCommandState(IDevice selectedDevice)
        {
            // Connect is enabled only for an unlocked device that is not already connecting.
            if (selectedDevice == null || selectedDevice.UserOperationLock)
            {
                return CommandStates.Disabled;
            }
            else if (selectedDevice.IsConnecting)
            {
                return CommandStates.Disabled;
            }
            else
            {
                return CommandStates.Enabled;
            }
        }

        /// <summary>
        /// GetDisconnectCommandState メソッドは、デバイス切断コマンドの状態を取得します。
        /// </summary>
        /// <param name="selectedDevice">選択デバイス。</param>
        /// <returns>選択デバイスコマンドの状態。</returns>
        protected CommandStates GetDisconnectCommandState(IDevice selectedDevice)
        {
            // Disconnect is enabled only for an unlocked device that is connecting, the reverse of
            // connect.
            if (selectedDevice == null || selectedDevice.UserOperationLock)
            {
                return CommandStates.Disabled;
            }
            else if (selectedDevice.IsConnecting)
            {
                return CommandStates.Enabled;
            }
            else
            {
                return CommandStates.Disabled;
            }
        }

        /// <summary>
        /// GetScanCommandState メソッドは、スキャンコマンドの状態を取得します。
        /// </summary>
        /// <param name="selectedDevice">選択デバイス。</param>
        /// <returns>選択デバイスコマンドの状態。</returns>
        protected CommandStates GetScanCommandState(IDevice selectedDevice)
        {
            IDeviceInformation deviceInformation;
            if (selectedDevice == null || selectedDevice.UserOperationLock)
            {
                deviceInformation = null;
            }
            else
            {
                deviceInformation = selectedDevice.Information;
            }

            // A null or locked device yields no information and therefore Disabled; otherwise only
            // the Controller and Indexer types enable scanning.
            if (deviceInformation == null)
            {
                return CommandStates.Disabled;
            }
            switch (deviceInformation.DeviceType)
            {
                case DeviceTypes.Controller:
                case DeviceTypes.Indexer:
                    return CommandStates.Enabled;
            }
            return CommandStates.Disabled;
        }

        /// <summary>
        /// GetDeleteDeviceCommandState メソッドは、デバイス削除コマンドの状態を取得します。
        /// </summary>
        /// <param name="selectedDevice">選択デバイス。</param>
        /// <returns>選択デバイスコマンドの状態。</returns>
        protected CommandStates GetDeleteDeviceCommandState(IDevice selectedDevice)
        {
            if (selectedDevice == null || selectedDevice.UserOperationLock)
            {
                return CommandStates.Disabled;
            }
            else
            {
                return CommandStates.Enabled;
            }
        }

        /// <summary>
        /// GetDeleteMonitorCommandState メソッドは、モニタ削除コマンドの状態を取得します。
        /// </summary>
        /// <param name="monitor">モニタ。</param>
        /// <returns>モニタコマンドの状態。</returns>
        protected CommandStates GetDeleteMonitorCommandState(IMonitor monitor)
        {
            // Disabled for null or while an open editor reports the monitor as running.
            if (monitor == null)
            {
                return CommandStates.Disabled;
            }
            else if (IsMonitoringStart(monitor))
            {
                return CommandStates.Disabled;      // モニタリング中
            }

            return CommandStates.Enabled;
        }

        /// <summary>
        /// GetMonitorSettingsCommandState メソッドは、モニタ設定変更コマンドの状態を取得します。
        /// </summary>
        /// <param name="monitor">モニタ。</param>
        /// <returns>モニタコマンドの状態。</returns>
        protected CommandStates GetMonitorSettingsCommandState(IMonitor monitor)
        {
            if (monitor == null)
            {
                return CommandStates.Disabled;
            }
            else if (IsMonitoringStart(monitor))
            {
                return CommandStates.Disabled;      // モニタリング中
            }

            return CommandStates.Enabled;
        }

        /// <summary>
        /// ExecuteFunction メソッドは、各コマンドを実行します。
        /// </summary>
        /// <param name="device">デバイス。</param>
        /// <param name="function">コマンド。</param>
        protected void ExecuteFunction(IDevice device, IFunction function)
        {
            // The arguments are checked before the service lookup; the function then runs through
            // the device container configuration, keyed by the device's SystemTag and passed its
            // display name.
            if (device == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.DeviceIsNotSpecified;
                throw new ArgumentException(message);
            }
            if (function == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.FunctionIsNotSpecified;
                throw new ArgumentException(message);
            }

            IDeviceContainerConfiguration dcConfig = DeviceContainerConfiguration;
            if (dcConfig == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.DeviceContainerConfigurationIsNotAvailable;
                throw new InvalidOperationException(message);
            }

            dcConfig.ExecuteFunction(device.SystemTag, function, device.DisplayName);
        }

        /// <summary>
        /// FindTreeNodeFromTag メソッドは、ツリーの制御内容からタグ設定を元に
        /// TreeNode を検索する
        /// </summary>
        /// <param name="nodes">ツリーのノード内容。</param>
        /// <param name="tag">設定データ内容</param>
        /// <returns>一致したノード情報</returns>
        protected TreeNode FindTreeNodeFromTag(TreeNodeCollection nodes, object tag)
        {
            // Depth-first and pre-order: a node is tested before its children, and the first match
            // in tree order wins; tags are compared by reference.
            TreeNode result = null;
            foreach (TreeNode child in nodes)
            {
                if (child.Tag == tag)
                {
                    result = child;
                }
                else
                {
                    result = FindTreeNodeFromTag(child.Nodes, tag);
                }

                if (result != null)
                {
                    break;
                }
            }
            return result;
        }

        /// <summary>
        /// スレーブデバイスがツリーノードのタグについているかどうかを判定する
        /// </summary>
        /// <param name="tag"></param>
        /// <returns></returns>
        protected IDevice FindDeviceFromTag(object tag)
        {
            // Only device data can map to a device; other tags return null without touching the
            // configuration.
            if (!(tag is IDeviceData))
            {
                return null;
            }

            IConfiguration configuration = this.Configuration;
            if (configuration == null)
            {
                return null;
            }

            IDevice findDevice = null;
            // Searches each top-level communication device and, recursively, the devices on its
            // channels.
            foreach (IDevice device in configuration.Communications)
            {
                findDevice = FindDeviceFromTag(device, tag);
                if (findDevice != null)
                {
                    break;
                }
            }
            return findDevice;
        }

        /// <summary>
        /// スレーブデバイスがツリーノードのタグについているかどうかを判定する
        /// </summary>
        /// <param name="device"></param>
        /// <param name="tag"></param>
        /// <returns></returns>
        protected IDevice FindDeviceFromTag(IDevice device, object tag)
        {
            IDevice findDevice;
            // Recursion walks channels and their devices depth-first and stops at the first device
            // whose DeviceData is the tag.
            if (device.DeviceData == tag)
            {
                findDevice = device;
            }
            else
            {
                findDevice = null;
                foreach (IChannel channel in device.Channels)
                {
                    foreach (IDevice subDevice in channel.Devices)
                    {
                        findDevice = FindDeviceFromTag(subDevice, tag);
                        if (findDevice != null)
                        {
                            break;
                        }
                    }
                    if (findDevice != null)
                    {
                       break;
                    }
                }
            }
            return findDevice;
        }

        /// <summary>
        /// ProgramData からデバイスを探します
        /// </summary>
        /// <param name="programData"></param>
        /// プログラムデータ、またはプログラムコレクションデータが指定された場合にデバイスデータを返します。
        protected IDeviceData FindDeviceFromProgramData(object programData)
        {
            // Accepts program or program-collection data and climbs at most two levels from its
            // node to a device node, so the node has to be in the tree already.
            if (!(programData is IProgramData)
                && !(programData is IProgramCollectionData))
            {
                return null;
            }
            TreeNode deviceNode = FindTreeNodeFromTag(this.Nodes, programData);
            if (deviceNode != null)
            {
                deviceNode = deviceNode.Parent;
            }

            // Example: a program under a collection under a device; the first parent is the
            // collection, which is not device data, so one more step reaches the device.
            if (deviceNode != null && !(deviceNode.Tag is IDeviceData))
            {
                deviceNode = deviceNode.Parent;
            }
            IDeviceData deviceData;
            if (deviceNode == null)
            {
                deviceData = null;
            }
            else
            {
                // A node that is still not device data after the climb gives null.
                deviceData = deviceNode.Tag as IDeviceData;
            }
            return deviceData;
        }

        /// <summary>
        /// モニタがツリーノードのタグについているかどうかを判定する
        /// </summary>
        /// <param name="tag"></param>
        /// <returns></returns>
        protected IMonitor FindMonitorFromTag(object tag)
        {
            // Reading MonitorManager here also makes sure its MonitorChanged subscription exists.
            IMonitorManager monitorManager = MonitorManager;
            if (monitorManager == null)
            {
                return null;
            }

            IMonitorData monitorData = tag as IMonitorData;
            if (monitorData == null)
            {
                return null;
            }

            IMonitor findMonitor = null;
            // Monitors are matched by reference to their MonitorData, and the first match is
            // returned.
            foreach (IMonitor monitor in monitorManager.Monitors)
            {
                if (monitor.MonitorData == monitorData)
                {
                    findMonitor = monitor;
                    break;
                }
            }
            return findMonitor;
        }

        /// <summary>
        /// オンライン状態を更新する
        /// </summary>
        /// <param name="device"></param>
        private void UpdateOnlineStatus(IDevice device)
        {
            if (device == null)
            {
                return;
            }
            TreeNode node = this.FindTreeNodeFromTag(this.Nodes, device.DeviceData);
            if (node == null)
            {
                return;
            }

            FontStyle fontStyle;

            // Bold marks a device that is connecting or connected; regular marks the rest.
            if (device.IsConnecting || device.IsConnected)
            {
                fontStyle = FontStyle.Bold;
            }
            else
            {
                fontStyle = FontStyle.Regular;
            }
            Font currentFont = node.NodeFont;
            if (currentFont == null)
            {
                currentFont = this.Font;
            }
            if (currentFont != null)
            {
                // A new Font is built from the node's font or, if it has none, the tree's font,
                // with only the style changed.
                Font newFont = new Font(currentFont, fontStyle);
                node.NodeFont = newFont;

                // 強制再描画
                node.Text = node.Text;
            }
        }

        /// <summary>
        /// デバイス状態を更新する
        /// </summary>
        /// <param name="device"></param>
        private void UpdateDeviceStatus(IDevice device)
        {
            if (device == null)
            {
                return;
            }

            TreeNode node = this.FindTreeNodeFromTag(this.Nodes, device.DeviceData);
            if (node == null)
            {
                return;
            }

            string imageKey;
            // Error and warning override the icon; other statuses fall back to the device
            // information's DeviceKey, or an empty key when there is no information.
            switch (device.Status)
            {
                case DeviceStatusTypes.Error:
                    imageKey = ImageKeyError;
                    break;
                case DeviceStatusTypes.Warning:
                    imageKey = ImageKeyWarning;
                    break;
                default:
                    IDeviceInformation deviceInfomation = device.Information;
                    if (deviceInfomation == null)
                    {
                        imageKey = string.Empty;
                    }
                    else
                    {
                        imageKey = deviceInfomation.DeviceKey;
                    }
                    break;
            }
            // The same key is set for the selected state, so the icon does not change when the
            // node is selected.
            node.ImageKey = imageKey;
            node.SelectedImageKey = imageKey;
        }

        /// <summary>
        /// モニタ状態を更新する
        /// </summary>
        /// <param name="monitor"></param>
        /// <param name="monitorStatus"></param>
        private void UpdateMonitorStatus(IMonitor monitor, bool monitorStatus)
        {
            if (monitor == null)
            {
                return;
            }
            TreeNode node = this.FindTreeNodeFromTag(this.Nodes, monitor.MonitorData);
            if (node == null)
            {
                return;
            }

            FontStyle fontStyle;

            // Same font scheme as the online status: bold while the monitor runs in an editor.
            if (monitorStatus)
            {
                fontStyle = FontStyle.Bold;
            }
            else
            {
                fontStyle = FontStyle.Regular;
            }
            Font currentFont = node.NodeFont;
            if (currentFont == null)
            {
                currentFont = this.Font;
            }
            if (currentFont != null)
            {
                Font newFont = new Font(currentFont, fontStyle);
                node.NodeFont = newFont;

                // 強制再描画
                node.Text = node.Text;
            }
        }

        /// <summary>
        /// Configuration エディタウインドウを開く
        /// </summary>
        protected void OpenConfigurationWindow()
        {
            IUIFramework uiframework = UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }

            // Only one configuration editor is kept; an existing frame is activated, otherwise a
            // new one is opened.
            IEditorFrame targetInfo = null;
            foreach (IEditorFrame info in uiframework.Editors)
            {
                if (info.Control is ConfigurationWindow)
                {
                    targetInfo = info;
                    break;
                }
            }
            if (targetInfo == null)
            {
                ConfigurationWindow window = new ConfigurationWindow();
                targetInfo = uiframework.OpenEditorWindow(Draviria.Integration.IntegrationCommon.EnumEditorFrame.Configuration.ToString(), window);
                // The frame is assigned to the window before EndInit is called on it, and the
                // other Open methods keep the same order.
                window.EditorFrame = targetInfo;
                targetInfo.EndInit();
            }
            else
            {
                targetInfo.Activate();
            }
        }

        /// <summary>
        /// Same single-instance pattern for the add-device editor, keyed by the control type.
        /// </summary>
        private void OpenAddDeviceWindow()
        {
            IUIFramework uiframework = UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }

            IEditorFrame targetInfo = null;
            foreach (IEditorFrame info in uiframework.Editors)
            {
                if (info.Control is DeviceAddingWindow)
                {
                    targetInfo = info;
                    break;
                }
            }
            if (targetInfo == null)
            {
                DeviceAddingWindow window = new DeviceAddingWindow();
                targetInfo = uiframework.OpenEditorWindow(Draviria.Integration.IntegrationCommon.EnumEditorFrame.AddDevice.ToString(), window);
                window.EditorFrame = targetInfo;
                targetInfo.EndInit();
            }
            else
            {
                targetInfo.Activate();
            }
        }


        /// <summary>
        /// Device編集中に, マウスダブルクリックでDevice監視エディタウインドウを開く
        /// </summary>
        /// <param name="deviceData"></param>
        private void OpenDeviceViewWindow(IDeviceData deviceData)
        {
            IDevice device = FindDeviceFromTag(deviceData);
            // Only Driver and Indexer devices get a device view; other types and unresolved data
            // return quietly.
            if (device == null || device.Information.DeviceType != DeviceTypes.Driver && device.Information.DeviceType != DeviceTypes.Indexer)
            {
                return;
            }

            IUIFramework uiframework = UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }

            IEditorFrame targetInfo = null;

            string documentType = string.Empty;

            foreach (IEditorFrame info in uiframework.Editors)
            {
                // デバイス毎に識別子を変えてモニタ画面を表示する
                documentType = Draviria.Integration.IntegrationCommon.EnumEditorFrame.DeviceView.ToString() + '#' + device.DisplayName;
                // Device views are told apart by document type plus '#' and the device display
                // name. Example: a device named Axis1 gets DeviceView#Axis1, so each name keeps
                // one view.
                if (info.Control is DeviceViewWindow &&
                    info.DocumentType == documentType)
                {
                    targetInfo = info;
                    break;
                }
            }
            if (targetInfo == null)
            {
                DeviceViewWindow window = new DeviceViewWindow(device);
                documentType = Draviria.Integration.IntegrationCommon.EnumEditorFrame.DeviceView.ToString() + '#' + device.DisplayName;
                targetInfo = uiframework.OpenEditorWindow(documentType, window);
                window.EditorFrame = targetInfo;
                targetInfo.EndInit();
            }
            else
            {
                targetInfo.Activate();
            }
        }

        /// <summary>
        /// パラメータエディタウインドウを開く
        /// </summary>
        /// <param name="parameterData"></param>
        private void OpenParameterWindow(IParameterListData parameterData)
        {
            // deviceNode is the node tagged with the parameter data, and parameterNode is its
            // parent, whose tag resolves the device.
            TreeNode deviceNode = this.FindTreeNodeFromTag(this.Nodes, parameterData);
            TreeNode parameterNode = (deviceNode == null) ? null : deviceNode.Parent;
            object parameterNodeTag = (parameterNode == null) ? null : parameterNode.Tag;
            IDevice device = FindDeviceFromTag(parameterNodeTag);
            if (device == null)
            {
                return;
            }

            IUIFramework uiframework = UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }

            IEditorFrame targetInfo = null;
            foreach (IEditorFrame frameInfo in uiframework.Editors)
            {
                // One parameter editor per device: an existing ParameterSet bound to the same
                // device is reused.
                ParameterSet parameterEditor = frameInfo.Control as ParameterSet;
                IDevice editorDevice = (parameterEditor == null) ? null : parameterEditor.Device;
                if (editorDevice == device)
                {
                    targetInfo = frameInfo;
                    break;
                }
            }
            if (targetInfo == null)
            {
                ParameterSet parameterEditor = new ParameterSet(device);
                string documentType = Draviria.Integration.IntegrationCommon.EnumEditorFrame.ParameterSet.ToString() + '#' + device.DisplayName;
                targetInfo = uiframework.OpenEditorWindow(documentType, parameterEditor);
                parameterEditor.EditorFrame = targetInfo;
                targetInfo.EndInit();
            }
            else
            {
                targetInfo.Activate();
            }
        }

        /// <summary>
        /// データ作成エディタウインドウを開く
        /// </summary>
        /// <param name="programData"></param>
        private void OpenProgramWindow(IProgramData programData)
        {
            if (programData == null)
            {
                return;
            }

            // The program's device comes from the tree, so the program node has to be displayed.
            IDeviceData deviceData = this.FindDeviceFromProgramData(programData);
            IDevice device = (deviceData == null) ? null : FindDeviceFromTag(deviceData);
            if (device == null)
            {
                return;
            }
            
            IUIFramework uiframework = this.UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }

            IEditorFrame targetInfo = null;
            // Open editors are matched by their ProgramData reference.
            foreach (IEditorFrame info in uiframework.Editors)
            {
                IProgramEditorControl editor = info.Control as IProgramEditorControl;
                IProgramData editorData = (editor == null) ? null : editor.ProgramData;
                if (editorData == programData)
                {
                    targetInfo = info;
                    break;
                }
            }

            if (targetInfo == null)
            {
                // 各デバイス用のプログラムエディタを取得する
                ISyritiaConfigurationService configurationService = (ISyritiaConfigurationService)this.GetService(typeof(ISyritiaConfigurationService));
                // The editor control type comes from the installed-program configuration for the
                // device; a missing configuration returns quietly.
                ProgramConfigurationListItem programConfiguration = ProgramConfigurationListItem.GetProgramConfiguration(configurationService, device.Information);
                if (programConfiguration == null)
                {
                    return;
                }

                Control control = null;
                Assembly assembly;
                // The assembly is loaded by name and the control created by type name through
                // reflection; a type that is not a Control gives null, and no window opens.
                assembly = Assembly.Load(new AssemblyName() { Name = programConfiguration.ControlAssemblyName });
                control = (assembly == null) ? null : assembly.CreateInstance(programConfiguration.ControlType) as Control;
                if (control != null)
                {
                    IProgramEditorControl programEditorControl = control as IProgramEditorControl;

                    if (programEditorControl != null)
                    {
                        // Device is set before CheckSupport is read; an unsupported device shows a
                        // message and opens nothing.
                        programEditorControl.Device = device;
                        if (!programEditorControl.CheckSupport)
                        {
                            MessageBox.Show(Draviria.IntegrationUI.Properties.Strings.ProgramNotSupported, Draviria.IntegrationUI.Properties.Strings.DataTitle);
                            return;
                        }
                    }

                    string documentType = Draviria.Integration.IntegrationCommon.EnumEditorFrame.ProgramEditor.ToString() + '#' + device.DisplayName;
                    targetInfo = uiframework.OpenEditorWindow(documentType, control);

                    if (programEditorControl != null)
                    {
                        // ProgramData and EditorFrame are assigned after the frame has been opened
                        // and before EndInit.
                        programEditorControl.ProgramData = programData;
                        programEditorControl.EditorFrame = targetInfo;
                    }

                    targetInfo.EndInit();
                    return;
                }
            }
            else
            {
                targetInfo.Activate();
            }
        }

        /// <summary>
        /// プログラムエディタウインドウを閉じる
        /// </summary>
        /// <param name="programData"></param>
        private void CloseProgramWindow(IProgramData programData)
        {
            if (programData == null)
            {
                return;
            }

            IUIFramework uiframework = this.UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }
            // Closes the first editor bound to this program data and leaves the others open.
            foreach (IEditorFrame info in uiframework.Editors)
            {
                IProgramEditorControl editor = info.Control as IProgramEditorControl;
                IProgramData editorData = (editor == null) ? null : editor.ProgramData;
                if (editorData == programData)
                {
                    info.Close();
                    break;
                }
            }
        }

        /// <summary>
        /// モニタエディタウインドウを開く
        /// </summary>
        /// <param name="monitor"></param>
        protected void OpenMonitorWindow(IMonitor monitor)
        {
            OpenMonitorWindow(monitor, null);
        }

        /// <summary>
        /// モニタエディタウインドウを開く
        /// </summary>
        /// <param name="monitor"></param>
        /// <param name="fileName"></param>
        protected void OpenMonitorWindow(IMonitor monitor, string fileName)
        {
            // A null monitor is ignored; an existing list or graph editor for the monitor is
            // activated instead of opening another one.
            if (monitor == null)
            {
                return;
            }

            IUIFramework uiframework = UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }

            IEditorFrame targetInfo = null;
            foreach (IEditorFrame info in uiframework.Editors)
            {
                Control control = info.Control;
                IMonitor editMonitor;
                if (control is MonitorList)
                {
                    editMonitor = ((MonitorList)control).Monitor;
                }
                else if (control is MonitorGraph)
                {
                    editMonitor = ((MonitorGraph)control).Monitor;
                }
                else
                {
                    editMonitor = null;
                }
                if (editMonitor == monitor)
                {
                    targetInfo = info;
                    break;
                }
            }

            string documentType = string.Empty;
            if (targetInfo == null)
            {
                Control control;
                documentType = string.Empty;
                // PlotGraph monitors open a MonitorGraph, optionally loading from fileName; every
                // other type opens a MonitorList.
                switch (monitor.MonitorType)
                {
                    case MonitorTypes.PlotGraph:
                        // Remove-then-add keeps one MonitorChanged subscription, through which
                        // running-status changes reach the node fonts.
                        control = new MonitorGraph(monitor, fileName);
                        ((MonitorGraph)control).MonitorChanged -= new EventHandler(MonitorEditor_MonitorChanged);
                        ((MonitorGraph)control).MonitorChanged += new EventHandler(MonitorEditor_MonitorChanged);
                        // The document type uses the first item's device name, so the monitor
                        // needs at least one item.
                        documentType = Draviria.Integration.IntegrationCommon.EnumEditorFrame.MonitorGraph.ToString() + '#' + monitor.Items[0].DeviceName;
                        targetInfo = uiframework.OpenEditorWindow(documentType, control);
                        break;
                    case MonitorTypes.List:
                    default:
                        control = new MonitorList(monitor);
                        ((MonitorList)control).MonitorChanged -= new EventHandler(MonitorEditor_MonitorChanged);
                        ((MonitorList)control).MonitorChanged += new EventHandler(MonitorEditor_MonitorChanged);
                        documentType = Draviria.Integration.IntegrationCommon.EnumEditorFrame.MonitorList.ToString() + '#' + monitor.Items[0].DeviceName;
                        targetInfo = uiframework.OpenEditorWindow(documentType, control);
                        break;
                }
                // EditorFrame is set only when the control implements IEditorControl, and EndInit
                // follows in either case.
                IEditorControl editor = control as IEditorControl;
                if (editor != null)
                {
                    editor.EditorFrame = targetInfo;
                }
                targetInfo.EndInit();
            }
            else
            {
                targetInfo.Activate();
            }
        }

        /// <summary>
        /// モニタエディタウインドウを閉じる
        /// </summary>
        /// <param name="monitor"></param>
        private void CloseMonitorWindow(IMonitor monitor)
        {
            if (monitor == null)
            {
                return;
            }

            IUIFramework uiframework = UIFramework;
            if (uiframework == null)
            {
                string message = Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable;
                throw new InvalidOperationException(message);
            }
            // Closes the first list or graph editor bound to the monitor.
            foreach (IEditorFrame info in uiframework.Editors)
            {
                Control control = info.Control;
                IMonitor editorMonitor;
                if (control is MonitorList)
                {
                    editorMonitor = ((MonitorList)control).Monitor;
                }
                else if (control is MonitorGraph)
                {
                    editorMonitor = ((MonitorGraph)control).Monitor;
                }
                else
                {
                    editorMonitor = null;
                }
                if (editorMonitor == monitor)
                {
                    info.Close();
                    break;
                }
            }
        }

        /// <summary>
        /// OnLoad メソッドは、イベント LoadEvent に対し値を渡します。
        /// </summary>
        protected void OnLoad()
        {
            // The delegate is copied to a local before the null check, so an unsubscribe between
            // the check and the call cannot leave it null.
            EventHandler e = LoadEvent;
            if (e != null)
            {
                e(this, new EventArgs());
            }
        }

        /// <summary>
        /// OnSelectedObjectChanged メソッドは、イベント SelectedObjectChangedEvent に対し値を渡します。
        /// </summary>
        /// <param name="node">オブジェクトが保存されている TreeNode。</param>
        protected void OnSelectedObjectChanged(TreeNode node)
        {
            object selectedObject;
            bool isSelectedNode;
            bool isCheckedNode;
            // Root nodes and an empty selection also clear the UI framework's selected object and
            // report null to listeners.
            if (node == null || this.Nodes.Contains(node))
            {
                selectedObject = null;
                isSelectedNode = false;
                isCheckedNode = false;
                IUIFramework uiframework = UIFramework;
                if (uiframework != null)
                {
                    uiframework.SelectedObject = null;
                }
            }
            else
            {
                selectedObject = node.Tag;
                isSelectedNode = node.IsSelected;
                isCheckedNode = node.Checked;
            }

            EventHandler<StructureViewEventArgs> e = SelectedObjectChangedEvent;
            if (e != null)
            {
                StructureViewEventArgs args = new StructureViewEventArgs(selectedObject, isSelectedNode, isCheckedNode);
                e(this, args);
            }
        }

        /// <summary>
        /// OnObjectChecked メソッドは、イベント ObjectCheckedEvent に対し値を渡します。
        /// </summary>
        /// <param name="node">オブジェクトが保存されている TreeNode。</param>
        protected void OnObjectChecked(TreeNode node)
        {
            // Reports the raw tag, without mapping it to a live device or monitor.
            EventHandler<StructureViewEventArgs> e = ObjectCheckedEvent;
            if (e != null)
            {
                StructureViewEventArgs args = new StructureViewEventArgs(node.Tag, node.IsSelected, node.Checked);
                e(this, args);
            }
        }
        #endregion

        #region Designer で生成したコード

        /// <summary>
        /// Designer のサポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProjectTreeView));
            this.contextMenuStripMonitorCollection = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemMonitorNew = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripDevice = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemParameterOpen2 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemProgramOpen2 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItemDeviceConnect = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemDeviceDisconnect = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItemDeviceScan = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemDeviceDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.contextMenuStripMonitor = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemMonitorOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemMonitorConfiguration = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemMonitorDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripConfiguration = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemConfigurationOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemConfigurationAddDevice = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripParameter = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemParameterOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripProgram = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemProgramOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemProgramDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripProgramCollection = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemProgramNew = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripUserTemplateCollection = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemUserTemplateCollectionNew = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemUserTemplateCollectionImport = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripUserTemplate = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemUserTemplateOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemUserTemplateDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.PlotDataOpenFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.contextMenuStripMonitorCollection.SuspendLayout();
            this.contextMenuStripDevice.SuspendLayout();
            this.contextMenuStripMonitor.SuspendLayout();
            this.contextMenuStripConfiguration.SuspendLayout();
            this.contextMenuStripParameter.SuspendLayout();
            this.contextMenuStripProgram.SuspendLayout();
            this.contextMenuStripProgramCollection.SuspendLayout();
            this.contextMenuStripUserTemplateCollection.SuspendLayout();
            this.contextMenuStripUserTemplate.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuStripMonitorCollection
            // 
            this.contextMenuStripMonitorCollection.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemMonitorNew});
            this.contextMenuStripMonitorCollection.Name = "contextMenuStripMonitorCollection";
            resources.ApplyResources(this.contextMenuStripMonitorCollection, "contextMenuStripMonitorCollection");
            this.contextMenuStripMonitorCollection.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripMonitorCollection_Opening);
            // 
            // toolStripMenuItemMonitorNew
            // 
            this.toolStripMenuItemMonitorNew.Name = "toolStripMenuItemMonitorNew";
            resources.ApplyResources(this.toolStripMenuItemMonitorNew, "toolStripMenuItemMonitorNew");
            // 
            // contextMenuStripDevice
            // 
            this.contextMenuStripDevice.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemParameterOpen2,
            this.toolStripMenuItemProgramOpen2,
            this.toolStripSeparator3,
            this.toolStripMenuItemDeviceConnect,
            this.toolStripMenuItemDeviceDisconnect,
            this.toolStripSeparator1,
            this.toolStripMenuItemDeviceScan,
            this.toolStripMenuItemDeviceDelete,
            this.toolStripSeparator2});
            this.contextMenuStripDevice.Name = "contextMenuStripDevice";
            resources.ApplyResources(this.contextMenuStripDevice, "contextMenuStripDevice");
            this.contextMenuStripDevice.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripDevice_Opening);
            // 
            // toolStripMenuItemParameterOpen2
            // 
            this.toolStripMenuItemParameterOpen2.Name = "toolStripMenuItemParameterOpen2";
            resources.ApplyResources(this.toolStripMenuItemParameterOpen2, "toolStripMenuItemParameterOpen2");
            // 
            // toolStripMenuItemProgramOpen2
            // 
            this.toolStripMenuItemProgramOpen2.Name = "toolStripMenuItemProgramOpen2";
            resources.ApplyResources(this.toolStripMenuItemProgramOpen2, "toolStripMenuItemProgramOpen2");
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // toolStripMenuItemDeviceConnect
            // 
            this.toolStripMenuItemDeviceConnect.Name = "toolStripMenuItemDeviceConnect";
            resources.ApplyResources(this.toolStripMenuItemDeviceConnect, "toolStripMenuItemDeviceConnect");
            // 
            // toolStripMenuItemDeviceDisconnect
            // 
            this.toolStripMenuItemDeviceDisconnect.Name = "toolStripMenuItemDeviceDisconnect";
            resources.ApplyResources(this.toolStripMenuItemDeviceDisconnect, "toolStripMenuItemDeviceDisconnect");
            //
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // toolStripMenuItemDeviceScan
            // 
            this.toolStripMenuItemDeviceScan.Name = "toolStripMenuItemDeviceScan";
            resources.ApplyResources(this.toolStripMenuItemDeviceScan, "toolStripMenuItemDeviceScan");
            // 
            // toolStripMenuItemDeviceDelete
            // 
            this.toolStripMenuItemDeviceDelete.Name = "toolStripMenuItemDeviceDelete";
            resources.ApplyResources(this.toolStripMenuItemDeviceDelete, "toolStripMenuItemDeviceDelete");
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // contextMenuStripMonitor
            // 
            this.contextMenuStripMonitor.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemMonitorOpen,
            this.toolStripMenuItemMonitorConfiguration,
            this.toolStripMenuItemMonitorDelete});
            this.contextMenuStripMonitor.Name = "contextMenuStripMonitor";
            resources.ApplyResources(this.contextMenuStripMonitor, "contextMenuStripMonitor");
            this.contextMenuStripMonitor.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripMonitor_Opening);
            // 
            // toolStripMenuItemMonitorOpen
            // 
            this.toolStripMenuItemMonitorOpen.Name = "toolStripMenuItemMonitorOpen";
            resources.ApplyResources(this.toolStripMenuItemMonitorOpen, "toolStripMenuItemMonitorOpen");
            // 
            // toolStripMenuItemMonitorConfiguration
            // 
            this.toolStripMenuItemMonitorConfiguration.Name = "toolStripMenuItemMonitorConfiguration";
            resources.ApplyResources(this.toolStripMenuItemMonitorConfiguration, "toolStripMenuItemMonitorConfiguration");
            // 
            // toolStripMenuItemMonitorDelete
            // 
            this.toolStripMenuItemMonitorDelete.Name = "toolStripMenuItemMonitorDelete";
            resources.ApplyResources(this.toolStripMenuItemMonitorDelete, "toolStripMenuItemMonitorDelete");
            // 
            // contextMenuStripConfiguration
            // 
            this.contextMenuStripConfiguration.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemConfigurationOpen,
            this.toolStripMenuItemConfigurationAddDevice});
            this.contextMenuStripConfiguration.Name = "contextMenuStripConfiguration";
            resources.ApplyResources(this.contextMenuStripConfiguration, "contextMenuStripConfiguration");
            // 
            // toolStripMenuItemConfigurationOpen
            // 
            this.toolStripMenuItemConfigurationOpen.Name = "toolStripMenuItemConfigurationOpen";
            resources.ApplyResources(this.toolStripMenuItemConfigurationOpen, "toolStripMenuItemConfigurationOpen");
            // 
            // toolStripMenuItemConfigurationAddDevice
            // 
            this.toolStripMenuItemConfigurationAddDevice.Name = "toolStripMenuItemConfigurationAddDevice";
            resources.ApplyResources(this.toolStripMenuItemConfigurationAddDevice, "toolStripMenuItemConfigurationAddDevice");
            // 
            // contextMenuStripParameter
            // 
            this.contextMenuStripParameter.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemParameterOpen});
            this.contextMenuStripParameter.Name = "contextMenuStripParameter";
            resources.ApplyResources(this.contextMenuStripParameter, "contextMenuStripParameter");
            this.contextMenuStripParameter.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripParameter_Opening);
            // 
            // toolStripMenuItemParameterOpen
            // 
            this.toolStripMenuItemParameterOpen.Name = "toolStripMenuItemParameterOpen";
            resources.ApplyResources(this.toolStripMenuItemParameterOpen, "toolStripMenuItemParameterOpen");
            // 
            // contextMenuStripProgram
            // 
            this.contextMenuStripProgram.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemProgramOpen,
            this.toolStripMenuItemProgramDelete});
            this.contextMenuStripProgram.Name = "contextMenuStripProgram";
            resources.ApplyResources(this.contextMenuStripProgram, "contextMenuStripProgram");
            this.contextMenuStripProgram.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripProgram_Opening);
            // 
            // toolStripMenuItemProgramOpen
            // 
            this.toolStripMenuItemProgramOpen.Name = "toolStripMenuItemProgramOpen";
            resources.ApplyResources(this.toolStripMenuItemProgramOpen, "toolStripMenuItemProgramOpen");
            // 
            // toolStripMenuItemProgramDelete
            // 
            this.toolStripMenuItemProgramDelete.Name = "toolStripMenuItemProgramDelete";
            resources.ApplyResources(this.toolStripMenuItemProgramDelete, "toolStripMenuItemProgramDelete");
            // 
            // contextMenuStripProgramCollection
            // 
            this.contextMenuStripProgramCollection.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemProgramNew});
            this.contextMenuStripProgramCollection.Name = "contextMenuStripProgramCollection";
            resources.ApplyResources(this.contextMenuStripProgramCollection, "contextMenuStripProgramCollection");
            this.contextMenuStripProgramCollection.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripProgramCollection_Opening);
            // 
            // toolStripMenuItemProgramNew
            // 
            this.toolStripMenuItemProgramNew.Name = "toolStripMenuItemProgramNew";
            resources.ApplyResources(this.toolStripMenuItemProgramNew, "toolStripMenuItemProgramNew");
            // 
            // contextMenuStripUserTemplateCollection
            // 
            this.contextMenuStripUserTemplateCollection.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemUserTemplateCollectionNew,
            this.toolStripMenuItemUserTemplateCollectionImport});
            this.contextMenuStripUserTemplateCollection.Name = "contextMenuStripUserTemplateCollection";
            resources.ApplyResources(this.contextMenuStripUserTemplateCollection, "contextMenuStripUserTemplateCollection");
            this.contextMenuStripUserTemplateCollection.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripUserTemplateCollection_Opening);
            // 
            // toolStripMenuItemUserTemplateCollectionNew
            // 
            this.toolStripMenuItemUserTemplateCollectionNew.Name = "toolStripMenuItemUserTemplateCollectionNew";
            resources.ApplyResources(this.toolStripMenuItemUserTemplateCollectionNew, "toolStripMenuItemUserTemplateCollectionNew");
            // 
            // toolStripMenuItemUserTemplateCollectionImport
            // 
            this.toolStripMenuItemUserTemplateCollectionImport.Name = "toolStripMenuItemUserTemplateCollectionImport";
            resources.ApplyResources(this.toolStripMenuItemUserTemplateCollectionImport, "toolStripMenuItemUserTemplateCollectionImport");
            // 
            // contextMenuStripUserTemplate
            // 
            this.contextMenuStripUserTemplate.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemUserTemplateOpen,
            this.toolStripMenuItemUserTemplateDelete});
            this.contextMenuStripUserTemplate.Name = "contextMenuStripUserTemplate";
            resources.ApplyResources(this.contextMenuStripUserTemplate, "contextMenuStripUserTemplate");
            this.contextMenuStripUserTemplate.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripUserTemplate_Opening);
            // 
            // toolStripMenuItemUserTemplateOpen
            // 
            this.toolStripMenuItemUserTemplateOpen.Name = "toolStripMenuItemUserTemplateOpen";
            resources.ApplyResources(this.toolStripMenuItemUserTemplateOpen, "toolStripMenuItemUserTemplateOpen");
            // 
            // toolStripMenuItemUserTemplateDelete
            // 
            this.toolStripMenuItemUserTemplateDelete.Name = "toolStripMenuItemUserTemplateDelete";
            resources.ApplyResources(this.toolStripMenuItemUserTemplateDelete, "toolStripMenuItemUserTemplateDelete");
            // 
            // PlotDataOpenFileDialog
            // 
            this.PlotDataOpenFileDialog.FileName = "openFileDialog1";
            // 
            // TreeView1
            // 
            this.LineColor = System.Drawing.Color.Black;
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ProjectTreeView_MouseDown);
            this.contextMenuStripMonitorCollection.ResumeLayout(false);
            this.contextMenuStripDevice.ResumeLayout(false);
            this.contextMenuStripMonitor.ResumeLayout(false);
            this.contextMenuStripConfiguration.ResumeLayout(false);
            this.contextMenuStripParameter.ResumeLayout(false);
            this.contextMenuStripProgram.ResumeLayout(false);
            this.contextMenuStripProgramCollection.ResumeLayout(false);
            this.contextMenuStripUserTemplateCollection.ResumeLayout(false);
            this.contextMenuStripUserTemplate.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        #region ConfigurationCommmands メンバ

        public IFunction[] GetCommands()
        {
            // A locked or non-device selection gives an empty array; otherwise the device
            // function's subfunctions are copied out.
            IDevice device = this.SelectedObject as IDevice;
            IList<IFunction> commands;
            if (device == null || (device != null && device.UserOperationLock))
            {
                commands = new List<IFunction>();
            }
            else
            {
                commands = device.Function.AllSubFunctions;
            }
            // The array's runtime element type is Function, so each subfunction has to be a
            // Function instance for CopyTo to succeed.
            IFunction[] functions = new Function[commands.Count];
            commands.CopyTo(functions, 0);
            return functions;
        }

        /// <summary>
        /// Every function reports Enabled here; which functions are offered is decided by
        /// GetCommands.
        /// </summary>
        public CommandStates GetCommandState(IFunction func)
        {
            return CommandStates.Enabled;
        }

        public void Execute(IFunction func)
        {
            // ExecuteFunction throws ArgumentException when the selection is no longer a device.
            IDevice device = this.SelectedObject as IDevice;
            this.ExecuteFunction(device, func);
        }

        #endregion

        #region ユーザーテンプレートコマンド

        /// <summary>
        /// ユーザーテンプレートダイアログボックスを表示します。
        /// </summary>
        /// <param name="userTemplateData">ユーザーテンプレートデータ。</param>
        /// <param name="device">デバイス。</param>   
        private void OpenUserTemplateDialog(IUserTemplateStoreData userTemplateData, IDevice device)
        {
            UserTemplateDialog userTemplateDialog = null;
            try
            {
                // モデルコードダイアログボックスを表示し、モデルコードを編集
                userTemplateDialog = new UserTemplateDialog(this.ObjectStore, device, userTemplateData);
                // The dialog's values are copied into the data only on OK; an empty name keeps the
                // current display name.
                DialogResult dialogResult = userTemplateDialog.ShowDialog();
                if (dialogResult == DialogResult.OK)
                {
                    userTemplateData.TemplateId = userTemplateDialog.TemplateId;

                    if (!string.IsNullOrEmpty(userTemplateDialog.TemplateName))
                    {
                        userTemplateData.DisplayName = userTemplateDialog.TemplateName;
                    }

                    userTemplateData.Description = userTemplateDialog.TemplateDescription;
                    userTemplateData.ModelCode = userTemplateDialog.TemplateModelCode;
                    userTemplateData.AppliedTime = userTemplateDialog.TemplateAppliedTime;
                }
            }
            finally
            {
                // The dialog is disposed in finally, even when ShowDialog or the copying throws.
                if (userTemplateDialog != null)
                {
                    userTemplateDialog.Dispose();
                }
            }
        }

        /// <summary>
        /// 新規に「ユーザーテンプレート」登録ダイアログボックスを表示します。
        /// </summary>
        /// <param name="device">デバイス。</param>   
        /// <param name="collection">ユーザーテンプレートデータコレクション。</param>   
        /// <returns>「ユーザーテンプレート」登録ダイアログで登録した「ユーザーテンプレートデータ」</returns>
        private IUserTemplateStoreData NewUserTemplateDialog(IDevice device, IUserTemplateStoreDataCollection collection)
        {
            IUserTemplateStoreData newUserTemplateData = null;
            UserTemplateDialog userTemplateDialog = null;
            try
            {
                // モデルコードダイアログボックスを表示し、モデルコードを編集
                userTemplateDialog = new UserTemplateDialog(this.ObjectStore, device, null);
                // Passing null as template data opens the dialog for a new template instead of an
                // existing one.
                DialogResult dialogResult = userTemplateDialog.ShowDialog();
                if (dialogResult == DialogResult.OK)
                {
                    // ユーザーテンプレート生成コマンド
                    CreateNewUserTemplateCommand command = new CreateNewUserTemplateCommand(this.ObjectStore, collection);

                    // The template is created in the store first and then filled from the dialog;
                    // the domain's transactions are cleared straight after the command runs.
                    ITransactionDomain transactionDomain = this.TransactionDomain;
                    command.Execute(TransactionDomain);
                    transactionDomain.ClearTransactions();

                    // ダイアログの情報をセット
                    command.Template.TemplateId = userTemplateDialog.TemplateId;
                    // An empty dialog name keeps the generated display name and writes it back to
                    // the dialog.
                    if (!string.IsNullOrEmpty(userTemplateDialog.TemplateName))
                    {
                        command.Template.DisplayName = userTemplateDialog.TemplateName;
                    }
                    else
                    {
                        userTemplateDialog.TemplateName = command.Template.DisplayName;
                    }
                    command.Template.Description = userTemplateDialog.TemplateDescription;
                    command.Template.ModelCode = userTemplateDialog.TemplateModelCode;
                    command.Template.AppliedTime = userTemplateDialog.TemplateAppliedTime;
                    // The generated suffix number is written back to the dialog before it is
                    // disposed.
                    userTemplateDialog.TemplateSuffixNumber = command.Template.SuffixNum;

                    // Cancelling the dialog leaves the result null.
                    newUserTemplateData = command.Template;
                }
            }
            finally
            {
                if (userTemplateDialog != null)
                {
                    userTemplateDialog.Dispose();
                }
            }

            return newUserTemplateData;
        }

        /// <summary>
        /// インポートで「ユーザーテンプレート」登録ダイアログボックスを表示します。
        /// </summary>
        /// <param name="device">デバイス。</param>   
        /// <param name="collection">ユーザーテンプレートデータコレクション。</param>   
        /// <returns>「ユーザーテンプレート」登録ダイアログで登録した「ユーザーテンプレートデータ」</returns>
        private IUserTemplateStoreData ImportUserTemplateDialog(IDevice device, IUserTemplateStoreDataCollection collection)
        {
            IUserTemplateStoreData newUserTemplateData = null;
            UserTemplateDialog userTemplateDialog = null;
            try
            {
                // ダイアログボックス生成
                userTemplateDialog = new UserTemplateDialog(this.ObjectStore, device);
                // The two-argument dialog constructor is used here; apart from that, the flow
                // matches NewUserTemplateDialog.
                DialogResult dialogResult = userTemplateDialog.ShowDialog();
                if (dialogResult == DialogResult.OK)
                {
                    // ユーザーテンプレート生成コマンド
                    CreateNewUserTemplateCommand command = new CreateNewUserTemplateCommand(this.ObjectStore, collection);

                    ITransactionDomain transactionDomain = this.TransactionDomain;
                    command.Execute(TransactionDomain);
                    transactionDomain.ClearTransactions();

                    // ダイアログの情報をセット
                    command.Template.TemplateId = userTemplateDialog.TemplateId;
                    if (!string.IsNullOrEmpty(userTemplateDialog.TemplateName))
                    {
                        command.Template.DisplayName = userTemplateDialog.TemplateName;
                    }
                    else
                    {
                        userTemplateDialog.TemplateName = command.Template.DisplayName;
                    }
                    command.Template.Description = userTemplateDialog.TemplateDescription;
                    command.Template.ModelCode = userTemplateDialog.TemplateModelCode;
                    command.Template.AppliedTime = userTemplateDialog.TemplateAppliedTime;
                    userTemplateDialog.TemplateSuffixNumber = command.Template.SuffixNum;

                    newUserTemplateData = command.Template;
                }
            }
            finally
            {
                if (userTemplateDialog != null)
                {
                    userTemplateDialog.Dispose();
                }
            }

            return newUserTemplateData;
        }

        /// <summary>
        /// ユーザーテンプレートを削除
        /// </summary>
        /// <param name="device">デバイス。</param>   
        /// <param name="collection"></param>
        /// <param name="data"></param>
        private void DeleteUserTemplate(IDevice device, IUserTemplateStoreDataCollection collection, IUserTemplateStoreData data)
        {
            // The confirmation text names the template; cancelling leaves both the device and the
            // store unchanged.
            string message = string.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Del_Check, data.DisplayName);
            string project = CommonResources.GetApplicationName(Site);
            DialogResult result = MessageBox.Show(message, project, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
            if (result == DialogResult.OK)
            {
                // ユーザーテンプレートをデバイスから削除
                bool ret = device.DeleteUserTemplate(data.TemplateId);
                // The store entry is removed only when the device reports that the template id was
                // deleted; a false result leaves the item in place without a message.
                if (ret)
                {
                    // 削除処理をコマンド化して実行する
                    DeleteUserTemplateCommand command = new DeleteUserTemplateCommand(this.ObjectStore, collection);
                    command.Template = data;
                    ITransactionDomain transactionDomain = this.TransactionDomain;
                    command.Execute(TransactionDomain);
                    transactionDomain.ClearTransactions();
                }
            }
        }

        /// <summary>
        /// ユーザーテンプレートコレクションの作成画面制御
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void contextMenuStripUserTemplateCollection_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                object tag = null;
                TreeNode node = SelectedNode;
                if (node != null)
                {
                    // Collection nodes sit directly under their device node.
                    IDevice device = FindDeviceFromTag(node.Parent.Tag);
                    if (device != null && !device.UserOperationLock )
                    {
                        tag = node.Tag;
                    }
                }
                contextMenuStripUserTemplateCollection.Tag = tag;
                if (tag == null)
                {
                    contextMenuStripUserTemplateCollection.Enabled = false;
                }
                else
                {
                    contextMenuStripUserTemplateCollection.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ユーザーテンプレートの作成画面制御
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void contextMenuStripUserTemplate_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                object tag = null;
                TreeNode node = SelectedNode;
                if (node != null)
                {
                    // Template item nodes sit two levels below their device.
                    IDevice device = FindDeviceFromTag(node.Parent.Parent.Tag);
                    if (device != null && !device.UserOperationLock)
                    {
                        tag = node.Tag;
                    }
                }
                contextMenuStripUserTemplate.Tag = tag;
                if (tag == null)
                {
                    contextMenuStripUserTemplate.Enabled = false;
                }
                else
                {
                    contextMenuStripUserTemplate.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemUserTemplateNew_Click メソッドは、ユーザテンプレートを作成します。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemUserTemplateCollectionNew_Click(object sender, EventArgs e)
        {
            try
            {
                // SelectedNode is the node whose menu opened, because a right click selects it
                // first.
                IDevice device = FindDeviceFromTag(SelectedNode.Parent.Tag);
                TreeNode node = SelectedNode;
                IUserTemplateStoreDataCollection collection = node.Tag as IUserTemplateStoreDataCollection;

                // ユーザーテンプレート登録ダイアログボックス
                IUserTemplateStoreData newData = NewUserTemplateDialog(device, collection);
                if(newData != null)
                {
                    SelectedObject = newData;     // ルートオブジェクトコレクションのツリ－ビューを更新
                }
                // The rebuild shows the new template and reflects the result of the dialog.
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemUserTemplateCollectionImport_Click メソッドは、ユーザテンプレートをインポートします。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemUserTemplateCollectionImport_Click(object sender, EventArgs e)
        {
            try
            {
                // Same lookup as the New item: the collection is the selected node's tag and the
                // device is its parent's.
                IDevice device = FindDeviceFromTag(SelectedNode.Parent.Tag);
                TreeNode node = SelectedNode;
                IUserTemplateStoreDataCollection collection = node.Tag as IUserTemplateStoreDataCollection;

                // ユーザーテンプレート登録ダイアログボックス
                IUserTemplateStoreData newData = ImportUserTemplateDialog(device, collection);
                if (newData != null)
                {
                    SelectedObject = newData;     // ルートオブジェクトコレクションのツリ－ビューを更新
                }
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemUserTemplateOpen_Click メソッドは、ユーザテンプレートを開きます。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemUserTemplateOpen_Click(object sender, EventArgs e)
        {
            try
            {
                // The device comes from the current selection, while the template comes from the
                // menu Tag set when the menu opened.
                IDevice device = FindDeviceFromTag(SelectedNode.Parent.Parent.Tag);
                IUserTemplateStoreData data = contextMenuStripUserTemplate.Tag as IUserTemplateStoreData;
                OpenUserTemplateDialog(data, device);
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// toolStripMenuItemUserTemplateDelete_Click メソッドは、ユーザテンプレートを削除します。
        /// </summary>
        /// <param name="sender">ストラクチャプロバイダ</param>
        /// <param name="e">イベントのデータを格納する TreeViewEventArgs</param>
        private void toolStripMenuItemUserTemplateDelete_Click(object sender, EventArgs e)
        {
            try
            {
                IDevice device = FindDeviceFromTag(SelectedNode.Parent.Parent.Tag);
                TreeNode node = SelectedNode;
                // The collection is the parent node's tag and the device the grandparent's, the
                // same layout used by the command interface.
                IUserTemplateStoreDataCollection collection = node.Parent.Tag as IUserTemplateStoreDataCollection;
                IUserTemplateStoreData data = node.Tag as IUserTemplateStoreData;
                DeleteUserTemplate(device, collection, data);
                UpdateView();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string project = CommonResources.GetApplicationName(Site);
                MessageBox.Show(ex.Message, project, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ユーザテンプレートデータの情報をデバイスへ反映
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserTemplateData_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            try
            {
                IUserTemplateStoreData userTemplateStoreData = sender as IUserTemplateStoreData;
                if (userTemplateStoreData == null)
                {
                    return;
                }
                // The owning device is found by the display name of the template's owner's owner;
                // an unknown name does nothing.
                IDevice device = Configuration.GetDeviceByName(userTemplateStoreData.Owner.Owner.DisplayName);
                if (device == null)
                {
                    return;
                }

                // DisplayName changes go to the device and rebuild the tree, Description changes
                // go only to the device, and other properties are ignored.
                if (e.PropertyName == "DisplayName")
                {
                    device.SetUserTemplateInfo(userTemplateStoreData.TemplateId, e.PropertyName, userTemplateStoreData.DisplayName);
                    UpdateView();
                }

                if (e.PropertyName == "Description")
                {
                    device.SetUserTemplateInfo(userTemplateStoreData.TemplateId, e.PropertyName, userTemplateStoreData.Description);
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
        }
        #endregion
    }
}
