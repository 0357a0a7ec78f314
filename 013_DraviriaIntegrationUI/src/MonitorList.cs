/*
 * Shows the items of one monitor in a grid, one row per item with device name, parameter ID, name,
 * value and unit, and refreshes the value column on a timer while monitoring runs. On Load the
 * control subscribes to the monitor, gets a process observer from the monitor manager and calls
 * MonitorListDisplay, which rebuilds the rows and re-attaches handlers to every device the items
 * use. Starting connects any idle devices after one confirmation, builds a map of device SystemTag
 * to parameter IDs, hands it to the observer and starts the timer, whose ticks copy the observer's
 * LastValues into the matching rows. The monitorStatus flag is shared state that drives the menu
 * items, every command state and the tick handler. Services come from the editor frame, so
 * EditorFrame has to be set before Load runs.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Diagnostics;
using System.Globalization;
using System.Windows.Forms.Design;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.IntegrationUI.Properties;
using Draviria.IntegrationImpl;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// Monitor list editor control.
    /// </summary>
    public class MonitorList : UserControl
        , IEditorControl
        , ITransactionProvider
        , IFilePrintCommand
        , IMonitorSettingsCommand
        , IMonitorDeleteCommand
        , IMonitorGraphSettingsCommand
        , IMonitorStartCommand
        , IMonitorStopCommand
        , IMonitorZoomOutCommand
        , IMonitorZoomInCommand
        , IMonitorImportCommand
        , IMonitorExportCommand
    {
        /// <summary>
        /// Maximum number of output monitor
        /// </summary>
        public const int MONITOR_COUNT_MAX = 50;

        #region フィールド
        /// <summary>
        /// Hosting frame; it also serves as the service provider from which the cached service
        /// fields below are resolved, and setting it refreshes the caption.
        /// </summary>
        private IEditorFrame mEditorFrame;
        /// <summary>
        /// Service references cached on first successful lookup by the protected properties further
        /// down; each stays null until EditorFrame is set.
        /// </summary>
        private IUIFramework mUIFramework;
        private IObjectStore mObjectStore;
        private IConfiguration mConfiguration;
        private IMonitorManager mMonitorManager;
        /// <summary>
        /// Created on first read of TransactionDomain; closed, and detached from the object store,
        /// when the control is disposed.
        /// </summary>
        private ITransactionDomain mTransactionDomain;
        private IMonitor mMonitor;
        /// <summary>
        /// Set in MonitorList_Load from the monitor manager; ParameterGet, start, stop and tick all
        /// dereference it, so they must not run before Load.
        /// </summary>
        private IProcessObserver mProcessObserver;
        /// <summary>
        /// Fixed sample values written only by DispMonitorValue, one per row index; the array has
        /// ten entries, covering rows 0 to 9.
        /// </summary>
        private double[] monitorResult = {10,11,12,13,14,15,16,17,18,19 };
        /// <summary>
        /// SystemTag of each item's device, in Items order, refilled by CycleTimerStart; the tick
        /// handler compares entry i with row i, so it must stay parallel to mMonitor.Items.
        /// </summary>
        private List<string> itemDeviceUid = new List<string>();
        /// <summary>
        /// True while monitoring runs; it decides which context menu item is enabled, every command
        /// state and whether a tick updates values.
        /// </summary>
        private bool monitorStatus;
        /// <summary>
        /// Index of the next grid row to print; it persists across PrintPage calls so each page
        /// resumes where the last stopped, and 0 selects the first-page title block.
        /// </summary>
        private int prntLine = 0;
        /// <summary>
        /// Devices whose PropertyChanged this control subscribed to; kept so the handlers can be
        /// removed before a rebuild and on dispose, and so a device shared by several items is
        /// subscribed once.
        /// </summary>
        private List<IDevice> ListDevicePropertyChanged;
        /// <summary>
        /// Same role as ListDevicePropertyChanged, for the ParameterChanged event.
        /// </summary>
        private List<IDevice> ParameterChangedList;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label MonitorStatusTxt;
        private System.Windows.Forms.Label MonitorStatusItemLbl;
        private System.Windows.Forms.Label MonitorCycleLbl;
        private System.Windows.Forms.Label MonitorCycleItemLbl;
        private System.Windows.Forms.DataGridView MonitorListGrd;
        /// <summary>
        /// Interval is copied from mMonitor.Interval in MonitorListDisplay; each Tick copies the
        /// observer's last values into the grid.
        /// </summary>
        private System.Windows.Forms.Timer CycleTimer;
        private System.Windows.Forms.PrintDialog printDialogList;
        private System.Drawing.Printing.PrintDocument printDocumentList;
        private System.Windows.Forms.PrintPreviewDialog printPreviewDialogList;
        private System.Windows.Forms.ContextMenuStrip monitorContextMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem monitorStartToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem monitorStopToolStripMenuItem;
        /// <summary>
        /// The five columns are added in this order, so their indexes 0 to 4 are the ones the print
        /// loop reads with MonitorListGrd[i, row].
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn DeviceNameHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn DataIDHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn DataNameHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn DataValueHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn UnitHdr;
        #endregion
        #region コンストラクタ
        /// <summary>
        /// create monitor list
        /// </summary>
        /// <param name="mntr">Monitor object</param>
        public MonitorList(IMonitor mntr)
        {
            // Debug.Assert only checks in debug builds; a null monitor in a release build is
            // stored and later reaches the null branch of MonitorListDisplay.
            Debug.Assert(null != mntr);

            mMonitor = mntr;
            // Both lists must exist before MonitorListDisplay or the Disposed handler iterate
            // them.
            ListDevicePropertyChanged = new List<IDevice>();
            ParameterChangedList = new List<IDevice>();
            monitorStatus = false;
            // Wires the Load, Enter, SizeChanged, timer and print handlers; no service is touched
            // here because EditorFrame is assigned later.
            InitializeComponent();

        }
        #endregion

        #region プロパティ
        public IMonitor Monitor
        {
            get { return mMonitor; }
        }
        #endregion

        /// <summary>
        /// MonitorChanged event
        /// </summary>
        public event EventHandler MonitorChanged;

        /// <summary>
        /// Raises the MonitorChanged event
        /// </summary>
        protected void OnMonitorChanged()
        {
            // Copying the delegate to a local keeps the null check and the call on the same value
            // even if a handler is removed in between.
            EventHandler listeners = MonitorChanged;

            if (null != listeners)
            {
                listeners(this, new EventArgs());
            }
        }

        /// <summary>
        /// get device parameter
        /// </summary>
        /// <param name="device">device object</param>
        /// <param name="parameterID">parameter ID to get</param>
        /// <returns>parameter item</returns>
        public IParameterItemInfo ParameterGet(IDevice device, string parameterID)
        {
            // Looks up the observer's item list for the device's SystemTag and returns the entry
            // keyed by parameterID, or null when there is no list or no such ID. The device must
            // be non-null because its SystemTag is read first.
            if ((null != mProcessObserver.GetItemList(device.SystemTag)) 
                && (mProcessObserver.GetItemList(device.SystemTag).ContainsKey(parameterID)))
            {
                return mProcessObserver.GetItemList(device.SystemTag)[parameterID];
            }
            return null;
        }

        /// <summary>
        /// MonitorList loading time process
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void MonitorList_Load(object sender, EventArgs e)
        {
            try
            {
                // Order matters: the observer must be obtained before MonitorListDisplay, which
                // calls ParameterGet through it. Any exception is traced and shown, and the
                // remaining steps are skipped.
                Monitor.PropertyChanged += new EventHandler<System.ComponentModel.PropertyChangedEventArgs>(mMonitor_PropertyChanged);
                Disposed += new EventHandler(MonitorList_Disposed);
                mProcessObserver = MonitorManager.GetProcessObserver(this);
                // update contents
                MonitorListDisplay();
                // Printing defaults to portrait; the page layout in printDocumentList_PrintPage
                // uses fixed coordinates sized for it.
                printDialogList.PrinterSettings.DefaultPageSettings.Landscape = false;

            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                MessageBox.Show(ex.Message);
            }

        }

        /// <summary>
        /// MonitorList disposing time process
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void MonitorList_Disposed(object sender, EventArgs e)
        {
            // The observer is released first, then every handler is removed so the monitor and the
            // devices no longer call into this disposed control.
            mProcessObserver.Release();

            // A newly built delegate removes the earlier subscription because delegates compare
            // equal by target and method.
            Monitor.PropertyChanged -= new EventHandler<System.ComponentModel.PropertyChangedEventArgs>(mMonitor_PropertyChanged);

            for (int i = 0; i < ListDevicePropertyChanged.Count; i++)
            {
                ListDevicePropertyChanged[i].PropertyChanged -= new EventHandler<System.ComponentModel.PropertyChangedEventArgs>(idev_PropertyChanged);
            }
            ListDevicePropertyChanged.Clear();

            for (int i = 0; i < ParameterChangedList.Count; i++)
            {
                ParameterChangedList[i].ParameterChanged -= new EventHandler<ParameterChangedEventArgs>(idev_ParameterChanged);
            }
            ParameterChangedList.Clear();

            try
            {
                // Only a domain this control created is closed, and the store's current domain is
                // cleared only when it is this one, leaving any other editor's domain in place.
                if (null != mTransactionDomain)
                {
                    mTransactionDomain.Close();
                    IObjectStore objectStore = ObjectStore;

                    if ((null != objectStore) &&
                        (objectStore.CurrentTransactionDomain == mTransactionDomain))
                    {
                        objectStore.CurrentTransactionDomain = null;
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
        /// display data of monitor
        /// </summary>
        public void MonitorListDisplay()
        {
            // Full rebuild, run on Load, when the monitor's Items change and when any shown device
            // raises PropertyChanged or ParameterChanged. All device handlers are detached first
            // and re-attached from the current items, so devices no longer listed drop out. A
            // rebuild also stops any running monitoring.
            if (mMonitor != null)
            {
                for (int i = 0; i < ListDevicePropertyChanged.Count; i++)
                {
                    ListDevicePropertyChanged[i].PropertyChanged -= new EventHandler<System.ComponentModel.PropertyChangedEventArgs>(idev_PropertyChanged);
                }
                ListDevicePropertyChanged.Clear();

                for (int i = 0; i < ParameterChangedList.Count; i++)
                {
                    ParameterChangedList[i].ParameterChanged -= new EventHandler<ParameterChangedEventArgs>(idev_ParameterChanged);
                }
                ParameterChangedList.Clear();

                // For example an Interval of 500 shows "500 msec" and ticks every 500 ms; a
                // WinForms Timer rejects an Interval below 1 with ArgumentOutOfRangeException.
                MonitorCycleLbl.Text = mMonitor.Interval.ToString() + " msec";
                CycleTimer.Interval = mMonitor.Interval;

                // The observer is stopped only when the timer was running; the state then falls
                // back to stopped, and MonitorChanged is not raised here.
                if (CycleTimer.Enabled)
                {
                    mProcessObserver.StopObseving();
                }
                CycleTimer.Stop();
                monitorStatus = false;
                monitorStartToolStripMenuItem.Enabled = true;
                monitorStopToolStripMenuItem.Enabled = false;
                MonitorStatusTxt.Text = Properties.Strings.MonitorStatusStop;

                // Sorting is turned off on every column so row i keeps showing item i, which the
                // tick handler and itemDeviceUid rely on.
                MonitorListGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                MonitorListGrd.Columns[DeviceNameHdr.Index].SortMode = DataGridViewColumnSortMode.NotSortable;
                MonitorListGrd.Columns[DataIDHdr.Index].SortMode = DataGridViewColumnSortMode.NotSortable;
                MonitorListGrd.Columns[DataNameHdr.Index].SortMode = DataGridViewColumnSortMode.NotSortable;
                MonitorListGrd.Columns[DataValueHdr.Index].SortMode = DataGridViewColumnSortMode.NotSortable;
                MonitorListGrd.Columns[UnitHdr.Index].SortMode = DataGridViewColumnSortMode.NotSortable;

                // display value to DataGridView
                if (mMonitor.Items != null && 0 < mMonitor.Items.Count)
                {
                    // One row per item; the value column shows "-" until the first tick writes a
                    // value.
                    MonitorListGrd.RowCount = mMonitor.Items.Count;
                    for (int i = 0; i < mMonitor.Items.Count; i++)
                    {
                        MonitorListGrd[DeviceNameHdr.Index, i].Value = mMonitor.Items[i].DeviceName;
                        MonitorListGrd[DataValueHdr.Index, i].Value = "-";
                        // Clears the highlight the grid puts on its current cell when rows are
                        // created.
                        MonitorListGrd.CurrentCell.Selected = false;

                        // Devices are resolved by name, and each distinct device is subscribed
                        // once however many items share it.
                        IDevice idevice = Configuration.GetDeviceByName(mMonitor.Items[i].DeviceName);
                        if (!ListDevicePropertyChanged.Contains(idevice))
                        {
                            ListDevicePropertyChanged.Add(idevice);
                            idevice.PropertyChanged += new EventHandler<System.ComponentModel.PropertyChangedEventArgs>(idev_PropertyChanged);
                        }

                        if (!ParameterChangedList.Contains(idevice))
                        {
                            ParameterChangedList.Add(idevice);
                            idevice.ParameterChanged += new EventHandler<ParameterChangedEventArgs>(idev_ParameterChanged);
                        }

                        // When the observer knows the parameter, its name, descriptor and the
                        // device's unit string are shown; otherwise the raw parameter ID is shown
                        // with blank name and unit.
                        IParameterItemInfo pItem = this.ParameterGet(Configuration.GetDeviceByName(mMonitor.Items[i].DeviceName), mMonitor.Items[i].ParameterId);
                        if (pItem != null)
                        {
                            MonitorListGrd[DataIDHdr.Index, i].Value = pItem.Name;
                            MonitorListGrd[DataNameHdr.Index, i].Value = pItem.Descriptor;
                            MonitorListGrd[UnitHdr.Index, i].Value = idevice.ParameterList.GetParameter(mMonitor.Items[i].ParameterId).UnitString;
                        }
                        else
                        {
                            MonitorListGrd[DataIDHdr.Index, i].Value = mMonitor.Items[i].ParameterId; 
                            MonitorListGrd[DataNameHdr.Index, i].Value = "";
                            MonitorListGrd[UnitHdr.Index, i].Value = "";
                        }
                    }
                }
                else
                {
                    // An empty or null item list leaves the grid with no rows.
                    MonitorListGrd.RowCount = 0;
                }

            }
            else
            {
                // Without a monitor nothing is drawn; the error is traced and shown to the user.
                Tracing.TraceEventError(0, Properties.Strings.MonitorItemError);
                MessageBox.Show(Properties.Strings.MonitorItemError);
            }
        }

        /// <summary>
        /// This event is triggered when device property such as device name is changed.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void idev_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // A device change such as a rename rebuilds the whole grid, which also stops
            // monitoring.
            MonitorListDisplay();
        }

        /// <summary>
        /// This event is triggered when device parameter is changed.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void idev_ParameterChanged(object sender, ParameterChangedEventArgs e)
        {
            // A parameter change rebuilds the grid so names and units follow the device, and stops
            // monitoring as well.
            MonitorListDisplay();
        }

        /// <summary>
        ///  ITransactionProvider
        /// </summary>
        public ITransactionDomain TransactionDomain
        {
            get
            {
                // Created once from the object store; stays null while no object store can be
                // resolved, for example before EditorFrame is set.
                if (null == mTransactionDomain)
                {
                    IObjectStore objectStore = ObjectStore;

                    if (null != objectStore)
                    {
                        mTransactionDomain = objectStore.CreateTransactionDomain();
                    }
                }

                return mTransactionDomain;
            }
        }

        /// <summary>
        /// IEditorControl
        /// </summary>
        public IEditorFrame EditorFrame
        {
            get
            {
                return mEditorFrame;
            }
            set
            {
                // Assigning the frame also makes it the service provider from which UIFramework,
                // ObjectStore, Configuration and MonitorManager are resolved.
                mEditorFrame = value;
                UpdateFrameTitle();
            }
        }

        /// <summary>
        /// IEditorControl.ServiceProvider
        /// </summary>
        public IServiceProvider ServiceProvider
        {
            get
            {
                // The editor frame itself is returned as the service provider, so this is null
                // until EditorFrame is set.
                return mEditorFrame;
            }
        }

        /// <summary>
        /// UIFramework
        /// </summary>
        protected IUIFramework UIFramework
        {
            get
            {
                IServiceProvider serviceProvider = ServiceProvider;

                // Resolved on the first access that has a provider and then cached; a null result
                // is looked up again on the next access. ObjectStore, Configuration and
                // MonitorManager follow the same pattern.
                if (null == mUIFramework && null != serviceProvider)
                {
                    mUIFramework = (IUIFramework)serviceProvider.GetService(typeof(IUIFramework));
                }

                return mUIFramework;
            }
        }

        /// <summary>
        /// ObjectStore
        /// </summary>
        protected IObjectStore ObjectStore
        {
            get
            {
                IServiceProvider serviceProvider = ServiceProvider;

                if (null == mObjectStore && null != serviceProvider)
                {
                    mObjectStore = (IObjectStore)serviceProvider.GetService(typeof(IObjectStore));
                }

                return mObjectStore;
            }
        }

        /// <summary>
        /// Gets the configuration of the device.
        /// </summary>
        protected IConfiguration Configuration
        {
            get
            {
                IServiceProvider serviceProvider = ServiceProvider;

                // Used by display, start and tick to find devices by the names stored in the
                // monitor items.
                if (null == mConfiguration && null != serviceProvider)
                {
                    mConfiguration = (IConfiguration)serviceProvider.GetService(typeof(IConfiguration));
                }

                return mConfiguration;
            }
        }

        /// <summary>
        /// Gets the MonitorManager.
        /// </summary>
        protected IMonitorManager MonitorManager
        {
            get
            {
                IServiceProvider serviceProvider = ServiceProvider;

                if (null == mMonitorManager && null != serviceProvider)
                {
                    mMonitorManager = (IMonitorManager)serviceProvider.GetService(typeof(IMonitorManager));
                }

                return mMonitorManager;
            }
        }

        
        /// <summary>
        /// Monitor PropertyChanged process
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">PropertyChangedEventArgs</param>
        private void mMonitor_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            try
            {
                // Only DisplayName and Items are handled, compared as literal property names;
                // other property changes are ignored.
                if (e.PropertyName == "DisplayName")
                {
                    UpdateFrameTitle();
                }
                else if (e.PropertyName == "Items")
                {
                    MonitorListDisplay();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                MessageBox.Show(ex.Message);
            }

        }

        /// <summary>
        /// UpdateFrameTitle
        /// </summary>
        private void UpdateFrameTitle()
        {
            if (null != mEditorFrame)
            {
                // The caption follows the monitor's display name, and the frame icon is cleared.
                mEditorFrame.Caption = (null == mMonitor) ? null : mMonitor.DisplayName;
                mEditorFrame.Icon = null;
            }
        }

        /// <summary>
        /// cycle timer process
        /// </summary>
        public void CycleTimerStart()
        {
            // The running state is set before any device is touched; each exit path below that
            // fails puts the stopped state back.
            MonitorStatusTxt.Text = Properties.Strings.MonitorStatusRun;

            monitorStatus = true;
            monitorStartToolStripMenuItem.Enabled = false;
            monitorStopToolStripMenuItem.Enabled = true;

            // Rebuilt with one entry per item, repeats included, so entry i lines up with row i.
            itemDeviceUid.Clear();
            bool blnConnectionConf = false;
            for (int i = 0; i < mMonitor.Items.Count; i++)
            {
                IDevice deviceTmp = Configuration.GetDeviceByName(mMonitor.Items[i].DeviceName);
                // Only devices that are not yet connecting are connected. The confirmation is
                // asked once per start, before the first such connection; Cancel reverts to the
                // stopped state and raises MonitorChanged.
                if (deviceTmp != null && !deviceTmp.IsConnecting)
                {
                    if (blnConnectionConf == false)
                    {//Show a confirmation message during first device connection.
                        string caption = CommonResources.GetApplicationName(this.ServiceProvider);
                        if (MessageBox.Show(Messages.DeviceConnectConfirmation, caption, MessageBoxButtons.OKCancel) != DialogResult.OK)
                        {
                            MonitorStatusTxt.Text = Properties.Strings.MonitorStatusStop;
                            this.monitorStatus = false;
                            this.monitorStartToolStripMenuItem.Enabled = true;
                            this.monitorStopToolStripMenuItem.Enabled = false;
                            this.OnMonitorChanged();
                            return;
                        }
                        blnConnectionConf = true;
                    }

                    try
                    {
                        // Uses the cached field, which the Configuration getter on the line above
                        // has already filled.
                        mConfiguration.Connect(deviceTmp);
                    }
                    catch (Exception ex)
                    {
                        // A failed connection shows the error and reverts to stopped; devices
                        // connected earlier in this loop stay connected.
                        CommonFunc.errorDispMessage(this, ex);
                        MonitorStatusTxt.Text = Properties.Strings.MonitorStatusStop;

                        monitorStatus = false;
                        this.monitorStartToolStripMenuItem.Enabled = true;
                        this.monitorStopToolStripMenuItem.Enabled = false;
                        OnMonitorChanged();
                        return;
                    }
                }

                itemDeviceUid.Add(deviceTmp.SystemTag);
            }

            // Maps each distinct device SystemTag to the parameter IDs to observe. For items
            // (A,p1), (B,p2), (A,p3) the result is {A: [p1, p3], B: [p2]}; the first item always
            // creates an entry, and later items reuse the list whose key matches or add a new one.
            Dictionary<string, System.Collections.Generic.ICollection<string>> idParam = new Dictionary<string, System.Collections.Generic.ICollection<string>>();
            idParam.Clear();

            if (mMonitor.Items != null && 0 < mMonitor.Items.Count)
            {
                System.Collections.Generic.ICollection<string> param;
                for (int i = 0; i < mMonitor.Items.Count; i++)
                {
                    IDevice deviceTmp = Configuration.GetDeviceByName(mMonitor.Items[i].DeviceName);
                    if (idParam.Count == 0)
                    {
                        param = new List<string>();
                        param.Clear();
                        idParam.Add(deviceTmp.SystemTag, param);
                    }
                    else
                    {
                        param = null;
                        foreach (string key in idParam.Keys)
                        {
                            if (key == deviceTmp.SystemTag)
                            {

                                if (idParam.TryGetValue(key, out param))
                                {
                                    break;

                                }
                                else
                                {
                                    param = new List<string>();
                                    param.Clear();
                                    idParam.Add(deviceTmp.SystemTag, param);
                                    break;
                                }
                            }
                        }
                        if (param == null)
                        {
                            param = new List<string>();
                            param.Clear();
                            idParam.Add(deviceTmp.SystemTag, param);
                        }
                    }

                    // Only IDs present in the observer's item list for the device are added, so a
                    // device whose IDs all miss still gets a key with an empty list.
                    IDictionary<string, IParameterItemInfo> IPparamTmp = mProcessObserver.GetItemList(deviceTmp.SystemTag);
                    if (IPparamTmp != null)
                    {
                        foreach (IParameterItemInfo itemInfo in mProcessObserver.GetItemList(deviceTmp.SystemTag).Values)
                        {
                            if (itemInfo.Id == mMonitor.Items[i].ParameterId)
                            {
                                param.Add(mMonitor.Items[i].ParameterId);
                            }
                        }
                    }
                }
                // Caches each item's parameter info so the tick handler can read its DataType;
                // items the observer doesn't know get null and are skipped on ticks.
                for (int i = 0; i < mMonitor.Items.Count; i++)
                {
                    mMonitor.Items[i].ParameterItemInfo = ParameterGet(Configuration.GetDeviceByName(mMonitor.Items[i].DeviceName), mMonitor.Items[i].ParameterId);
                }
                // The timer starts only when the observer accepts the map and interval; on false
                // the state reverts to stopped.
                if (mProcessObserver.StartObserving(idParam, mMonitor.Interval))
                {
                    CycleTimer.Start();
                }
                else
                {
                    MonitorStatusTxt.Text = Properties.Strings.MonitorStatusStop;

                    monitorStatus = false;
                    this.monitorStartToolStripMenuItem.Enabled = true;
                    this.monitorStopToolStripMenuItem.Enabled = false;
                }
            }

            // Every path through this method raises MonitorChanged once, the two early returns
            // included.
            OnMonitorChanged();

        }

        /// <summary>
        /// cycle timer process
        /// </summary>
        public void CycleTimerStop()
        {
            // Stops the observer without checking whether it was started, then resets the timer,
            // labels and menu items and notifies listeners.
            mProcessObserver.StopObseving();
            MonitorStatusTxt.Text = Properties.Strings.MonitorStatusStop;
            CycleTimer.Stop();
            monitorStatus = false;
            monitorStartToolStripMenuItem.Enabled = true;
            monitorStopToolStripMenuItem.Enabled = false;

            OnMonitorChanged();

        }

        /// <summary>
        /// cycle timer process
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        private void CycleTimer_Tick(object sender, EventArgs e)
        {
            // If no item's device is connecting any more, monitoring is stopped completely instead
            // of reading values.
            bool blnConnectRun = false;
            for (int i = 0; i < mMonitor.Items.Count; i++)
            {
                IDevice deviceTmp = Configuration.GetDeviceByName(mMonitor.Items[i].DeviceName);
                if (deviceTmp != null && deviceTmp.IsConnecting)
                {
                    blnConnectRun = true;
                }
            }

            if (!blnConnectRun)
            {//If disconnected, stop monitoring.
                CycleTimerStop();
                monitorStatus = false;
                MonitorStatusTxt.Text = Properties.Strings.MonitorStatusStop;
                CycleTimer.Stop();
                return;
            }

            // A tick that arrives after monitorStatus was cleared only stops the timer; the
            // observer is left as it is.
            if (!monitorStatus)
            {
                MonitorStatusTxt.Text = Properties.Strings.MonitorStatusStop;
                CycleTimer.Stop();
                return;
            }

            // LastValues maps SystemTag to a map of parameter ID to value. Each value goes to the
            // first row whose itemDeviceUid entry and ParameterId both match, so an item listed
            // twice updates only its first row.
            foreach (KeyValuePair<string, System.Collections.Generic.IDictionary<string, object>> pair in mProcessObserver.LastValues)
            {
                string uid = pair.Key;
                foreach (KeyValuePair<string, Object> pair2 in pair.Value)
                {
                    int row = -1;
                    for (int i = 0; i < mMonitor.Items.Count; i++)
                    {
                        if (uid == itemDeviceUid[i] && pair2.Key == mMonitor.Items[i].ParameterId) 
                        {
                            row = i;
                            break;
                        }
                    }

                    // Null values and rows whose parameter info was not found at start are left
                    // unchanged.
                    if (row >= 0 && mMonitor.Items.Count > row && pair2.Value != null && mMonitor.Items[row].ParameterItemInfo != null)
                    {
                        string dataType = ((IParameterItemInfo)mMonitor.Items[row].ParameterItemInfo).DataType;
                        if (dataType == "byte" ||
                            dataType == "float" ||
                            dataType == "double" ||
                            dataType == "int" ||
                            dataType == "unsigned")
                        {
                            try
                            {
                                // Numeric types are scaled by the item's TransformCoefficient,
                                // e.g. a raw 250 with coefficient 0.1 shows 25. double.Parse uses
                                // the current culture, and any parse failure shows the raw text
                                // instead.
                                double drItem = (double.Parse(pair2.Value.ToString()) * double.Parse(mMonitor.Items[row].TransformCoefficient.ToString()));
                                MonitorListGrd[DataValueHdr.Index, row].Value = drItem.ToString();
                            }
                            catch
                            {
                                MonitorListGrd[DataValueHdr.Index, row].Value = pair2.Value.ToString();
                            }
                        }
                        else if (dataType == "enumerator")
                        {
                            // Enumerator values are shown as their text, unscaled.
                            MonitorListGrd[DataValueHdr.Index, row].Value = pair2.Value.ToString();
                        }
                        else if (dataType == "binary")
                        {
                            // Binary values must be byte arrays; they are shown as concatenated
                            // two-digit uppercase hex, e.g. bytes 0x0A and 0xFF give "0AFF".
                            string buffString = "";
                            byte[] Stringbuff = (byte[])pair2.Value;
                            for (int k = 0; k < Stringbuff.Length; k++)
                            {
                                buffString += Stringbuff[k].ToString("X2", System.Globalization.CultureInfo.InvariantCulture);
                            }
                            MonitorListGrd[DataValueHdr.Index, row].Value = buffString;
                        }
                        else
                        {
                            // Any other data type is shown with ToString.
                            MonitorListGrd[DataValueHdr.Index, row].Value = pair2.Value.ToString();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// debug method
        /// </summary>
        public void DispMonitorValue()
        {
            // Sizes the grid to the item count and fills the value column from monitorResult by
            // row index.
            if (mMonitor.Items != null && 0 < mMonitor.Items.Count)
            {
                MonitorListGrd.RowCount = mMonitor.Items.Count;
                for (int i = 0; i < mMonitor.Items.Count; i++)
                {
                    MonitorListGrd[DataValueHdr.Index, i].Value = monitorResult[i];
                }
            }

        }

        /// <summary>
        /// ListPrintPreview
        /// </summary>
        public void ListPrintPreview()
        {
            // After the printer is chosen, its settings are copied to the document and the preview
            // renders it, raising BeginPrint and then PrintPage once per page.
            DialogResult dr = printDialogList.ShowDialog();
            if (dr == DialogResult.OK)
            {
                printDocumentList.PrinterSettings = printDialogList.PrinterSettings;
                printPreviewDialogList.Document = printDocumentList;
                printPreviewDialogList.ShowDialog();
               
            }

        }

        /// <summary>
        /// Handler of printDocumentList PrintPage event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void printDocumentList_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            // define print page paramater 
            int size = 11;										// print font size
            System.Drawing.Font fnt = new System.Drawing.Font("ＭＳ Ｐゴシック", size, System.Drawing.FontStyle.Regular);

            // labsize holds each column's pad width in characters and collen its width in pixels;
            // the widths add up to 720, so rows span x 35 to 760.
            int col = 5;                                        // Number of print column
            int[] labsize = new int[col];                       // Print characters of MonitorListGrd Text Box 
            int[] collen = new int[col];                        // holizontal width of each column 

            int prntCnt;                                        // row counter
            int pageCnt = 0;                                    // rows printed on this page
            // Vertical position of the current text line; it starts at 50, the value of
            // MONITOR_COUNT_MAX.
            int Line = MONITOR_COUNT_MAX;                       // Cordinate of vertical print data position 

            int lf = 40;                                        // holizontal positon of left side of cell 
            int top;				                            // Max print lines per page

            string print;                           // print data of one field (1 column)
            string ss;                              // wk of print data
            int i;                                  // calc loop counter
            
            // define of abouve print parameters
            labsize[0] = 20; collen[0] = 170;	// of IP Name 
            labsize[1] = 10; collen[1] = 100;	// of  ID
            labsize[2] = 40; collen[2] = 270;	// of Name 
            labsize[3] = 14; collen[3] = 120;	// value
            labsize[4] = 6; collen[4] = 60;		// of Unit 

            // The first page draws the title, print time and cycle at y 50 and 72, pushes the
            // header down by 44 to y 94 and allows 64 data rows; later pages start the header at
            // 50 and allow 66.
            if (0 == prntLine)
            {
                print = mMonitor.DisplayName;
                e.Graphics.DrawString(print, fnt, System.Drawing.Brushes.Black, 50, 50);

                print = DateTime.Now.ToString();
                e.Graphics.DrawString(print, fnt, System.Drawing.Brushes.Black, 600, 50);

                print = MonitorCycleItemLbl.Text + MonitorCycleLbl.Text;
                e.Graphics.DrawString(print, fnt, System.Drawing.Brushes.Black, 50, 72);

                Line += size * 2;

                Line += (size * 2);
                top = 64;
            }
            else
            {
                top = 66;
            }

            // Cell boxes extend half the font size above the text and one and a half below, e.g.
            // text at y 94 gives lines at 89 and 110, with the left edge at x 35.
            int liney1 = Line - size / 2;
            int liney2 = Line + size + size / 2;
            int linex1 = lf - size / 2;
            int linex2 = lf;
            for (i = 0; i < collen.Length; i++)
            {
                linex2 += collen[i];
            }
            int linex;
            int dataPos;

            // headder of print lines
            string[] headers = { DeviceNameHdr.HeaderText, DataIDHdr.HeaderText, DataNameHdr.HeaderText, DataValueHdr.HeaderText, UnitHdr.HeaderText };

            // Horizental line at the top of the header 
            e.Graphics.DrawLine(System.Drawing.Pens.Black, linex1, liney1, linex2, liney1);

            linex = linex1;
            dataPos = lf;
            for (i = 0; i < headers.Length; i++)
            {
                // Each header is padded to its character width and then passed to
                // CommonFunc.GetPrintString with the font and the column's pixel width.
                ss = headers[i].PadRight(labsize[i]);
                ss = CommonFunc.GetPrintString(ss, fnt, collen[i]);

                e.Graphics.DrawLine(System.Drawing.Pens.Black, linex, liney1, linex, liney2);
                e.Graphics.DrawString(ss, fnt, System.Drawing.Brushes.Black, dataPos, Line);

                dataPos += collen[i];
                // The next vertical divider sits 5 pixels left of where the next column's text
                // begins.
                linex = dataPos - size / 2;
            }

            // Vertical line at the right side of the header 
            e.Graphics.DrawLine(System.Drawing.Pens.Black, linex2, liney1, linex2, liney2);

            // Horizental line at the bottom of the header 
            e.Graphics.DrawLine(System.Drawing.Pens.Black, linex1, liney2, linex2, liney2);

            // data lines
            for (prntCnt = prntLine; prntCnt < MonitorListGrd.RowCount; prntCnt++)
            {
                // Each data row moves down 22 units, twice the font size, and printing resumes at
                // prntLine so later pages continue from the last printed row.
                Line += (size * 2);

                liney1 = Line - size / 2;
                liney2 = Line + size + size / 2;

                linex = linex1;
                dataPos = lf;
                for (i = 0; i < collen.Length; i++)
                {
                    // Vertical line at the left side of the cell 
                    e.Graphics.DrawLine(System.Drawing.Pens.Black, linex, liney1, linex, liney2);

                    //override ToString()
                    print = "" + MonitorListGrd[i, prntCnt].Value;

                    // Concatenating with "" turns a null cell value into an empty string before
                    // padding.
                    ss = print.PadRight(labsize[i]);
                    ss = CommonFunc.GetPrintString(ss, fnt, collen[i]);

                    e.Graphics.DrawString(ss, fnt, System.Drawing.Brushes.Black, dataPos, Line);

                    dataPos += collen[i];
                    linex = dataPos - size / 2;
                }

                // Vertical line at the right side of the cell 
                e.Graphics.DrawLine(System.Drawing.Pens.Black, linex2, liney1, linex2, liney2);

                // Horizental line at the bottom of the cell 
                e.Graphics.DrawLine(System.Drawing.Pens.Black, linex1, liney2, linex2, liney2);

                // When a page is full, HasMorePages requests another page; otherwise the loop ends
                // with HasMorePages left false and the document finishes. With 100 rows, page one
                // prints rows 0 to 63 and page two rows 64 to 99.
                prntLine++;
                pageCnt++;

                // print line per page 
                if (pageCnt >= top)
                {
                    e.HasMorePages = true;
                    return;
                }
            }
        }

        /// <summary>
        /// Handler of printDocumentList BeginPrint event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void printDocumentList_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
        {
            // Resetting here makes every print or preview start at row 0 with the title block.
            prntLine = 0;
        }

        /// <summary>
        /// Handler of execute command of Start menu of DataGridView
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void monitorStartToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Context menu Start; only enabled while stopped.
            CycleTimerStart();
        }

        /// <summary>
        /// Handler of execute command of Stop menu of DataGridView
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void monitorStopToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Context menu Stop; only enabled while running.
            CycleTimerStop();
        }

        #region IFilePrintCommand

        /// <summary>
        /// Gets the command state of the UIFramework print tool strip button.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IFilePrintCommand.GetCommandState()
        {
            // Printing, deleting, settings and start are inhibited while monitoring runs; Stop
            // uses the opposite test.
            if (true == monitorStatus)
            {
                return CommandStates.Inhibited;
            }

            return CommandStates.Enabled;
        }

        /// <summary>
        /// Execute command of UIFramework print output tool strip button.
        /// </summary>
        void IFilePrintCommand.Execute()
        {
            ListPrintPreview();
        }

        #endregion



        #region IMonitorDeleteCommand

        /// <summary>
        /// Gets the command state of UIFramework delete toolstrip button.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorDeleteCommand.GetCommandState()
        {
            if (true == monitorStatus)
            {
                return CommandStates.Inhibited;
            }

            return CommandStates.Enabled;
        }

        /// <summary>
        /// Execute command of UIFramework delete toolstrip button.
        /// </summary>
        void IMonitorDeleteCommand.Execute()
        {
            // After confirmation the editor frame is closed first, then DeleteMonitorCommand runs
            // in this control's transaction domain and the domain's recorded transactions are
            // cleared.
            string msg = string.Format(Properties.Strings.Msg_Del_Check, mMonitor.DisplayName);
            string caption = CommonResources.GetApplicationName(ServiceProvider);

            if (MessageBox.Show(msg, caption, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK)
            {
                mEditorFrame.Close();
                DeleteMonitorCommand deleMon = new DeleteMonitorCommand(ObjectStore, MonitorManager);
                deleMon.DeleteMonitor = mMonitor;

                ITransactionDomain transactionDomain = TransactionDomain;

                deleMon.Execute(transactionDomain);
                transactionDomain.ClearTransactions();


            }
        }

        #endregion

        #region IMonitorSettingsCommand

        /// <summary>
        /// Gets the status of UIFramework set monitor toolstrip button.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorSettingsCommand.GetCommandState()
        {
            if (true == monitorStatus)
            {
                return CommandStates.Inhibited;
            }

            return CommandStates.Enabled;
        }

        /// <summary>
        /// Monitor output setting command execution.
        /// </summary>
        void IMonitorSettingsCommand.Execute()
        {
            // The settings dialog is modal; afterwards, if this monitor is selected, the selection
            // is set to null and back so the second assignment is a real change.
            MonitorSet monSet = new MonitorSet(this.EditorFrame, mMonitor);
            monSet.ShowDialog();

            IUIFramework uiFramework = UIFramework;
            if ((null != uiFramework) && (uiFramework.SelectedObject == mMonitor))
            {
                uiFramework.SelectedObject = null;
                uiFramework.SelectedObject = mMonitor;
            }
        }

        #endregion

        #region IMonitorGraphSettingsCommand

        /// <summary>
        /// Gets the status of UIFramework set monitor graph display toolstrip button. 
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorGraphSettingsCommand.GetCommandState()
        {
            // Graph settings are always inhibited and Execute does nothing.
            return CommandStates.Inhibited;
        }

        /// <summary>
        /// Monitor output graph setting command execution.
        /// </summary>
        void IMonitorGraphSettingsCommand.Execute()
        {

        }

        #endregion

        #region IMonitorStartCommand

        /// <summary>
        /// Gets the status of UIFramework monitor start toolstrip button.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorStartCommand.GetCommandState()
        {
            if (true == monitorStatus)
            {
                return CommandStates.Inhibited;
            }

            return CommandStates.Enabled;
        }

        /// <summary>
        /// The execution of a command of Monitor start.
        /// </summary>
        void IMonitorStartCommand.Execute()
        {
            CycleTimerStart();
        }

        #endregion

        #region IMonitorStopCommand

        /// <summary>
        /// Gets the status of UIFramework monitor stop toolstrip button.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorStopCommand.GetCommandState()
        {
            // Stop is enabled only while monitoring runs.
            if (false == monitorStatus)
            {
                return CommandStates.Inhibited;
            }

            return CommandStates.Enabled;
        }

        /// <summary>
        /// Monitor stop of command execution.
        /// </summary>
        void IMonitorStopCommand.Execute()
        {
            CycleTimerStop();
        }

        #endregion

        #region IMonitorZoomOutCommand

        /// <summary>
        /// Gets the status of UIFramework monitor zoom out command.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorZoomOutCommand.GetCommandState()
        {
            // Zoom out, zoom in, import and export are always inhibited, and their Execute methods
            // do nothing.
            return CommandStates.Inhibited;
        }

        /// <summary>
        /// Monitor zoom out command execution.
        /// </summary>
        void IMonitorZoomOutCommand.Execute()
        {

        }

        #endregion

        #region IMonitorZoomInCommand

        /// <summary>
        /// Gets the status of UIFramework monitor zoom in command.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorZoomInCommand.GetCommandState()
        {
            return CommandStates.Inhibited;
        }

        /// <summary>
        /// Monitor zoom in command execution.
        /// </summary>
        void IMonitorZoomInCommand.Execute()
        {

        }

        #endregion

        #region IMonitorImportCommand

        /// <summary>
        /// Gets the status of UIFramework monitor import command.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorImportCommand.GetCommandState()
        {
            return CommandStates.Inhibited;
        }

        /// <summary>
        /// Monitor import command execution.
        /// </summary>
        void IMonitorImportCommand.Execute()
        {

        }

        #endregion

        #region IMonitorExportCommand

        /// <summary>
        /// Gets the status of UIFramework monitor export command.
        /// </summary>
        /// <returns>command state</returns>
        CommandStates IMonitorExportCommand.GetCommandState()
        {
            return CommandStates.Inhibited;
        }

        /// <summary>
        /// Monitor export command execution.
        /// </summary>
        void IMonitorExportCommand.Execute()
        {

        }

        #endregion

        #region public method

        /// <summary>
        /// Enable or disable monitoring
        /// </summary>
        public bool MonitorStatus
        {
            get { return monitorStatus; }
            set 
            {
                // Acts only on a change; the field is set before Start or Stop runs and they set
                // it again, so a cancelled or failed start leaves it false even after assigning
                // true.
                if (monitorStatus != value)
                {
                    monitorStatus = value;
                    if (monitorStatus == true)
                    {
                        CycleTimerStart();
                    }
                    else
                    {
                        CycleTimerStop();
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// This event occurs when the user enters MonitorList.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MonitorList_Enter(object sender, EventArgs e)
        {
            IUIFramework uiFramework = UIFramework;

            // Entering the control selects its monitor in the framework, skipping the assignment
            // when it is already selected.
            if (null != uiFramework &&
                uiFramework.SelectedObject != mMonitor)
            {
                uiFramework.SelectedObject = mMonitor;
            }
        }

        /// <summary>
        /// This event is triggered when SizeChanged event occurs.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MonitorList_SizeChanged(object sender, EventArgs e)
        {
            this.SizeChange();
        }

        /// <summary>
        /// This event is triggered when the size of this control is changed.
        /// </summary>
        public void SizeChange()
        {
            // Above a control height of 200 the grid keeps 70 pixels for the labels, e.g. 500
            // gives 430; otherwise the grid stays at 130.
            if (this.Height > 200)
            {
                MonitorListGrd.Height = this.Height - 70;
            }
            else
            {
                MonitorListGrd.Height = 130;
            }
       }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer components; device and monitor handlers and the transaction
            // domain are released in MonitorList_Disposed.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonitorList));
            this.MonitorStatusTxt = new System.Windows.Forms.Label();
            this.MonitorStatusItemLbl = new System.Windows.Forms.Label();
            this.MonitorCycleLbl = new System.Windows.Forms.Label();
            this.MonitorCycleItemLbl = new System.Windows.Forms.Label();
            this.MonitorListGrd = new System.Windows.Forms.DataGridView();
            this.monitorContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.monitorStartToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.monitorStopToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CycleTimer = new System.Windows.Forms.Timer(this.components);
            this.printDialogList = new System.Windows.Forms.PrintDialog();
            this.printDocumentList = new System.Drawing.Printing.PrintDocument();
            this.printPreviewDialogList = new System.Windows.Forms.PrintPreviewDialog();
            this.DeviceNameHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataIDHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataNameHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataValueHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.UnitHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.MonitorListGrd)).BeginInit();
            this.monitorContextMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // MonitorStatusTxt
            // 
            this.MonitorStatusTxt.AccessibleDescription = null;
            this.MonitorStatusTxt.AccessibleName = null;
            resources.ApplyResources(this.MonitorStatusTxt, "MonitorStatusTxt");
            this.MonitorStatusTxt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.MonitorStatusTxt.Font = null;
            this.MonitorStatusTxt.Name = "MonitorStatusTxt";
            // 
            // MonitorStatusItemLbl
            // 
            this.MonitorStatusItemLbl.AccessibleDescription = null;
            this.MonitorStatusItemLbl.AccessibleName = null;
            resources.ApplyResources(this.MonitorStatusItemLbl, "MonitorStatusItemLbl");
            this.MonitorStatusItemLbl.Font = null;
            this.MonitorStatusItemLbl.Name = "MonitorStatusItemLbl";
            // 
            // MonitorCycleLbl
            // 
            this.MonitorCycleLbl.AccessibleDescription = null;
            this.MonitorCycleLbl.AccessibleName = null;
            resources.ApplyResources(this.MonitorCycleLbl, "MonitorCycleLbl");
            this.MonitorCycleLbl.Font = null;
            this.MonitorCycleLbl.Name = "MonitorCycleLbl";
            // 
            // MonitorCycleItemLbl
            // 
            this.MonitorCycleItemLbl.AccessibleDescription = null;
            this.MonitorCycleItemLbl.AccessibleName = null;
            resources.ApplyResources(this.MonitorCycleItemLbl, "MonitorCycleItemLbl");
            this.MonitorCycleItemLbl.Font = null;
            this.MonitorCycleItemLbl.Name = "MonitorCycleItemLbl";
            // 
            // MonitorListGrd
            // 
            this.MonitorListGrd.AccessibleDescription = null;
            this.MonitorListGrd.AccessibleName = null;
            this.MonitorListGrd.AllowUserToAddRows = false;
            this.MonitorListGrd.AllowUserToDeleteRows = false;
            this.MonitorListGrd.AllowUserToResizeRows = false;
            resources.ApplyResources(this.MonitorListGrd, "MonitorListGrd");
            this.MonitorListGrd.BackgroundImage = null;
            this.MonitorListGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.MonitorListGrd.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DeviceNameHdr,
            this.DataIDHdr,
            this.DataNameHdr,
            this.DataValueHdr,
            this.UnitHdr});
            this.MonitorListGrd.ContextMenuStrip = this.monitorContextMenuStrip;
            this.MonitorListGrd.Font = null;
            this.MonitorListGrd.Name = "MonitorListGrd";
            this.MonitorListGrd.ReadOnly = true;
            this.MonitorListGrd.RowHeadersVisible = false;
            this.MonitorListGrd.RowTemplate.Height = 21;
            // 
            // monitorContextMenuStrip
            // 
            this.monitorContextMenuStrip.AccessibleDescription = null;
            this.monitorContextMenuStrip.AccessibleName = null;
            resources.ApplyResources(this.monitorContextMenuStrip, "monitorContextMenuStrip");
            this.monitorContextMenuStrip.BackgroundImage = null;
            this.monitorContextMenuStrip.Font = null;
            this.monitorContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.monitorStartToolStripMenuItem,
            this.monitorStopToolStripMenuItem});
            this.monitorContextMenuStrip.Name = "monitorContextMenuStrip";
            // 
            // monitorStartToolStripMenuItem
            // 
            this.monitorStartToolStripMenuItem.AccessibleDescription = null;
            this.monitorStartToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.monitorStartToolStripMenuItem, "monitorStartToolStripMenuItem");
            this.monitorStartToolStripMenuItem.BackgroundImage = null;
            this.monitorStartToolStripMenuItem.Name = "monitorStartToolStripMenuItem";
            this.monitorStartToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.monitorStartToolStripMenuItem.Click += new System.EventHandler(this.monitorStartToolStripMenuItem_Click);
            // 
            // monitorStopToolStripMenuItem
            // 
            this.monitorStopToolStripMenuItem.AccessibleDescription = null;
            this.monitorStopToolStripMenuItem.AccessibleName = null;
            resources.ApplyResources(this.monitorStopToolStripMenuItem, "monitorStopToolStripMenuItem");
            this.monitorStopToolStripMenuItem.BackgroundImage = null;
            this.monitorStopToolStripMenuItem.Name = "monitorStopToolStripMenuItem";
            this.monitorStopToolStripMenuItem.ShortcutKeyDisplayString = null;
            this.monitorStopToolStripMenuItem.Click += new System.EventHandler(this.monitorStopToolStripMenuItem_Click);
            // 
            // CycleTimer
            // 
            this.CycleTimer.Tick += new System.EventHandler(this.CycleTimer_Tick);
            // 
            // printDialogList
            // 
            this.printDialogList.UseEXDialog = true;
            // 
            // printDocumentList
            // 
            this.printDocumentList.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.printDocumentList_PrintPage);
            this.printDocumentList.BeginPrint += new System.Drawing.Printing.PrintEventHandler(this.printDocumentList_BeginPrint);
            // 
            // printPreviewDialogList
            // 
            this.printPreviewDialogList.AccessibleDescription = null;
            this.printPreviewDialogList.AccessibleName = null;
            resources.ApplyResources(this.printPreviewDialogList, "printPreviewDialogList");
            this.printPreviewDialogList.BackgroundImage = null;
            this.printPreviewDialogList.Font = null;
            this.printPreviewDialogList.Name = "printPreviewDialogList";
            // 
            // DeviceNameHdr
            // 
            resources.ApplyResources(this.DeviceNameHdr, "DeviceNameHdr");
            this.DeviceNameHdr.Name = "DeviceNameHdr";
            this.DeviceNameHdr.ReadOnly = true;
            // 
            // DataIDHdr
            // 
            resources.ApplyResources(this.DataIDHdr, "DataIDHdr");
            this.DataIDHdr.Name = "DataIDHdr";
            this.DataIDHdr.ReadOnly = true;
            // 
            // DataNameHdr
            // 
            resources.ApplyResources(this.DataNameHdr, "DataNameHdr");
            this.DataNameHdr.Name = "DataNameHdr";
            this.DataNameHdr.ReadOnly = true;
            // 
            // DataValueHdr
            // 
            resources.ApplyResources(this.DataValueHdr, "DataValueHdr");
            this.DataValueHdr.Name = "DataValueHdr";
            this.DataValueHdr.ReadOnly = true;
            // 
            // UnitHdr
            // 
            resources.ApplyResources(this.UnitHdr, "UnitHdr");
            this.UnitHdr.Name = "UnitHdr";
            this.UnitHdr.ReadOnly = true;
            // 
            // MonitorList
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.MonitorListGrd);
            this.Controls.Add(this.MonitorStatusTxt);
            this.Controls.Add(this.MonitorStatusItemLbl);
            this.Controls.Add(this.MonitorCycleLbl);
            this.Controls.Add(this.MonitorCycleItemLbl);
            this.Font = null;
            this.Name = "MonitorList";
            this.Load += new System.EventHandler(this.MonitorList_Load);
            this.Enter += new System.EventHandler(this.MonitorList_Enter);
            this.SizeChanged += new System.EventHandler(this.MonitorList_SizeChanged);
            ((System.ComponentModel.ISupportInitialize)(this.MonitorListGrd)).EndInit();
            this.monitorContextMenuStrip.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
