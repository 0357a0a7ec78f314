/*
 * Hosts one device's parameters in an editor: a tab per parameter group, with a leading ALL tab,
 * where the user edits set values, compares them with device, default or file values, moves them
 * to and from the device, imports or exports CSV and prints. Load gathers groups from the device's
 * parameter tree, prepends ALL, snapshots the designer grid layout and builds one
 * CompareSearchGridView per group. ParameterListDisplayCmpSearch then fills the rows, and it runs
 * again after every transfer, undo, redo and device change. The groups and tabpages lists are
 * indexed in step. Services come lazily from the editor frame, so the frame must be set before
 * Load runs.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Globalization;
using System.IO;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Draviria.Integration;
using Draviria.IntegrationDomain;
using Microsoft.VisualBasic.FileIO;
using System.Threading;
using Draviria.IntegrationViews.Commands;
using Draviria.Integration.Commands;
using System.ComponentModel;
using Draviria.IntegrationViews;
using Draviria.IntegrationUI.Properties;

namespace Draviria.IntegrationUI
{
    public partial class ParameterSet : UserControl, IEditorControl, ITransactionProvider,
      IFilePrintCommand, IParameterCommand, IParameterCompareToCurrentValueCommand, IParameterCompareToDefaultValueCommand,
      IParameterCompareToFileValueCommand, IParameterDownloadCommand, IParameterDownloadAllCommand, IParameterUploadCommand,
      IParameterUploadAllCommand, IParameterDownloadChangedCommand, IParameterImportCommand, IParameterExportCommand, IJumpableUri
    {
        /// <summary>
        /// Category under which comparison results are written, cleared and shown. MessageLog,
        /// ClearMessageLog and ShowMessageLog all pass this same name, so every compare command
        /// reuses and overwrites a single log page.
        /// </summary>
        public const string MessageLogCategory = "ParameterCompare";
        #region 変数
        /// <summary>
        /// Besides hosting the editor, the frame is returned by ServiceProvider, so every service
        /// lookup below depends on it. Until EditorFrame is assigned, Configuration, ObjectStore,
        /// MessageLogs and TransactionDomain all return null.
        /// </summary>
        private IEditorFrame mEditorFrame;  //mEditorFrameとIEditorFrameは同じEditorFrameのインスタンス

        /// <summary>
        /// This field and the next three are filled lazily by their properties. A value is cached
        /// only once a lookup returns non-null, so a lookup made before the frame exists is simply
        /// retried later.
        /// </summary>
        private IConfiguration mConfiguration;
        private IObjectStore mObjectStore;//IObjectStoreはObjectStoreのインターフェースのインスタンス
        private IMessageLogs2 mMessageLogs;
        private IMessageLog2 mMessageLog;
        /// <summary>
        /// Created on first use by the TransactionDomain property, which also attaches the undo and
        /// redo handlers. ParameterSet_Disposed closes it and clears it, and clears the object
        /// store's current domain only if it still points here.
        /// </summary>
        private ITransactionDomain mTransactionDomain;

        /// <summary>
        /// Groups in tab order. After CreateAllGroups, index 0 is the synthetic ALL group holding
        /// every parameter, and index i belongs with tabpages[i]. It is cleared and rebuilt after
        /// transfers and device changes.
        /// </summary>
        private List<ParameterDataGridView.parameterGroup> groups;
        private CultureInfo mCulture;
        /// <summary>
        /// Groups parsed from the last CSV read by GetImportParameter, for either an import or a
        /// file comparison. Each call replaces it, and it is left null when parsing fails or the
        /// file is rejected.
        /// </summary>
        List<inportParameterGroup> inports;
        /// <summary>
        /// Parallel to groups: entry i is the tab showing groups[i], or null once that group's tab
        /// was removed because no row of it was visible. A refresh recreates the tab in place when
        /// rows become visible again.
        /// </summary>
        private List<TabPage> tabpages;
        private IDevice mDevice = null;
        /// <summary>
        /// Grid row index where the next printed page resumes within the current tab. PrintPage
        /// advances it for every row it passes, including skipped rows, and resets it to 0 when it
        /// moves to the next selected tab.
        /// </summary>
        private int prntLine;
        /// <summary>
        /// Index into ClassificationTab.TabPages of the tab now being printed, taken from prntTabs.
        /// </summary>
        private int tabNo;
        /// <summary>
        /// Position within prntTabs of the tab now being printed. BeginPrint resets it to 0 and
        /// PrintPage advances it after a tab's rows run out.
        /// </summary>
        private int prntTabNo;
        /// <summary>
        /// Tab indices chosen for printing, reached through the PrntTabs property. ListPrintPreview
        /// reads its count after PrintSelectDialog closes and refuses to print when it is empty.
        /// </summary>
        private List<int> prntTabs;
        /// <summary>
        /// When set, PrintPage leaves out rows whose set value text equals the device value text
        /// (columns 2 and 3).
        /// </summary>
        private bool changePartFlag;
        /// <summary>
        /// When set, PrintPage leaves out rows whose set value text equals the default value text
        /// (columns 2 and 5).
        /// </summary>
        private bool changePart2Flag;
        /// <summary>
        /// Becomes true only at the end of ParameterSet_Load. The combo box handlers do not touch
        /// the grid or issue commands before then.
        /// </summary>
        private bool initFlag;
        /// <summary>
        /// Records that an automatic upload-all has been started for the current connection.
        /// OnlineStatusChanged schedules one only while this is false and clears it again when the
        /// device disconnects, so reconnecting triggers a fresh upload.
        /// </summary>
        private bool alluploadFlag;

        /// <summary>
        /// Set to Color.Empty at load. It serves as the unhighlighted background: pink mismatch
        /// colouring is removed by restoring it, and column 2 only turns pink while it still has
        /// this colour.
        /// </summary>
        private Color defBackColor;
        private Color defSelectionBackColor;
        /// <summary>
        /// Root of the jump URIs attached to comparison messages. It has the form "parameter:" plus
        /// the device's SystemTag, and escaped tab names and a parameter ID are appended to it.
        /// </summary>
        private string URI;
        /// <summary>
        /// Square icon built by UpdateFrameTitle when the device icon is not square. This control
        /// owns it and disposes it in ParameterSet_Disposed.
        /// </summary>
        private Icon mCreatedIcon;

        #endregion
        #region プロパティ

        /// <summary>
        /// Captured from the current thread on first read and kept afterwards. Its
        /// TextInfo.ListSeparator is the CSV delimiter for export, import and the Servo header
        /// check, so files written under one list separator only parse under the same one.
        /// </summary>
        public CultureInfo Culture
        {
            get
            {
                if (mCulture == null)
                {
                    mCulture = Thread.CurrentThread.CurrentCulture;
                }
                return mCulture;
            }
        }

        /// <summary>
        /// Exposed so that other code, such as the print selection dialog, can read the group list
        /// that backs the tabs.
        /// </summary>
        public List<ParameterDataGridView.parameterGroup> Groups { get => groups; set => groups = value; }
        public List<int> PrntTabs { get => prntTabs; set => prntTabs = value; }
        public List<TabPage> Tabpages { get => tabpages; set => tabpages = value; }

        #endregion

        #region フィールド
        /// <summary>
        /// Cleared at load for device type ids of 2000 and above. It hides the comment column in
        /// every grid, drops comments from export and import, and switches printing to a fixed
        /// layout with no comment column.
        /// </summary>
        private bool mCommentVisible = true;
        /// <summary>
        /// Position, size and column settings copied from the designer grid by GetGridParam. Every
        /// CompareSearchGridView takes its layout from this one object, and each grid also keeps a
        /// reference to it.
        /// </summary>
        GridDesignValue mGridDesignValue = new GridDesignValue();

        #endregion
        #region コンストラクタ・デストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ParameterSet(IDevice device)
        {
            initFlag = false;
            mDevice = device;
            // The device is dereferenced here, so a null device throws. SystemTag becomes part of
            // every jump URI this editor creates.
            URI = "parameter:" + device.SystemTag;
            tabpages = new List<TabPage>();
            prntTabs = new List<int>();
            changePartFlag = false;
            changePart2Flag = false;

            // Only the designer controls are created here. The per-group grids are built in
            // ParameterSet_Load, because they need the object store and transaction domain from
            // the editor frame.
            InitializeComponent();
        }
        #endregion

        #region イベント

        // パラメータ アップロード終了通知
        private void Configuration_UploadFinished(object sender, DeviceUploadDownloadFinishedEventArgs e)
        {
        }

        // パラメータ ダウンロード終了通知
        private void Configuration_DownloadFinished(object sender, DeviceUploadDownloadFinishedEventArgs e)
        {
        }

        /// <summary>
        /// Configuration raises this event for whichever device finished comparing. Only non-null
        /// results for this control's own device are written to the message log.
        /// </summary>
        private void Configuration_CompareFinished(object sender, DeviceCompareFinishedEventArgs e)
        {
            if (e.CompareResults != null)
                if (mDevice != null)
                    if (mDevice == e.Device)
                        CompareToCurrentDisp(e.CompareResults);
        }

        /// <summary>
        /// Rebuilds groups from the device's current parameter tree and refreshes the rows without
        /// rebuilding the tabs. It relies on the rebuilt groups having the same count and order as
        /// tabpages, because ParameterListDisplayCmpSearch reads both lists by the same index.
        /// </summary>
        private void mDevice_ParameterChanged(object sender, ParameterChangedEventArgs e)
        {
            groups.Clear();
            GetParameterGroups(mDevice.ParameterList, groups);//Getgroup
            CreateAllGroups();
            ParameterListDisplayCmpSearch();
        }

        /// <summary>
        /// Device取得
        /// </summary>
        /// <value></value>
        public IDevice Device
        {
            get { return mDevice; }
        }

        /// <summary>
        /// Order matters here. Groups must exist before the tab sizes and grids are set up, the
        /// designer layout must be captured by GetGridParam before HederDisplayCmpSearch copies it,
        /// and the rows are filled only after the grids exist.
        /// </summary>
        private void ParameterSet_Load(object sender, EventArgs e)
        {
            // A device already online at load is counted as handled. A later online notice then
            // does not schedule a second upload-all; the load-time upload is started at the end of
            // this method.
            if (mDevice.IsConnected == false)
            {
                alluploadFlag = false;
            }
            else
            {
                alluploadFlag = true;
            }
            // パラメータ変更イベント登録
            mDevice.ParameterChanged += new EventHandler<ParameterChangedEventArgs>(mDevice_ParameterChanged);
            // プロパティ通知インターフェース登録
            mDevice.PropertyChanged += new EventHandler<PropertyChangedEventArgs>(mDevice_PropertyChanged);

            // デバイスオンライン・オフライン通知を登録
            Configuration.OnlineStatusChanged += new EventHandler<OnlineStatusChangedEventArgs>(Configuration_OnlineStatusChanged);
            // These subscriptions go through the Configuration property, which needs the editor
            // frame, so the frame must be assigned before Load. ParameterSet_Disposed removes each
            // handler added here.
            Configuration.DownloadFinished += new EventHandler<DeviceUploadDownloadFinishedEventArgs>(Configuration_DownloadFinished);
            Configuration.UploadFinished += new EventHandler<DeviceUploadDownloadFinishedEventArgs>(Configuration_UploadFinished);

            Configuration.CompareFinished += new EventHandler<DeviceCompareFinishedEventArgs>(Configuration_CompareFinished);

            // Unhooks the device and configuration events when the control is disposed, so the
            // device does not keep calling into a closed editor.
            Disposed += ParameterSet_Disposed;

            //comboBox
            SetDataComboBox.Visible = false;

            // Kept in step later by mDevice_PropertyChanged when DisplayName changes. PrintPage
            // and the comparison messages also read this label's text.
            DeviceNameLbl.Text = mDevice.DisplayName;
            //Set groups
            groups = new List<ParameterDataGridView.parameterGroup>();
            groups.Clear();
            GetParameterGroups(mDevice.ParameterList, groups);//Getgroup

            ClassificationTab.Top = 25;
            ClassificationTab.Left = 10;
            // DeviceTypeId is parsed as a decimal, so an id that is not numeric throws
            // FormatException out of Load. Ids of 2000 or more get an 810-wide tab, a 35-pixel
            // unit column and no comment column; smaller ids get a 910-wide tab.
            if (2000m <= decimal.Parse(mDevice.Information.DeviceTypeId))
            {
                ClassificationTab.Width = 810;
                ParameterListGrd.Columns[4].Width = 35;
                mCommentVisible = false;
            }
            else
            {
                ClassificationTab.Width = 910;
            }
            ClassificationTab.Height = 310;

            // ALL is inserted only after the tree has been walked, so it lands at index 0 and maps
            // to the designer's first tab page.
            CreateAllGroups();

            // Must run before HederDisplayCmpSearch. It reads the designer grid's widths after the
            // unit column may have been narrowed above, and ColItemList is appended to, so it is
            // called once.
            GetGridParam();
            HederDisplayCmpSearch();
            ParameterListDisplayCmpSearch();
            SizeChange();

            // Leaves the designer grid with at least one row.
            if (ParameterListGrd.RowCount <= 0)
            {
                ParameterListGrd.RowCount = 1;
            }
            defBackColor = System.Drawing.Color.Empty;
            defSelectionBackColor = System.Drawing.Color.Empty;
            // From here on, the combo box handlers act on the grid.
            initFlag = true;

            //load時にAllアップロード実行を追加
            if ((mDevice.IsConnected) && (2000m <= decimal.Parse(mDevice.Information.DeviceTypeId)))
            {
                // The upload-all waits for a 100 ms timer tick instead of running inline, so it
                // starts from the message loop after Load has returned. The tick handler stops the
                // timer first, so the upload runs once.
                FormLoadAllUploadTimer.Interval = 100;
                FormLoadAllUploadTimer.Start();
            }

            // The designer grid only served as the source of GetGridParam's layout. Disposing it
            // also removes it from the first tab page, which leaves the CompareSearchGridView
            // added there as that page's grid.
            ParameterListGrd.Dispose();
        }

        private void FormLoadAllUploadTimer_Tick(object sender, EventArgs e)
        {
            // Stopped before the upload, because ParameterUploadAll shows a modal dialog and the
            // timer would otherwise keep firing during it.
            FormLoadAllUploadTimer.Stop();
            ParameterUploadAll();
        }

        /// <summary>
        /// Configuration may raise this event off the UI thread. In that case the method marshals
        /// itself onto the UI thread with Invoke and returns, then runs again there, where the
        /// timer and flags can be touched.
        /// </summary>
        public void Configuration_OnlineStatusChanged(object sender, OnlineStatusChangedEventArgs e)
        {
            MethodInvoker mi = null;
            if (this.InvokeRequired)
            {
                if (mi == null)
                {
                    mi = delegate
                    {
                        Configuration_OnlineStatusChanged(sender, e);
                    };
                }
                Invoke(mi);
                return;
            }

            // Mirrors the load-time rule. A change to connected starts the deferred upload-all
            // once, and only for this device with a type id of 2000 or more; a disconnect re-arms
            // it.
            if (e.Device == mDevice)
            {
                if (e.Device.IsConnected)
                {
                    if (alluploadFlag == false)
                    {
                        if (2000m <= decimal.Parse(e.Device.Information.DeviceTypeId))
                        {
                            alluploadFlag = true;
                            FormLoadAllUploadTimer.Interval = 100;
                            FormLoadAllUploadTimer.Start();
                        }
                    }
                }
                else
                {
                    alluploadFlag = false;
                }
            }
        }

        /// <summary>
        /// Used by the load and online timer. Unlike uploadAllParameters, it first activates the
        /// editor frame and shows no message on success. The progress dialog blocks until the
        /// upload ends or is cancelled, and the groups and rows are rebuilt in either case.
        /// </summary>
        private void ParameterUploadAll()
        {
            try
            {
                mEditorFrame.Activate();
                Configuration.PrepareToUploadDownload();
                Configuration.UploadAllParameters(mDevice);
                ProgressDialog pd = new ProgressDialog(mDevice, Draviria.IntegrationUI.Properties.Messages.UpLoadMessage, true);
                DialogResult result = pd.ShowDialog();
                if (result == System.Windows.Forms.DialogResult.Cancel)
                {
                    Configuration.CancelUploadDownload(mDevice);
                    MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.UploadCancelMessage);
                }
                // The upload may have changed values and statuses, so groups are rebuilt from the
                // device and ALL is re-prepended before the rows are refreshed.
                groups.Clear();
                GetParameterGroups(mDevice.ParameterList, groups);//Getgroup
                CreateAllGroups();
                ParameterListDisplayCmpSearch();
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }
        // 自身のParameterSetが閉じた時(このイベントハンドラが呼ばれた時)の処理
        private void ParameterSet_Disposed(object sender, EventArgs e)
        {
            // パラメータ変更イベント解除
            mDevice.ParameterChanged -= new EventHandler<ParameterChangedEventArgs>(mDevice_ParameterChanged);
            // プロパティ通知インターフェース解除
            mDevice.PropertyChanged -= new EventHandler<PropertyChangedEventArgs>(mDevice_PropertyChanged);
            // デバイスオンライン・オフライン通知解除
            Configuration.OnlineStatusChanged -= new EventHandler<OnlineStatusChangedEventArgs>(Configuration_OnlineStatusChanged);
            // Removing with a newly built delegate still detaches the handler added in Load,
            // because delegate equality compares the target and the method.
            Configuration.DownloadFinished -= new EventHandler<DeviceUploadDownloadFinishedEventArgs>(Configuration_DownloadFinished);
            Configuration.UploadFinished -= new EventHandler<DeviceUploadDownloadFinishedEventArgs>(Configuration_UploadFinished);
            Configuration.CompareFinished -= new EventHandler<DeviceCompareFinishedEventArgs>(Configuration_CompareFinished);

            try
            {
                // Closing happens only if the domain was ever created, which needs an object store
                // from the frame.
                if (mTransactionDomain != null)
                {
                    mTransactionDomain.Close();
                    IObjectStore objectStore = this.ObjectStore;
                    if (objectStore != null)
                    {
                        // Command実行中にParameterSetが閉じられることがあるので、
                        // mObjectStore.CurrentTransactionDomain を無条件でnullにしては
                        // 不具合を生じるので、その対策
                        if (objectStore.CurrentTransactionDomain == mTransactionDomain)
                        {
                            objectStore.CurrentTransactionDomain = null;
                        }
                    }
                    // Cleared so that a later read of TransactionDomain would build a new domain
                    // instead of returning the closed one.
                    mTransactionDomain = null;
                }

                // 必要に応じて作成したアイコンを開放
                if (mCreatedIcon != null)
                {
                    // Only an icon built by UpdateFrameTitle is disposed here. The device's own
                    // icon belongs to the device.
                    mCreatedIcon.Dispose();
                    mCreatedIcon = null;
                }
            }
            catch (Exception ex)
            {
                // Exceptionが発生しても何も処理を行わない
                Tracing.TraceEventError(0, ex.Message);
            }
        }

        private void mDevice_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            try
            {
                // Only DisplayName is acted on. It updates both the frame caption and the device
                // name label, and that label is what printing and comparisons show.
                if(e.PropertyName == "DisplayName")
                {
                    UpdateFrameTitle();

                    // ParameterSetのタグ名変更イベントハンドラ
                    DeviceNameLbl.Text = mDevice.DisplayName;
                }
            }
            catch (Exception ex)
            {
                // Exceptionが発生しても何も処理を行わない
                Tracing.TraceEventError(0, ex.Message);
            }
        }

        /// <summary>
        /// Undo時の処理
        /// </summary>
        /// <param name="sender">イベント元</param>
        /// <param name="e">UndoRedoイベントパラメータ</param>
        private void TransactionDomain_UndoneTransaction(object sender, UndoRedoEventArgs e)
        {
            // Takes the undone command's entries and writes each parameter's PreviousValue back to
            // the device. Undo of any other command type just refreshes the grid. Errors are only
            // traced, so a failed undo leaves the display as it was.
            try
            {
                SetParameterValueCommand cmd = e.Transaction.Command as SetParameterValueCommand;
                if (cmd != null)
                {
                    List<ParameterSettingValue> paramVaules = new List<ParameterSettingValue>();

                    foreach (ParameterSettingValueForCommand item in cmd.ParameterSettingValues)
                    {
                        ParameterSettingValueForCommand pSettingValueForCommand = item;
                        ParameterSettingValue paramVaule = new ParameterSettingValue();
                        paramVaule.Parameter = pSettingValueForCommand.SettingValue.Parameter;
                        paramVaule.Value = pSettingValueForCommand.PreviousValue;
                        paramVaules.Add(paramVaule);
                    }

                    // Sends the whole list to the device in one call, restoring every value the
                    // command had changed in a single step.
                    mDevice.SetParameter(paramVaules, false);
                }
                ParameterListDisplayCmpSearch();
            }
            catch (Exception ex)
            {
                // Exceptionが発生しても何も処理を行わない
                Tracing.TraceEventError(0, ex.Message);
            }
        }

        /// <summary>
        /// Redo時の処理
        /// </summary>
        /// <param name="sender">イベント元</param>
        /// <param name="e">UndoRedoイベントパラメータ</param>
        private void TransactionDomain_RedoneTransaction(object sender, UndoRedoEventArgs e)
        {
            // Same as undo, except that each entry's SettingValue.Value, the value the command
            // set, is written to the device again.
            try
            {
                SetParameterValueCommand cmd = e.Transaction.Command as SetParameterValueCommand;
                if (cmd != null)
                {
                    List<ParameterSettingValue> paramVaules = new List<ParameterSettingValue>();

                    foreach (ParameterSettingValueForCommand item in cmd.ParameterSettingValues)
                    {
                        ParameterSettingValueForCommand pSettingValueForCommand = item;
                        ParameterSettingValue paramVaule = new ParameterSettingValue();
                        paramVaule.Parameter = pSettingValueForCommand.SettingValue.Parameter;
                        paramVaule.Value = pSettingValueForCommand.SettingValue.Value;
                        paramVaules.Add(paramVaule);
                    }

                    mDevice.SetParameter(paramVaules, false);
                }
                ParameterListDisplayCmpSearch();
            }
            catch (Exception ex)
            {
                // Exceptionが発生しても何も処理を行わない
                Tracing.TraceEventError(0, ex.Message);
            }
        }

        #endregion

        #region メソッド
        /// <summary>
        /// Earlier layout routine built on the plain ParameterDataGridView. Tab 0 reuses the
        /// designer page and grid, renamed after the first group. Every other group gets a new grid
        /// with columns copied from the designer grid and a new tab page, and each page added is
        /// recorded in tabpages.
        /// </summary>
        private void HederDisplay()
        {
            int i;
            Point p;
            p = new Point();
            p.X = ClassificationTab.Left;
            p.Y = ClassificationTab.Top;

            tabpages.Clear();
            // With no groups, both the tab control and the designer grid are hidden.
            if (0 < groups.Count)
            {
                for (i = 0; i < groups.Count; i++)
                {
                    ParameterDataGridView grd;
                    if (i == 0)
                    {
                        tabpages.Add(ClassificationTab.TabPages[0]);
                        ClassificationTab.TabPages[0].Name = groups[i].groupName;
                        ClassificationTab.TabPages[0].Text = groups[i].groupName;
                        grd = ParameterListGrd;
                        grd.Init(p, ClassificationTab, SetDataComboBox, groups[i], ObjectStore, TransactionDomain, mDevice);
                        //header
                        grd.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[6].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[7].SortMode = DataGridViewColumnSortMode.NotSortable;

                        //view
                        grd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                        grd.AllowUserToAddRows = false;
                        grd.AllowUserToDeleteRows = false;
                        grd.AllowUserToResizeRows = false;
                        grd.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;

                        //Event
                        grd.MouseClick += new MouseEventHandler(ParameterSet_MouseClick);
                    }
                    else
                    {
                        // New grids copy the designer grid's position, size and per-column header,
                        // width and read-only flags, so every tab lines up with the first.
                        grd = new ParameterDataGridView();

                        grd.Init(p, ClassificationTab, SetDataComboBox, groups[i], ObjectStore, TransactionDomain, mDevice);

                        string groupName = groups[i].groupName;
                        TabPage tabpage = new TabPage(groupName);

                        grd.Top = ParameterListGrd.Top;
                        grd.Left = ParameterListGrd.Left;
                        grd.Width = ParameterListGrd.Width;
                        grd.Height = ParameterListGrd.Height;
                        grd.RowHeadersVisible = false;

                        //header
                        grd.Columns.Add("DataIDHdr", ParameterListGrd.Columns[0].HeaderText);
                        grd.Columns[0].Width = ParameterListGrd.Columns[0].Width;
                        grd.Columns[0].ReadOnly = ParameterListGrd.Columns[0].ReadOnly;
                        grd.Columns.Add("DataNameHdr", ParameterListGrd.Columns[1].HeaderText);
                        grd.Columns[1].Width = ParameterListGrd.Columns[1].Width;
                        grd.Columns[1].ReadOnly = ParameterListGrd.Columns[1].ReadOnly;
                        grd.Columns.Add("SetDataHdr", ParameterListGrd.Columns[2].HeaderText);
                        grd.Columns[2].Width = ParameterListGrd.Columns[2].Width;
                        grd.Columns[2].ReadOnly = ParameterListGrd.Columns[2].ReadOnly;
                        grd.Columns.Add("DeviceDataHdr", ParameterListGrd.Columns[3].HeaderText);
                        grd.Columns[3].Width = ParameterListGrd.Columns[3].Width;
                        grd.Columns[3].ReadOnly = ParameterListGrd.Columns[3].ReadOnly;
                        grd.Columns.Add("UnitHdr", ParameterListGrd.Columns[4].HeaderText);
                        grd.Columns[4].Width = ParameterListGrd.Columns[4].Width;
                        grd.Columns[4].ReadOnly = ParameterListGrd.Columns[4].ReadOnly;
                        grd.Columns.Add("DefaultDataHdr", ParameterListGrd.Columns[5].HeaderText);
                        grd.Columns[5].Width = ParameterListGrd.Columns[5].Width;
                        grd.Columns[5].ReadOnly = ParameterListGrd.Columns[5].ReadOnly;
                        grd.Columns.Add("RangeHdr", ParameterListGrd.Columns[6].HeaderText);
                        grd.Columns[6].Width = ParameterListGrd.Columns[6].Width;
                        grd.Columns[6].ReadOnly = ParameterListGrd.Columns[6].ReadOnly;
                        grd.Columns.Add("CommentHdr", ParameterListGrd.Columns[7].HeaderText);
                        grd.Columns[7].Width = ParameterListGrd.Columns[7].Width;
                        grd.Columns[7].ReadOnly = ParameterListGrd.Columns[7].ReadOnly;
                        // Column 7 holds the comment, shown only when mCommentVisible.
                        grd.Columns[7].Visible = mCommentVisible;
                        //sort
                        grd.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[6].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[7].SortMode = DataGridViewColumnSortMode.NotSortable;

                        //view
                        grd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                        grd.AllowUserToAddRows = false;
                        grd.AllowUserToDeleteRows = false;
                        grd.AllowUserToResizeRows = false;
                        grd.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;

                        //Event
                        grd.MouseClick += new MouseEventHandler(ParameterSet_MouseClick);

                        tabpage.Controls.Add(grd);
                        ClassificationTab.TabPages.Add(tabpage);
                        tabpages.Add(tabpage);
                    }
                }
            }
            else
            {
                ClassificationTab.Visible = false;
                ParameterListGrd.Visible = false;
            }
        }

        /// <summary>
        /// Fills each group's plain grid row by row. A cell's value or style is assigned only when
        /// it differs from what the cell already holds, so rows that have not changed are left as
        /// they are. Tab pages are recreated or removed as groups gain or lose visible rows.
        /// </summary>
        private void ParameterListDisplay()
        {
            int i, j, tabSt, noVisible;
            ParameterDataGridView grd;
            ParameterDataGridView.parameterGroup grp;
            Point p;

            if (0 < groups.Count)
            {
                tabSt = 0;
                for (i = 0; i < groups.Count; i++)
                {
                    grp = groups[i];
                    // A null slot means this group's tab had been removed. It is rebuilt and
                    // inserted at tabSt, the number of tabs kept before it, which keeps the tab
                    // order. For example, with groups 0, 1 and 2 and tab 1 removed, tab 1 is put
                    // back at index 1 right after ALL.
                    if (tabpages[i] == null)
                    {
                        p = new Point();
                        p.X = ClassificationTab.Left;
                        p.Y = ClassificationTab.Top;

                        grd = new ParameterDataGridView();
                        grd.Init(p, ClassificationTab, SetDataComboBox, grp, ObjectStore, TransactionDomain, mDevice);

                        string groupName = grp.groupName;
                        TabPage tabpage = new TabPage(groupName);

                        grd.Top = ParameterListGrd.Top;
                        grd.Left = ParameterListGrd.Left;
                        grd.Width = ParameterListGrd.Width;
                        grd.Height = ParameterListGrd.Height;
                        grd.RowHeadersVisible = false;

                        //header
                        grd.Columns.Add("DataIDHdr", ParameterListGrd.Columns[0].HeaderText);
                        grd.Columns[0].Width = ParameterListGrd.Columns[0].Width;
                        grd.Columns[0].ReadOnly = ParameterListGrd.Columns[0].ReadOnly;
                        grd.Columns.Add("DataNameHdr", ParameterListGrd.Columns[1].HeaderText);
                        grd.Columns[1].Width = ParameterListGrd.Columns[1].Width;
                        grd.Columns[1].ReadOnly = ParameterListGrd.Columns[1].ReadOnly;
                        grd.Columns.Add("SetDataHdr", ParameterListGrd.Columns[2].HeaderText);
                        grd.Columns[2].Width = ParameterListGrd.Columns[2].Width;
                        grd.Columns[2].ReadOnly = ParameterListGrd.Columns[2].ReadOnly;
                        grd.Columns.Add("DeviceDataHdr", ParameterListGrd.Columns[3].HeaderText);
                        grd.Columns[3].Width = ParameterListGrd.Columns[3].Width;
                        grd.Columns[3].ReadOnly = ParameterListGrd.Columns[3].ReadOnly;
                        grd.Columns.Add("UnitHdr", ParameterListGrd.Columns[4].HeaderText);
                        grd.Columns[4].Width = ParameterListGrd.Columns[4].Width;
                        grd.Columns[4].ReadOnly = ParameterListGrd.Columns[4].ReadOnly;
                        grd.Columns.Add("DefaultDataHdr", ParameterListGrd.Columns[5].HeaderText);
                        grd.Columns[5].Width = ParameterListGrd.Columns[5].Width;
                        grd.Columns[5].ReadOnly = ParameterListGrd.Columns[5].ReadOnly;
                        grd.Columns.Add("RangeHdr", ParameterListGrd.Columns[6].HeaderText);
                        grd.Columns[6].Width = ParameterListGrd.Columns[6].Width;
                        grd.Columns[6].ReadOnly = ParameterListGrd.Columns[6].ReadOnly;
                        grd.Columns.Add("CommentHdr", ParameterListGrd.Columns[7].HeaderText);
                        grd.Columns[7].Width = ParameterListGrd.Columns[7].Width;
                        grd.Columns[7].ReadOnly = ParameterListGrd.Columns[7].ReadOnly;
                        grd.Columns[7].Visible = mCommentVisible;
                        //sort
                        grd.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[6].SortMode = DataGridViewColumnSortMode.NotSortable;
                        grd.Columns[7].SortMode = DataGridViewColumnSortMode.NotSortable;

                        //view
                        grd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                        grd.AllowUserToAddRows = false;
                        grd.AllowUserToDeleteRows = false;
                        grd.AllowUserToResizeRows = false;
                        grd.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;

                        tabpage.Controls.Add(grd);
                        ClassificationTab.TabPages.Insert(tabSt, tabpage);
                        tabpages[i] = tabpage;
                    }
                    else
                    {
                        // An existing page's first child is taken as its grid, which is how this
                        // method builds its own pages.
                        grd = (ParameterDataGridView)tabpages[i].Controls[0];
                    }

                    grd.ParameterGroup = grp;

                    if (grp.parameters != null)
                    {
                        if (0 < grp.parameters.Count)
                        {
                            // RowCount follows the parameter count, so row j always shows
                            // parameter j of the group.
                            if (grd.RowCount != grp.parameters.Count)
                            {
                                grd.RowCount = grp.parameters.Count;
                            }

                            // Counts rows left visible, meaning every status except Empty. A
                            // non-ALL group whose count stays 0 loses its tab below.
                            noVisible = 0;
                            for (j = 0; j < grp.parameters.Count; j++)
                            {
                                // パラメータのIDをセット
                                if (grd[0, j].Value == null || !grd[0, j].Value.ToString().Equals(grp.parameters[j].Name))
                                {
                                    grd[0, j].Value = grp.parameters[j].Name;
                                }
                                // パラメータの名称をセット
                                if (grd[1, j].Value == null || !grd[1, j].Value.ToString().Equals(grp.parameters[j].Descriptor))
                                {
                                    grd[1, j].Value = grp.parameters[j].Descriptor;
                                }

                                if (grd[2, j].Value == null || !grd[2, j].Value.ToString().Equals(grp.parameters[j].ValueString))
                                {
                                    // The stored text is trimmed, while the comparison above uses
                                    // the untrimmed string. A value with surrounding spaces is
                                    // therefore written again on each refresh, to the same trimmed
                                    // text.
                                    grd[2, j].Value = grp.parameters[j].ValueString.Trim();
                                }

                                //parameters status Empty = invisible
                                if (grp.parameters[j].Status == ParameterStatuses.Empty)
                                {
                                    // Status decides how column 2 looks. Empty hides the row,
                                    // Changed paints it gold, Error paints it crimson, and any
                                    // other status copies column 1's colours onto column 2.
                                    grd.Rows[j].Visible = false;
                                }
                                else if (grp.parameters[j].Status == ParameterStatuses.Changed)
                                {
                                    grd.Rows[j].Visible = true;
                                    if (!grd[2, j].Style.BackColor.Equals(Color.Gold))
                                    {
                                        grd[2, j].Style.BackColor = Color.Gold;
                                    }
                                    if (!grd[2, j].Style.SelectionBackColor.Equals(Color.Gold))
                                    {
                                        grd[2, j].Style.SelectionBackColor = Color.Gold;
                                    }
                                    noVisible++;
                                }
                                else if (grp.parameters[j].Status == ParameterStatuses.Error)
                                {
                                    grd.Rows[j].Visible = true;
                                    if (!grd[2, j].Style.BackColor.Equals(Color.Crimson))
                                    {
                                        grd[2, j].Style.BackColor = Color.Crimson;
                                    }
                                    if (!grd[2, j].Style.SelectionBackColor.Equals(Color.Crimson))
                                    {
                                        grd[2, j].Style.SelectionBackColor = Color.Crimson;
                                    }
                                    noVisible++;
                                }
                                else
                                {
                                    grd.Rows[j].Visible = true;
                                    if (!grd[2, j].Style.BackColor.Equals(grd[1, j].Style.BackColor))
                                    {
                                        grd[2, j].Style.BackColor = grd[1, j].Style.BackColor;
                                    }
                                    if (!grd[2, j].Style.SelectionBackColor.Equals(grd[1, j].Style.SelectionBackColor))
                                    {
                                        grd[2, j].Style.SelectionBackColor = grd[1, j].Style.SelectionBackColor;
                                    }
                                    noVisible++;
                                }

                                //parameters check 
                                if (!grp.parameters[j].CurrentValueString.Equals(grp.parameters[j].ValueString))
                                {
                                    // When the set value text differs from the device value text,
                                    // the whole row turns light pink. Column 2 turns pink only
                                    // while it still has the default background, so a gold or
                                    // crimson status stays visible. downloadParameters later uses
                                    // this pink in column 0 to pick out changed rows.
                                    if (!grd[0, j].Style.BackColor.Equals(Color.LightPink))
                                    {
                                        grd[0, j].Style.BackColor = Color.LightPink;
                                        grd[1, j].Style.BackColor = Color.LightPink;
                                        if (grd[2, j].Style.BackColor.Equals(defBackColor))
                                        {
                                            grd[2, j].Style.BackColor = Color.LightPink;
                                        }
                                        grd[3, j].Style.BackColor = Color.LightPink;
                                        grd[4, j].Style.BackColor = Color.LightPink;
                                        grd[5, j].Style.BackColor = Color.LightPink;
                                        grd[6, j].Style.BackColor = Color.LightPink;
                                        grd[7, j].Style.BackColor = Color.LightPink;
                                    }
                                    if (!grd[0, j].Style.SelectionBackColor.Equals(Color.LightPink))
                                    {
                                        grd[0, j].Style.SelectionBackColor = Color.LightPink;
                                        grd[1, j].Style.SelectionBackColor = Color.LightPink;
                                        if (grd[2, j].Style.SelectionBackColor.Equals(defSelectionBackColor))
                                        {
                                            grd[2, j].Style.SelectionBackColor = Color.LightPink;
                                        }
                                        grd[3, j].Style.SelectionBackColor = Color.LightPink;
                                        grd[4, j].Style.SelectionBackColor = Color.LightPink;
                                        grd[5, j].Style.SelectionBackColor = Color.LightPink;
                                        grd[6, j].Style.SelectionBackColor = Color.LightPink;
                                        grd[7, j].Style.SelectionBackColor = Color.LightPink;
                                    }
                                }
                                else
                                {
                                    // Clears the pink again once the values match. Column 2 is
                                    // reset only if it was pink, so a status colour is kept.
                                    if (!grd[0, j].Style.BackColor.Equals(defBackColor))
                                    {
                                        grd[0, j].Style.BackColor = defBackColor;
                                        grd[1, j].Style.BackColor = defBackColor;
                                        if (grd[2, j].Style.BackColor.Equals(Color.LightPink))
                                        {
                                            grd[2, j].Style.BackColor = defBackColor;
                                        }
                                        grd[3, j].Style.BackColor = defBackColor;
                                        grd[4, j].Style.BackColor = defBackColor;
                                        grd[5, j].Style.BackColor = defBackColor;
                                        grd[6, j].Style.BackColor = defBackColor;
                                        grd[7, j].Style.BackColor = defBackColor;
                                    }
                                    if (!grd[0, j].Style.SelectionBackColor.Equals(defSelectionBackColor))
                                    {
                                        grd[0, j].Style.SelectionBackColor = defSelectionBackColor;
                                        grd[1, j].Style.SelectionBackColor = defSelectionBackColor;
                                        if (grd[2, j].Style.SelectionBackColor.Equals(Color.LightPink))
                                        {
                                            grd[2, j].Style.SelectionBackColor = defSelectionBackColor;
                                        }
                                        grd[3, j].Style.SelectionBackColor = defSelectionBackColor;
                                        grd[4, j].Style.SelectionBackColor = defSelectionBackColor;
                                        grd[5, j].Style.SelectionBackColor = defSelectionBackColor;
                                        grd[6, j].Style.SelectionBackColor = defSelectionBackColor;
                                        grd[7, j].Style.SelectionBackColor = defSelectionBackColor;
                                    }
                                }

                                // A writable parameter with a non-empty standard value list gets a
                                // read-only cell; its choice goes through SetDataComboBox, and
                                // selectionChangeCommitted writes it into column 2. Writable
                                // parameters without such a list are typed straight into the cell.
                                // Parameters without write access are read-only and drawn green.
                                if (grp.parameters[j].ValueWriteAccess == true)
                                {
                                    if (grp.parameters[j].StandardValues != null)
                                    {
                                        if (0 < grp.parameters[j].StandardValues.Count)
                                        {
                                            if (!grd[2, j].ReadOnly)
                                            {
                                                grd[2, j].ReadOnly = true;
                                            }
                                        }
                                        else
                                        {
                                            if (grd[2, j].ReadOnly)
                                            {
                                                grd[2, j].ReadOnly = false;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        if (grd[2, j].ReadOnly)
                                        {
                                            grd[2, j].ReadOnly = false;
                                        }
                                    }
                                    if (!grd[2, j].Style.ForeColor.Equals(grd[0, j].Style.ForeColor))
                                    {
                                        grd[2, j].Style.ForeColor = grd[0, j].Style.ForeColor;
                                    }
                                    if (!grd[2, j].Style.SelectionForeColor.Equals(grd[0, j].Style.SelectionForeColor))
                                    {
                                        grd[2, j].Style.SelectionForeColor = grd[0, j].Style.SelectionForeColor;
                                    }
                                }
                                else
                                {
                                    if (!grd[2, j].ReadOnly)
                                    {
                                        grd[2, j].ReadOnly = true;
                                    }
                                    if (!grd[2, j].Style.ForeColor.Equals(Color.Green))
                                    {
                                        grd[2, j].Style.ForeColor = Color.Green;
                                    }
                                    if (!grd[2, j].Style.SelectionForeColor.Equals(Color.Green))
                                    {
                                        grd[2, j].Style.SelectionForeColor = Color.Green;
                                    }
                                }

                                //デバイス値
                                if (grd[3, j].Value == null || !grd[3, j].Value.ToString().Equals(grp.parameters[j].CurrentValueString))
                                {
                                    // Column 3 shows the device's current value, the value that
                                    // the pink mismatch test above compares against.
                                    grd[3, j].Value = grp.parameters[j].CurrentValueString.Trim();
                                }

                                //単位
                                if (grd[4, j].Value == null || !grd[4, j].Value.ToString().Equals(grp.parameters[j].UnitString))
                                {
                                    grd[4, j].Value = grp.parameters[j].UnitString;
                                }

                                //default
                                if (grd[5, j].Value == null || !grd[5, j].Value.ToString().Equals(grp.parameters[j].DefaultValueString))
                                {
                                    grd[5, j].Value = grp.parameters[j].DefaultValueString.Trim();
                                }
                                
                                // A parameter with standard values shows no range text, since its
                                // allowed values are the list itself.
                                if (grp.parameters[j].StandardValues != null && grp.parameters[j].StandardValues.Count > 0)
                                {
                                    if (grd[6, j].Value == null || !grd[6, j].Value.ToString().Equals(""))
                                    {
                                        grd[6, j].Value = "";
                                    }
                                }
                                else
                                {
                                    //RangeHdr
                                    if (grd[6, j].Value == null || !grd[6, j].Value.ToString().Equals(grp.parameters[j].RangesString))
                                    {
                                        grd[6, j].Value = grp.parameters[j].RangesString.Trim();
                                    }
                                }

                                //comment
                                if (grd[7, j].Value == null || !grd[7, j].Value.ToString().Equals(grp.parameters[j].Comment))
                                {
                                    grd[7, j].Value = grp.parameters[j].Comment;
                                }
                            }
                            // The ALL tab at index 0 is never removed. Any other tab with no
                            // visible rows is taken out of the control, its grid is disposed and
                            // its slot is set to null, so a later refresh can rebuild it at the
                            // right position.
                            if (i != 0 && noVisible == 0)
                            {
                                ClassificationTab.TabPages.Remove(tabpages[i]);
                                ((ParameterDataGridView)tabpages[i].Controls[0]).Dispose();
                                tabpages[i] = null;
                            }
                            else
                            {
                                // Counts the tabs kept so far, which is the insert position for
                                // the next tab that has to be recreated.
                                tabSt++;
                            }
                        }
                    }
                }
            }

            // 最初のタブのコンボボックスを表示するかしないかのバグ対応
            ParameterDataGridView tempGrd = (ParameterDataGridView)ClassificationTab.TabPages[ClassificationTab.SelectedIndex].Controls[0];
            tempGrd.DisplayComboBox(true);
        }


        /// <summary>
        /// Prepends the ALL group, which holds every parameter from the other groups in their
        /// order. For example, groups A with 3 parameters and B with 2 become ALL with 5, then A,
        /// then B. Each call inserts another ALL, so it must run once after each clear-and-refill
        /// of groups.
        /// </summary>
        private void CreateAllGroups()
        {
            ParameterDataGridView.parameterGroup all = new ParameterDataGridView.parameterGroup();
            all.groupName = "ALL";
            all.printSelectFlag = false;
            all.parameters = new List<IParameter>();
            groups.Insert(0, all);
            for (int i = 1; i < groups.Count; i++)
            {
                // Safe on the collected groups, because GetParameterGroups only adds groups whose
                // parameter list is non-null and non-empty.
                for (int j = 0; j < groups[i].parameters.Count; j++)
                {
                    groups[0].parameters.Add(groups[i].parameters[j]);
                }
            }
        }

        /// <summary>
        /// Records the designer grid's position, size and the header, width and read-only flag of
        /// all eight columns into mGridDesignValue. Every CompareSearchGridView is laid out from
        /// this record, and columns are looked up later by index 0 to 7.
        /// </summary>
        private void GetGridParam()
        {
            mGridDesignValue.Top = ParameterListGrd.Top;
            mGridDesignValue.Left = ParameterListGrd.Left;
            if (mCommentVisible)
            {
                // With the comment column shown, grids are made 100 pixels wider than the designer
                // grid to leave room for it.
                mGridDesignValue.Width = ParameterListGrd.Width + 100;
            }
            else
            {
                mGridDesignValue.Width = ParameterListGrd.Width;
            }
            mGridDesignValue.Height = ParameterListGrd.Height;
            foreach (DataGridViewColumn item in ParameterListGrd.Columns)
            {
                DataGridViewColumn col = item;
                DesignerColItem cs = new DesignerColItem();
                cs.HeaderText = col.HeaderText;
                cs.Width = col.Width;
                cs.ReadOnly = col.ReadOnly;

                mGridDesignValue.ColItemList.Add(cs);
            }
        }

        /// <summary>
        /// Creates one CompareSearchGridView per group, each with its own search control and
        /// compare button placed at fixed positions on its page. Group 0 (ALL) goes onto the
        /// designer's first page and the others onto new pages; each page is recorded in tabpages
        /// at the group's index.
        /// </summary>
        private void HederDisplayCmpSearch()
        {

            int i;
            // 表示表のタブタイルを設定する
            Point p = new Point();
            p.X = ClassificationTab.Left;
            p.Y = ClassificationTab.Top;
            tabpages.Clear();   // Page情報リセット
            // With no groups, the tab control is hidden and no grids are built.
            // ParameterListDisplayCmpSearch also returns early in that case.
            if (groups.Count == 0)
            {
                ClassificationTab.Visible = false;
                return;
            }
            for (i = 0; i < groups.Count; i++)
            {
                CompareSearchGridView grd;

                CompareButton compBtn = new CompareButton();
                compBtn.Location = new Point(464, 2);
                SearchCtrl searchCtrl = new SearchCtrl();
                searchCtrl.Location = new Point(548, 3);
                grd = new CompareSearchGridView(searchCtrl, compBtn);


                // Each grid gets the shared combo box, the object store, the transaction domain
                // and the device. If the frame is not set yet, the object store and domain passed
                // here are null.
                grd.Init(p, ClassificationTab, SetDataComboBox, groups[i], ObjectStore, TransactionDomain, mDevice);

                if (i == 0)
                {
                    // Set once from the first compare button's height plus 5 pixels and stored in
                    // the shared layout. Every later grid, including grids recreated during a
                    // refresh, sits at that same top.
                    mGridDesignValue.Top = compBtn.Height + 5;
                }

                grd.Top = mGridDesignValue.Top;
                grd.Left = mGridDesignValue.Left;
                grd.Width = mGridDesignValue.Width;
                grd.Height = mGridDesignValue.Height;
                grd.RowHeadersVisible = false;
                grd.Columns.Add("DataIDHdr", mGridDesignValue.ColItemList[0].HeaderText);
                grd.Columns[0].Width = mGridDesignValue.ColItemList[0].Width;
                grd.Columns[0].ReadOnly = mGridDesignValue.ColItemList[0].ReadOnly;
                grd.Columns.Add("DataNameHdr", mGridDesignValue.ColItemList[1].HeaderText);
                grd.Columns[1].Width = mGridDesignValue.ColItemList[1].Width;
                grd.Columns[1].ReadOnly = mGridDesignValue.ColItemList[1].ReadOnly;
                grd.Columns.Add("SetDataHdr", mGridDesignValue.ColItemList[2].HeaderText);
                grd.Columns[2].Width = mGridDesignValue.ColItemList[2].Width;
                grd.Columns[2].ReadOnly = mGridDesignValue.ColItemList[2].ReadOnly;
                grd.Columns.Add("DeviceDataHdr", mGridDesignValue.ColItemList[3].HeaderText);
                grd.Columns[3].Width = mGridDesignValue.ColItemList[3].Width;
                grd.Columns[3].ReadOnly = mGridDesignValue.ColItemList[3].ReadOnly;
                grd.Columns.Add("UnitHdr", mGridDesignValue.ColItemList[4].HeaderText);
                grd.Columns[4].Width = mGridDesignValue.ColItemList[4].Width;
                grd.Columns[4].ReadOnly = mGridDesignValue.ColItemList[4].ReadOnly;
                grd.Columns.Add("DefaultDataHdr", mGridDesignValue.ColItemList[5].HeaderText);
                grd.Columns[5].Width = mGridDesignValue.ColItemList[5].Width;
                grd.Columns[5].ReadOnly = mGridDesignValue.ColItemList[5].ReadOnly;
                grd.Columns.Add("RangeHdr", mGridDesignValue.ColItemList[6].HeaderText);
                grd.Columns[6].Width = mGridDesignValue.ColItemList[6].Width;
                grd.Columns[6].ReadOnly = mGridDesignValue.ColItemList[6].ReadOnly;
                grd.Columns.Add("CommentHdr", mGridDesignValue.ColItemList[7].HeaderText);
                grd.Columns[7].Width = mGridDesignValue.ColItemList[7].Width;
                grd.Columns[7].ReadOnly = mGridDesignValue.ColItemList[7].ReadOnly;
                grd.Columns[7].Visible = mCommentVisible;

                //sort
                grd.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                grd.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                grd.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
                grd.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
                grd.Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
                grd.Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;
                grd.Columns[6].SortMode = DataGridViewColumnSortMode.NotSortable;
                grd.Columns[7].SortMode = DataGridViewColumnSortMode.NotSortable;

                grd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                grd.AllowUserToAddRows = false;
                grd.AllowUserToDeleteRows = false;
                grd.AllowUserToResizeRows = false;
                grd.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;

                //Event
                grd.MouseClick += new System.Windows.Forms.MouseEventHandler(ParameterSet_MouseClick);

                // 初期化メソッドを実行
                grd.Initialize();

                // Every grid holds the same layout object, so a change made to it through one grid
                // is seen by all of them.
                grd.mGridDesignValue = mGridDesignValue;
                grd.UpdateViewCheckBox(false);
                grd.CreateSortingCodeCol();

                if (i == 0)
                {
                    tabpages.Add(ClassificationTab.TabPages[0]);
                    // The page's Name "ALL" is the key that export, the comparisons and
                    // download-changed use to skip this tab. Its Text shows group 0's name, which
                    // CreateAllGroups also sets to ALL.
                    ClassificationTab.TabPages[0].Name = "ALL";
                    ClassificationTab.TabPages[0].Text = groups[0].groupName;
                    ClassificationTab.TabPages[0].Controls.Add(grd);
                    ClassificationTab.TabPages[0].Controls.Add(searchCtrl);
                    ClassificationTab.TabPages[0].Controls.Add(compBtn);
                }
                else
                {
                    string groupName = groups[i].groupName;
                    TabPage tabpage = new TabPage(groupName);
                    tabpage.Controls.Add(grd);
                    ClassificationTab.TabPages.Add(tabpage);
                    tabpages.Add(tabpage);
                    tabpage.Controls.Add(searchCtrl);
                    tabpage.Controls.Add(compBtn);
                }
            }
        }

        /// <summary>
        /// Main refresh, run after load, transfers, undo and redo, and device changes. For each
        /// group it reuses or recreates the tab's CompareSearchGridView, points the grid at the
        /// group, lets ShowGroupParam fill the rows, and removes any non-ALL tab left with no
        /// visible rows. At the end it calls DisplayComboBox(true) on the selected tab's grid.
        /// </summary>
        private void ParameterListDisplayCmpSearch()
        {
            int i, tabSt, noVisible;
            CompareSearchGridView grd = null;

            // NullException暫定対策
            if (groups.Count == 0)
            {
                return;
            }

            tabSt = 0;
            for (i = 0; i < groups.Count; i++)
            {
                ParameterDataGridView.parameterGroup grp = groups[i];
                // A null slot marks a tab removed earlier. It is rebuilt with the same layout and
                // setup as in HederDisplayCmpSearch and inserted at tabSt, so that it returns to
                // its position among the kept tabs.
                if (tabpages[i] == null)
                {
                    //レイアウト反映
                    CompareButton compBtn2 = new CompareButton();
                    compBtn2.Location = new Point(480, 3);
                    SearchCtrl searchCtrl = new SearchCtrl();
                    searchCtrl.Location = new Point(548, 3);
                    grd = new CompareSearchGridView(searchCtrl, compBtn2);

                    Point p = new Point();
                    p.X = ClassificationTab.Left;
                    p.Y = ClassificationTab.Top;

                    grd.Init(p, ClassificationTab, SetDataComboBox, grp, ObjectStore, TransactionDomain, mDevice);

                    string groupName = grp.groupName;
                    TabPage tabpage = new TabPage(groupName);

                    grd.Top = mGridDesignValue.Top;
                    grd.Left = mGridDesignValue.Left;
                    grd.Width = mGridDesignValue.Width;
                    grd.Height = mGridDesignValue.Height;
                    grd.RowHeadersVisible = false;

                    //header
                    grd.Columns.Add("DataIDHdr", mGridDesignValue.ColItemList[0].HeaderText);
                    grd.Columns[0].Width = mGridDesignValue.ColItemList[0].Width;
                    grd.Columns[0].ReadOnly = mGridDesignValue.ColItemList[0].ReadOnly;
                    grd.Columns.Add("DataNameHdr", mGridDesignValue.ColItemList[1].HeaderText);
                    grd.Columns[1].Width = mGridDesignValue.ColItemList[1].Width;
                    grd.Columns[1].ReadOnly = mGridDesignValue.ColItemList[1].ReadOnly;
                    grd.Columns.Add("SetDataHdr", mGridDesignValue.ColItemList[2].HeaderText);
                    grd.Columns[2].Width = mGridDesignValue.ColItemList[2].Width;
                    grd.Columns[2].ReadOnly = mGridDesignValue.ColItemList[2].ReadOnly;
                    grd.Columns.Add("DeviceDataHdr", mGridDesignValue.ColItemList[3].HeaderText);
                    grd.Columns[3].Width = mGridDesignValue.ColItemList[3].Width;
                    grd.Columns[3].ReadOnly = mGridDesignValue.ColItemList[3].ReadOnly;
                    grd.Columns.Add("UnitHdr", mGridDesignValue.ColItemList[4].HeaderText);
                    grd.Columns[4].Width = mGridDesignValue.ColItemList[4].Width;
                    grd.Columns[4].ReadOnly = mGridDesignValue.ColItemList[4].ReadOnly;
                    grd.Columns.Add("DefaultDataHdr", mGridDesignValue.ColItemList[5].HeaderText);
                    grd.Columns[5].Width = mGridDesignValue.ColItemList[5].Width;
                    grd.Columns[5].ReadOnly = mGridDesignValue.ColItemList[5].ReadOnly;
                    grd.Columns.Add("RangeHdr", mGridDesignValue.ColItemList[6].HeaderText);
                    grd.Columns[6].Width = mGridDesignValue.ColItemList[6].Width;
                    grd.Columns[6].ReadOnly = mGridDesignValue.ColItemList[6].ReadOnly;
                    grd.Columns.Add("CommentHdr", mGridDesignValue.ColItemList[7].HeaderText);
                    grd.Columns[7].Width = mGridDesignValue.ColItemList[7].Width;
                    grd.Columns[7].ReadOnly = mGridDesignValue.ColItemList[7].ReadOnly;
                    grd.Columns[7].Visible = mCommentVisible;
                    //sort
                    grd.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                    grd.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                    grd.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
                    grd.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
                    grd.Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
                    grd.Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;
                    grd.Columns[6].SortMode = DataGridViewColumnSortMode.NotSortable;
                    grd.Columns[7].SortMode = DataGridViewColumnSortMode.NotSortable;

                    //view
                    grd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                    grd.AllowUserToAddRows = false;
                    grd.AllowUserToDeleteRows = false;
                    grd.AllowUserToResizeRows = false;
                    grd.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;

                    //Event
                    grd.MouseClick += new System.Windows.Forms.MouseEventHandler(ParameterSet_MouseClick);

                    // 初期化メソッドを実行
                    grd.Initialize();

                    grd.mGridDesignValue = mGridDesignValue;
                    grd.UpdateViewCheckBox(false);
                    grd.CreateSortingCodeCol();

                    tabpage.Controls.Add(grd);
                    tabpage.Controls.Add(searchCtrl);
                    tabpage.Controls.Add(compBtn2);
                    ClassificationTab.TabPages.Insert(tabSt, tabpage);
                    tabpages[i] = tabpage;
                }
                else
                {
                    // An existing page holds a search control and a compare button as well, so the
                    // grid is found by its type rather than by position.
                    grd = GetCompSearchGrid(tabpages[i]);
                }

                // The group object is replaced on every refresh, because callers rebuild groups
                // after transfers.
                grd.ParameterGroup = grp;

                if (grp.parameters != null)
                {
                    if (0 < grp.parameters.Count)
                    {
                        noVisible = 0;
                        // ShowGroupParam fills the rows and reports how many are visible. That
                        // count decides whether the tab stays.
                        grd.ShowGroupParam(out noVisible);
                        // The ALL tab is kept even when empty. Other empty tabs are removed and
                        // their grid disposed, while the search control and button stay on the
                        // detached page, and the slot becomes null for a later rebuild.
                        if (i != 0 && noVisible == 0)
                        {
                            ClassificationTab.TabPages.Remove(tabpages[i]);
                            for (int jj = 0; jj < tabpages[i].Controls.Count; jj++)
                            {
                                if (tabpages[i].Controls[jj].GetType()==typeof(CompareSearchGridView))
                                {
                                    ((CompareSearchGridView)tabpages[i].Controls[jj]).Dispose();

                                    break;
                                }
                            }
                            tabpages[i] = null;
                        }
                        else
                        {
                            // Counts the tabs kept so far, giving the insert index for the next
                            // recreated tab.
                            tabSt++;
                        }
                    }
                }
            }
            //グリッドビューの内部を取得
            ParameterDataGridView tempGrd = GetParameterDataGrid(ClassificationTab.TabPages[ClassificationTab.SelectedIndex]);
            // 最初のタブのコンボボックスを表示するかしないかのバグ対応
            tempGrd.DisplayComboBox(true);
        }

        /// <summary>
        /// Returns the first child that is exactly a ParameterDataGridView or exactly a
        /// CompareSearchGridView, so code elsewhere handles both kinds of grid through the base
        /// type. It returns null when the page holds neither; SizeChange and the tab and combo box
        /// handlers test for that.
        /// </summary>
        private ParameterDataGridView GetParameterDataGrid(TabPage oTabPage)
        {
            for (int i = 0; i < oTabPage.Controls.Count; i++)
            {
                if (oTabPage.Controls[i].GetType() == typeof(ParameterDataGridView))
                {
                    return (ParameterDataGridView)oTabPage.Controls[i];
                }
                else if (oTabPage.Controls[i].GetType() == typeof(CompareSearchGridView))
                {
                    // The compare grid is returned through the ParameterDataGridView type, so it
                    // can be passed to code written for either kind of grid.
                    return (ParameterDataGridView)oTabPage.Controls[i];
                }
            }
            // 該当するControlがないため、nullを返す
            return null;
        }

        /// <summary>
        /// Like GetParameterDataGrid, but it matches only CompareSearchGridView, whose
        /// search-specific members ParameterListDisplayCmpSearch needs.
        /// </summary>
        private CompareSearchGridView GetCompSearchGrid(TabPage oTabPage)
        {
            for (int i = 0; i < oTabPage.Controls.Count; i++)
            {
                if (oTabPage.Controls[i].GetType() == typeof(CompareSearchGridView))
                {
                    return (CompareSearchGridView)oTabPage.Controls[i];
                }
            }
            // 該当するControlがないため、nullを返す
            return null;
        }


        /// <summary>
        /// Walks the parameter list tree depth first in child order and adds one group per list
        /// that has at least one parameter, named after that list. For example, a root with no
        /// parameters and children A (2 parameters) and B (none, with child C holding 1) gives
        /// groups A and C.
        /// </summary>
        private void GetParameterGroups(IParameterList iparamlist, List<ParameterDataGridView.parameterGroup> grps)
        {
            int i;
            if (iparamlist != null)
            {
                if (iparamlist.Parameters != null)
                {
                    if (0 < iparamlist.Parameters.Count)
                    {
                        ParameterDataGridView.parameterGroup gr = new ParameterDataGridView.parameterGroup();
                        gr.groupName = iparamlist.Name;
                        gr.printSelectFlag = false;
                        gr.parameters = iparamlist.Parameters;
                        grps.Add(gr);
                    }
                }
                if (iparamlist.Children != null)
                {
                    if (0 < iparamlist.Children.Count)
                    {
                        for (i = 0; i < iparamlist.Children.Count; i++)
                        {
                            // Recursion puts a parent's own group before those of its children,
                            // which fixes the tab order.
                            GetParameterGroups(iparamlist.Children[i], grps);
                        }
                    }
                }
            }
        }
        #endregion

        #region ITransactionProviderメンバ

        /// <summary>
        /// トランザクション ドメイン
        /// </summary>
        /// <value>トランザクション ドメイン</value>
        public ITransactionDomain TransactionDomain
        {
            // Created once an object store is available, and cached. Grids and commands handed
            // this property before then receive null.
            get
            {
                if (mTransactionDomain == null)
                {
                    IObjectStore objectStore = this.ObjectStore;
                    // ParameterSet中にAutoConnectで接続したりして、
                    // EditorFrame が表示されるまで objectStore が取れないことがあるので、その対策
                    if (objectStore != null)
                    {
                        mTransactionDomain = objectStore.CreateTransactionDomain();
                        
                        // Undo、Redo後の処理
                        mTransactionDomain.UndoneTransaction += new EventHandler<UndoRedoEventArgs>(TransactionDomain_UndoneTransaction);
                        // Undo and redo of parameter commands write values to the device and
                        // refresh the grid, through the two handlers above.
                        mTransactionDomain.RedoneTransaction += new EventHandler<UndoRedoEventArgs>(TransactionDomain_RedoneTransaction);
                    }
                }

                return mTransactionDomain;
            }
        }

        #endregion

        #region プロパティ

        /// <summary>
        /// EditorFrame取得
        /// </summary>
        /// <value>EditorFrame</value>
        public IEditorFrame EditorFrame
        {
            get { return mEditorFrame; }
            // Assigning the frame also sets its caption and icon right away.
            set 
            { 
                mEditorFrame = value;
                // Editorに表示される文字列
                UpdateFrameTitle();
            }
        }

        /// <summary>
        /// IServiceProvider取得
        /// </summary>
        /// <value>IServiceProvider</value>
        public IServiceProvider ServiceProvider
        {
            // The editor frame itself is the service provider, so a null frame makes every service
            // property return null.
            get { return mEditorFrame; }
        }

        /// <summary>
        /// IObjectStore取得
        /// </summary>
        /// <value>IObjectStore</value>
        protected IObjectStore ObjectStore
        {
            get
            {
                IServiceProvider serviceProvider = this.ServiceProvider;
                // Only a successful lookup is stored, so this retries on each read until the frame
                // provides the service.
                if (mObjectStore == null)
                {
                    if (serviceProvider != null)
                    {
                        mObjectStore = (IObjectStore)serviceProvider.GetService(typeof(IObjectStore));
                    }
                }

                return mObjectStore;
            }
        }

        /// <summary>
        /// IConfiguration取得
        /// </summary>
        /// <value>IConfiguration</value>
        public IConfiguration Configuration
        {
            get
            {
                IServiceProvider serviceProvider = this.ServiceProvider;
                if (mConfiguration == null)
                {
                    if (serviceProvider != null)
                    {
                        mConfiguration = (IConfiguration)serviceProvider.GetService(typeof(IConfiguration));
                    }
                }
                return mConfiguration;
            }
        }

        /// <summary>
        /// IMessageLogs2 取得
        /// </summary>
        /// <value>IMessageLogs2</value>
        protected IMessageLogs2 MessageLogs
        {
            get
            {
                IServiceProvider serviceProvider = this.ServiceProvider;
                if (mMessageLogs == null)
                {
                    if (serviceProvider != null)
                    {
                        mMessageLogs = (IMessageLogs2)serviceProvider.GetService(typeof(IMessageLogs2));
                    }
                }
                return mMessageLogs;
            }
        }

        /// <summary>
        /// IMessageLog2 取得
        /// </summary>
        /// <value>IMessageLog2</value>
        protected IMessageLog2 MessageLog
        {
            get
            {
                if (mMessageLog == null)
                {
                    IMessageLogs2 messageLogs = this.MessageLogs;
                    if (messageLogs != null)
                    {
                        // Fetched by category from the logs service and cached. The Message
                        // overloads silently do nothing while it is null.
                        mMessageLog = messageLogs.GetMessageLog(MessageLogCategory);
                    }
                }

                return mMessageLog;
            }
        }

        #endregion
        #region イベント

        private void ParameterSet_SizeChanged(object sender, EventArgs e)
        {
            SizeChange();
        }

        /// <summary>
        /// Fits the tab control to the control's height, less 35 pixels, with a floor of 165, and
        /// makes every tab's grid 67 pixels shorter than the tab control. For example, a height of
        /// 400 gives a 365-pixel tab control and 298-pixel grids, and a height of 150 gives 165 and
        /// 98.
        /// </summary>
        public void SizeChange()
        {
            if (this.Height > 200)
            {
                ClassificationTab.Height = this.Height - 35;
            }
            else
            {
                ClassificationTab.Height = 165;
            }
            for (int i = 0; i < ClassificationTab.TabPages.Count; i++)
            {
                ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[i]);

                // Pages without a grid are skipped.
                if (grd != null)
                {
                    grd.Height = ClassificationTab.Height - 67;
                }
            }
        }
        #endregion

        #region IFilePrintCommandメンバ

        /// <summary>
        /// ファイル印刷 コマンド状態取得
        /// </summary>
        /// <returns>ファイル印刷 コマンド状態</returns>
        CommandStates IFilePrintCommand.GetCommandState()
        {
            // Printing does not depend on the connection, so this command is always offered.
            return CommandStates.Enabled;
        }

        /// <summary>
        /// ファイル印刷 コマンド実行
        /// </summary>
        void IFilePrintCommand.Execute()
        {
            ListPrintPreview();
        }
        #endregion
        /// <summary>
        /// Resets the row filters, lets PrintSelectDialog choose tabs and filters, then shows the
        /// printer dialog and the preview. The preview drives BeginPrint and PrintPage, which read
        /// prntTabs and the two flags set here.
        /// </summary>
        public void ListPrintPreview()
        {
            try
            {
                changePartFlag = false;
                changePart2Flag = false;
                PrintSelectDialog pSelect = new PrintSelectDialog(this, ClassificationTab.TabPages);
                DialogResult ret1 = pSelect.ShowDialog();
                if (ret1 == System.Windows.Forms.DialogResult.Cancel)
                {
                    return;
                }
                // The flags are copied only after OK, so a cancelled dialog leaves both filters
                // off.
                changePartFlag = pSelect.ChangePartFlag;
                changePart2Flag = pSelect.ChangePart2Flag;

                // BeginPrint reads prntTabs[0], so printing goes ahead only when at least one tab
                // was chosen.
                if (prntTabs.Count <= 0)
                {
                    MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.NoPrintItemMessage,
                                    CommonResources.GetApplicationName(this.ServiceProvider),
                                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                prntTabNo = 0;
                tabNo = 0;
                DialogResult result = printDialogParameter.ShowDialog();
                if (result == System.Windows.Forms.DialogResult.OK)
                {
                    // The preview renders with the printer settings chosen in the print dialog.
                    printDocumentParameter.PrinterSettings = printDialogParameter.PrinterSettings;
                    printPreviewDialogParameter.Document = printDocumentParameter;
                    printPreviewDialogParameter.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// 印刷開始
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void printDocumentParameter_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
        {
            // Each rendering pass, preview or print, starts again at the first chosen tab and its
            // first row.
            prntLine = 0;
            prntTabNo = 0;
            tabNo = prntTabs[prntTabNo];
        }


        /// <summary>
        /// ページ印刷
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void printDocumentParameter_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            // Draws one page for the current tab. The first page of a tab gets a title block, and
            // every page gets a boxed header row, then up to maxLine visible rows. Setting
            // HasMorePages either continues the same tab on the next page or moves to the next
            // chosen tab.
            int i, j;
            Font font;
            int fontSize;
            string printStr, printWk;
            int printLine, maxLine, x, y;
            int[] pwidth = new int[8];
            int[] printWidth = new int[8];

            fontSize = 8;
            font = new Font("MS UI Gothic", fontSize, FontStyle.Regular);
            y = 30;

            ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[tabNo]);
            // With the comment column shown, print widths are scaled from the on-screen column
            // widths to a 745-unit line. For example, a 1020-pixel grid and a 100-pixel column
            // give 745*100/1000 = 74.5, which Math.Round turns into 74. Once the running total
            // passes 745, the column that overshoots is trimmed and later columns get 0.
            if (mCommentVisible)
            {
                //コメント表示ありで列幅調整
                const int maxWidth = 745;

                int totalAlrdyWidth = 0;

                for (i = 0; i < printWidth.Length; i++)
                {
                    if (totalAlrdyWidth < maxWidth)
                    {
                        //Max Width×横幅の割合
                        double prntWd = (double)(maxWidth * grd.Columns[i].Width) / (double)(grd.Width - 20);
                        printWidth[i] = (int)Math.Round(prntWd);

                        //データ加算
                        totalAlrdyWidth = totalAlrdyWidth + printWidth[i];
                    }
                    else
                    {
                        printWidth[i] = 0;
                    }

                    //=== Total ========
                    if (maxWidth < totalAlrdyWidth)
                    {
                        // Cuts the overshoot so the columns add up to exactly 745. For example, a
                        // total of 700 followed by an 80-unit column becomes 45 for that column,
                        // and every later column gets 0 from the branch above.
                        printWidth[i] = printWidth[i] - (totalAlrdyWidth - maxWidth);
                        totalAlrdyWidth = maxWidth;
                    }
                }

                // Pad widths, in characters, for PadRight before GetPrintString fits each text
                // into its column.
                pwidth[0] = 20;
                pwidth[1] = 20;
                pwidth[2] = 20;
                pwidth[3] = 20;
                pwidth[4] = 6;
                pwidth[5] = 20;
                pwidth[6] = 14;
                pwidth[7] = 14;
            }
            else
            {
                //pwidth : 文字列の埋め幅
                pwidth[0] = 20;
                // Fixed layout without comments. The widths 50+190+110+110+35+110+140 add up to
                // 745, and the comment column gets width 0, so neither the header loop nor the row
                // loop draws it.
                printWidth[0] = 50;
                pwidth[1] = 20;
                printWidth[1] = 190;
                pwidth[2] = 20;
                printWidth[2] = 110;
                pwidth[3] = 20;
                printWidth[3] = 110;
                pwidth[4] = 6;
                printWidth[4] = 35;
                pwidth[5] = 20;
                printWidth[5] = 110;
                pwidth[6] = 14;
                printWidth[6] = 140;
                pwidth[7] = 0;
                printWidth[7] = 0;
            }

            // Vertical start of the header row. On a tab's first page the title block moves it
            // down below.
            printLine = 50;

            // Only a tab's first page carries the device name, tab name and print time, and it
            // pushes the table down by two 16-unit steps. It therefore holds 64 rows, while
            // continuation pages hold 66.
            if (prntLine == 0)
            {
                printStr = DeviceNameLbl.Text;
                e.Graphics.DrawString(printStr, font, Brushes.Black, 50, 50);
                printStr = ClassificationTab.TabPages[tabNo].Text;
                e.Graphics.DrawString(printStr, font, Brushes.Black, 50, 64);
                printStr = DateTime.Now.ToString();
                e.Graphics.DrawString(printStr, font, Brushes.Black, 600, 50);
                printLine += fontSize * 2;

                printLine += fontSize * 2;

                maxLine = 64;
            }
            else
            {
                maxLine = 66;
            }
            // The box around a text line reaches half a font size above it and one and a half
            // below. With printLine at 82 (50+16+16), the box runs from 78 to 94.
            int mxY = printLine - fontSize / 2;
            int mnY = printLine + fontSize + fontSize / 2;
            // y (30) serves here as the left text origin. Box lines sit half a font size to its
            // left, at 26.
            int pX = y - fontSize / 2;
            int pXWdTtl = pX + (printWidth[0] +
                                printWidth[1] +
                                printWidth[2] +
                                printWidth[3] +
                                printWidth[4] +
                                printWidth[5] +
                                printWidth[6] +
                                printWidth[7]);
            e.Graphics.DrawLine(Pens.Black, pX, mxY, pXWdTtl, mxY);
            #region header
            int pXWd = pX;
            int printX = y;
            printStr = DataIDHdr.HeaderText.PadRight(pwidth[0]);
            printStr = CommonFunc.GetPrintString(printStr, font, printWidth[0]);
            //外枠の縦線を引く
            e.Graphics.DrawLine(Pens.Black, pXWd, mxY, pXWd, mnY);
            e.Graphics.DrawString(printStr, font, Brushes.Black, printX, printLine);
            printStr = DataNameHdr.HeaderText.PadRight(pwidth[1]);
            printStr = CommonFunc.GetPrintString(printStr, font, printWidth[1]);
            printX += printWidth[0];
            pXWd = printX - fontSize / 2;
            // Columns with zero print width get neither a divider nor a header. The first column
            // is always drawn.
            if (printWidth[1] > 0)
            {
                e.Graphics.DrawLine(Pens.Black, pXWd, mxY, pXWd, mnY);
                e.Graphics.DrawString(printStr, font, Brushes.Black, (int)printX, printLine);
            }
            printStr = SetDataHdr.HeaderText.PadRight(pwidth[2]);
            printStr = CommonFunc.GetPrintString(printStr, font, printWidth[2]);
            printX += printWidth[1];
            pXWd = printX - fontSize / 2;
            if (printWidth[2] > 0)
            {
                e.Graphics.DrawLine(Pens.Black, pXWd, mxY, pXWd, mnY);
                e.Graphics.DrawString(printStr, font, Brushes.Black, (int)printX, printLine);
            }
            printStr = DeviceDataHdr.HeaderText.PadRight(pwidth[3]);
            printStr = CommonFunc.GetPrintString(printStr, font, printWidth[3]);
            printX += printWidth[2];
            pXWd = printX - fontSize / 2;
            if (printWidth[3] > 0)
            {
                e.Graphics.DrawLine(Pens.Black, pXWd, mxY, pXWd, mnY);
                e.Graphics.DrawString(printStr, font, Brushes.Black, (int)printX, printLine);
            }
            printStr = UnitHdr.HeaderText.PadRight(pwidth[4]);
            printStr = CommonFunc.GetPrintString(printStr, font, printWidth[4]);
            printX += printWidth[3];
            pXWd = printX - fontSize / 2;
            if (printWidth[4] > 0)
            {
                e.Graphics.DrawLine(Pens.Black, pXWd, mxY, pXWd, mnY);
                e.Graphics.DrawString(printStr, font, Brushes.Black, (int)printX, printLine);
            }
            printStr = DefaultDataHdr.HeaderText.PadRight(pwidth[5]);
            printStr = CommonFunc.GetPrintString(printStr, font, printWidth[5]);
            printX += printWidth[4];
            pXWd = printX - fontSize / 2;
            if (printWidth[5] > 0)
            {
                e.Graphics.DrawLine(Pens.Black, pXWd, mxY, pXWd, mnY);
                e.Graphics.DrawString(printStr, font, Brushes.Black, (int)printX, printLine);
            }
            printStr = RangeHdr.HeaderText.PadRight(pwidth[6]);
            printStr = CommonFunc.GetPrintString(printStr, font, printWidth[6]);
            printX += printWidth[5];
            pXWd = printX - fontSize / 2;
            if (printWidth[6] > 0)
            {
                e.Graphics.DrawLine(Pens.Black, pXWd, mxY, pXWd, mnY);
                e.Graphics.DrawString(printStr, font, Brushes.Black, (int)printX, printLine);
            }
            printStr = Comment.HeaderText.PadRight(pwidth[7]);
            printStr = CommonFunc.GetPrintString(printStr, font, printWidth[7]);
            printX += printWidth[6];
            pXWd = printX - fontSize / 2;
            if (printWidth[7] > 0)
            {
                e.Graphics.DrawLine(Pens.Black, pXWd, mxY, pXWd, mnY);
                e.Graphics.DrawString(printStr, font, Brushes.Black, (int)printX, printLine);
            }
            // Right border, then the line under the header.
            e.Graphics.DrawLine(Pens.Black, pXWdTtl, mxY, pXWdTtl, mnY);
            e.Graphics.DrawLine(Pens.Black, pX, mnY, pXWdTtl, mnY);
            #endregion
            int i2;
            i2 = 0;
            for (i = prntLine; i < grd.RowCount; i++)
            {
                // prntLine moves past every row examined, including rows skipped by the filters or
                // hidden. A page break therefore resumes at the row after the last one drawn, and
                // nothing is printed twice.
                prntLine++;
                // 設定値とデバイス値が同じ行は印刷しない
                if (changePartFlag && grd[2, i].Value.ToString().Equals(grd[3, i].Value.ToString()))
                {
                    continue;
                }
                // 設定値とデフォルト値が同じ行は印刷しない
                if (changePart2Flag && grd[2, i].Value.ToString().Equals(grd[5, i].Value.ToString()))
                {
                    continue;
                }
                // Hidden rows, meaning Empty status, are neither drawn nor counted toward maxLine.
                if (grd.Rows[i].Visible)
                {
                    printLine += fontSize * 2;
                    int mxYRow = printLine - fontSize / 2;
                    int mnYRow = printLine + fontSize + fontSize / 2;
                    int pXRow = y - fontSize / 2;
                    int pXRowWdTtl = pXRow + (printWidth[0] +
                                              printWidth[1] +
                                              printWidth[2] +
                                              printWidth[3] +
                                              printWidth[4] +
                                              printWidth[5] +
                                              printWidth[6] +
                                              printWidth[7]);

                    int pXWdRow = pXRow;
                    int printXRow = y;
                    // Stops at the first zero-width column. The width rules put zeros only at the
                    // end, so every column before them is drawn.
                    for (j = 0; j < pwidth.Length; j++)
                    {
                        if (printWidth[j] <= 0)
                        {
                            break;
                        }
                        e.Graphics.DrawLine(Pens.Black, pXWdRow, mxYRow, pXWdRow, mnYRow);
                        // Concatenating with "" turns a null cell value into empty text instead of
                        // throwing.
                        printWk = "" + grd[j, i].Value;
                        printStr = printWk.PadRight(pwidth[j]);
                        printStr = CommonFunc.GetPrintString(printStr, font, printWidth[j]);
                        e.Graphics.DrawString(printStr, font, Brushes.Black, (int)printXRow, printLine);
                        printXRow += printWidth[j];
                        pXWdRow = printXRow - fontSize / 2;
                    }
                    //外枠の縦線を引く
                    e.Graphics.DrawLine(Pens.Black, pXRowWdTtl, mxYRow, pXRowWdTtl, mnYRow);

                    // 行の下線を引く
                    e.Graphics.DrawLine(Pens.Black, pXRow, mnYRow, pXRowWdTtl, mnYRow);

                    i2++;
                    // When the page is full, return with HasMorePages set. prntTabNo stays the
                    // same, so the next page continues this tab from prntLine.
                    if (i2 >= maxLine)
                    {
                        e.HasMorePages = true;
                        return;
                    }
                }
            }
            // 次のタブに描画する
            prntTabNo++;
            // After a tab runs out of rows, printing moves to the next chosen tab from its first
            // row. An index past the current tab count ends the job, because HasMorePages stays
            // false. For example, prntTabs {0, 3} with 3 tabs stops after tab 0.
            if (prntTabNo < prntTabs.Count)
            {
                tabNo = prntTabs[prntTabNo];
                // 次のタブに有効なデータがあるかチェックする
                if (tabNo < ClassificationTab.TabPages.Count)
                {
                    prntLine = 0;
                    e.HasMorePages = true;
                }
            }
        }

        /// <summary>
        /// Sets the frame caption to the resource caption followed by the device name in brackets
        /// when there is one, and sets the frame icon to the device icon. A non-square icon is
        /// first redrawn as a square. Nothing happens until a frame is attached.
        /// </summary>
        private void UpdateFrameTitle()
        {
            if (mEditorFrame == null)
            {
                return;
            }

            string titleEx = mDevice == null ? null :  mDevice.DisplayName;
            System.Drawing.Icon icon = mDevice == null || mDevice.Information == null ? null : mDevice.Information.DeviceIcon;

            string captionWk = Draviria.IntegrationUI.Properties.Strings.ParameterEditorCaption;

            if (!string.IsNullOrEmpty(titleEx))
            {
                captionWk += "(" + titleEx + ")";
            }

            mEditorFrame.Caption = captionWk;

            // 正方形でないアイコンは描画が歪むので、正方形に揃える
            if (icon != null)
            {
                int w = icon.Width;
                int h = icon.Height;
                if (w != h)
                {
                    // The square takes the larger side and the bitmap is scaled to it. For
                    // example, a 16x24 icon becomes 24x24.
                    int size = Math.Max(w, h);

                    Bitmap bitmap = new Bitmap(icon.ToBitmap(), size, size);

                    IntPtr handle = bitmap.GetHicon();

                    if (handle == IntPtr.Zero)
                    {
                        // エラーならデフォルトのアイコンのまま
                        icon = null;
                    }
                    else
                    {
                        // The icon built from the handle is kept in mCreatedIcon so that
                        // ParameterSet_Disposed can dispose it.
                        mCreatedIcon = Icon.FromHandle(handle);

                        icon = mCreatedIcon;
                    }

                    bitmap.Dispose();
                }
            }

            // A null icon is set when the device has no icon or the square conversion failed.
            mEditorFrame.Icon = icon;
        }

        #region パラメータ インポート/エクスポート
        /// <summary>
        /// パラメータ インポートメソッド
        /// </summary>
        /// <param name="filePath">パラメータファイルパス</param>
        private void ImportParameter(string filePath)
        {
            // Loads the CSV into inports. For every tab and every file group, each visible row
            // whose ID matches a file entry gets the file value, and the comment too when comments
            // are shown. The values are then applied through commands run in the transaction
            // domain, so they can be undone. The ALL tab is scanned along with the group tabs, so
            // a parameter can be matched on both.
            this.Cursor = Cursors.WaitCursor;

            try
            {
                int groupCount, paramCount, i, j, k;

                String fileVersion;
                String deviceTypeName;

                // CSVファイルからパラメータをロードする
                bool result = GetImportParameter(filePath, out inports, false, out fileVersion, out deviceTypeName);

                // Nothing is changed when parsing fails or the user declines one of the warnings.
                if (result == true)
                {
                    // パラメータ値設定要CommandForImport
                    SetParameterValueCommandEx cmd = new SetParameterValueCommandEx(ObjectStore, Device);

                    // バージョン情報設定
                    cmd.SemanticVersion = fileVersion;
                    // The header's version and device name travel with the command.
                    cmd.DeviceTypeName = deviceTypeName;

                    // コメント書込み用CommandForImport
                    SetParameterComment cmdParamComment = new SetParameterComment(ObjectStore, Device);

                    // 画面に表示されているパラメータと ファイルから読み込んだパラメータに対して　チェック・更新を行う
                    for (groupCount = 0; groupCount < this.ClassificationTab.TabPages.Count; groupCount++)
                    {
                        for (paramCount = 0; paramCount < inports.Count; paramCount++)
                        {
                            // Looks up the grid of the current tab. It does not depend on the file
                            // group.
                            ParameterDataGridView dataGridView = GetParameterDataGrid(ClassificationTab.TabPages[groupCount]);
                            //dataGridViewの表示されている行数分繰り返す
                            for (k = 0; k < dataGridView.RowCount; k++)
                            {
                                if (dataGridView.Rows[k].Visible == true)
                                {
                                    for (i = 0; i < this.inports[paramCount].parameters.Count; i++)
                                    {
                                        //表示されているパラメータのIDとファイルから読み込んだパラメータのIDが一致した場合
                                        if (dataGridView[0, k].Value.ToString() == this.inports[paramCount].parameters[i].ID)
                                        {
                                            string strvalue;
                                            IParameter parameter = mDevice.ParameterList.GetParameter(this.inports[paramCount].parameters[i].ID);
                                            // For a parameter with a choice list, a numeric file
                                            // value is mapped to the list entry whose text before
                                            // the first ':' parses to the same number; for
                                            // example, file "2" against {"1:A", "2:B"} becomes
                                            // "2:B". A value that is not numeric or has no match
                                            // is passed on as read.
                                            if (0 < parameter.StandardValues.Count)
                                            {
                                                strvalue = this.inports[paramCount].parameters[i].data;
                                                //数値の場合は、ComboBoxの選択肢から同じ数値の文字列を選択する
                                                double floatvalue = 0.00;
                                                string[] strvalues = this.inports[paramCount].parameters[i].data.Split(':');
                                                if (double.TryParse(strvalues[0], out floatvalue))
                                                {
                                                    for (j = 0; j < parameter.StandardValues.Count; j++)
                                                    {
                                                        double floatvalue2 = 0.00;
                                                        string[] arrvalues = parameter.StandardValues[j].Split(':');
                                                        if (double.TryParse(arrvalues[0], out floatvalue2) && floatvalue == floatvalue2)
                                                        {
                                                            strvalue = parameter.StandardValues[j];
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                strvalue = this.inports[paramCount].parameters[i].data;
                                            }

                                            //ファイルから読み込んだパラメータ値をdataGridViewにセットする
                                            dataGridView[2, k].Value = strvalue;
                                            // The grid shows the new value and comment at once.
                                            // The device is changed only when the commands execute
                                            // below.
                                            if (mCommentVisible)
                                            {
                                                dataGridView[7, k].Value = inports[paramCount].parameters[i].comment;
                                            }
                                            // The unit from the file is passed along with the
                                            // value.
                                            cmd.AddParameterSettingValue(parameter, strvalue, this.inports[paramCount].parameters[i].unit);
                                            // With comments hidden, the first match ends the
                                            // search for this row without collecting a comment.
                                            // Otherwise the comment is queued and the search ends
                                            // too.
                                            if (!mCommentVisible)
                                            {
                                                break;
                                            }
                                            cmdParamComment.AddParameterComment(parameter, inports[paramCount].parameters[i].comment);
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // The value command runs first, then the comment command, each through the
                    // same transaction domain.
                    cmd.Execute(TransactionDomain);
                    if (mCommentVisible)
                    {
                        cmdParamComment.Execute(TransactionDomain);
                    }
                }
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }

            // Runs after the catch as well, so the cursor is restored even when the import fails.
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// パラメータロードメソッド
        /// </summary>
        /// <param name="filePath">パラメータファイルパス</param>
        /// <param name="list">ファイルから読み込んだパラメータ情報を返す</param>
        /// <param name="msgFlag">比較処理用のメッセージ判定フラグ</param>
        /// <param name="fileVersion">ファイルのバージョン</param>
        /// <param name="deviceTypeName">ファイルのデバイス名</param>
        /// <returns>読み込み結果</returns>
        private bool GetImportParameter(string filePath, out List<inportParameterGroup> list, bool msgFlag, out String fileVersion, out string deviceTypeName)
        {
            // Parses a file written by ExportParameter. The header's first line gives the device
            // name and version, then group lines, heading lines and parameter rows follow. It
            // returns true with the list filled, or false after showing why, or after the user
            // declines a warning. msgFlag only chooses which prompt text ends the warnings.
            int returnValue;
            DialogResult wk;
            string[] strdata;

            string ApplicationName = CommonResources.GetApplicationName(this.ServiceProvider);

            TextFieldParser textFieldParser = null;
            bool msgflg = false;
            string msg;
            // The prompt text differs between an import and a file comparison. It is appended to
            // every yes/no warning below.
            if (!msgFlag)
            {
                msg = Draviria.IntegrationUI.Properties.Messages.ImportCheck_Param;
            }
            else
            {
                msg = Draviria.IntegrationUI.Properties.Messages.ComparisonCheck;
            }
            fileVersion = String.Empty;
            deviceTypeName = String.Empty;
            if (filePath != null)
            {
                try
                {
                    textFieldParser = new TextFieldParser(filePath, System.Text.Encoding.Default);

                    // インポート情報作成
                    list = new List<inportParameterGroup>();
                    list.Clear();


                    //ファイルの読み込み処理
                    textFieldParser.TrimWhiteSpace = false;
                    textFieldParser.TextFieldType = FieldType.Delimited;
                    // Fields are split on the culture's list separator, the same one
                    // ExportParameter writes with.
                    textFieldParser.SetDelimiters(new string[] { Culture.TextInfo.ListSeparator } );

                    strdata = textFieldParser.ReadFields();

                    // ファイルのヘッダー部分（ファイル内容の１行目）から
                    // デバイスのバージョンとデバイス名を取得
                    if (strdata == null || strdata.Length < 3)
                    {
                        // A header needs the name, type and version fields, so fewer than three
                        // fields rejects the file.
                        wk = MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.EMsg_Check_NG, ApplicationName, MessageBoxButtons.OK);
                        return false;
                    }

                    int len = strdata.Length;

                    String wkver = "";
                    String wkdev = "";

                    // Empty trailing fields are skipped from the right. The last non-empty field
                    // is taken as "Version:..." and its 8-character prefix is cut off. For
                    // example, [DeviceName:X, Type:ParameterSet, Version:V, ""] stops with len 3
                    // and gives "V".
                    while (len >= 3)
                    {
                        if (strdata[len - 1] != "")
                        {
                            wkver = strdata[len - 1].Substring(8);
                            wkdev = strdata[len - 2].Substring(5);
                            break;
                        }
                        len--;
                    }

                    // The name is rebuilt from field 0 after its 11-character "DeviceName:"
                    // prefix, plus fields 1 to len-3 joined back with the separator, which
                    // restores a name that itself contained the separator. With ",":
                    // [DeviceName:A, B, Type:ParameterSet, Version:V] gives "A,B".
                    wkdev = strdata[0].Substring(11);

                    for(int i=1;i<(len-2);i++)
                    {
                        wkdev = wkdev + Culture.TextInfo.ListSeparator + strdata[i];
                    }

                    fileVersion = wkver;
                    deviceTypeName = wkdev;

                    int wki = 0;

                    // An id that does not parse leaves 0, which skips the name check below.
                    Int32.TryParse(Device.Information.DeviceTypeId, out wki);

                    // For type ids from 2000 to 2999, the file must name exactly this device's
                    // display name, otherwise the file is rejected.
                    if (2000 <= wki && wki < 3000)
                    {
                        // PlantのItemTag名と ファイルのDeviceNameを比較して差異がある場合はエラー
                        if (!wkdev.Equals(Device.Information.DisplayName))
                        {
                            string msgWk = String.Format(Draviria.IntegrationUI.Properties.Messages.ParameterReadDeviceError, wkdev, Device.Information.DisplayName);
                            wk = MessageBox.Show(msgWk, ApplicationName, MessageBoxButtons.OK);
                            return false;
                        }
                    }

                    while (!textFieldParser.EndOfData)
                    {
                        strdata = textFieldParser.ReadFields();

                        // Rows with an empty first field, such as the blank lines between groups,
                        // are ignored.
                        if (strdata != null && 0 < strdata[0].Length)
                        {
                            //opeCheck
                            //1　先頭項目に 値のない行は飛ばす
                            //2　先頭項目に　１つ以上の値のある行で２項目以上値のない行は飛ばす
                            bool opeCheck = false;
                            // opeCheck marks rows with several fields where only the first is
                            // filled. Such rows are treated as group names, like a row with a
                            // single field.
                            if (1 < strdata.Length)
                            {
                                opeCheck = true;
                                if (1 < strdata.Length)
                                {
                                    for (int k = 1; k < strdata.Length; k++)
                                    {
                                        if (0 < strdata[k].Length)
                                        {
                                            opeCheck = false;
                                            break;
                                        }
                                    }
                                }
                            }
                            // A group name row opens a new group. The row right after it, the
                            // quoted column headings in an export, is read and discarded.
                            if (strdata.Length == 1)
                            {
                                //グループ情報設定
                                inportParameterGroup ipgWk = new inportParameterGroup();
                                ipgWk.groupName = strdata[0];
                                ipgWk.parameters = new List<inportParameter>();
                                ipgWk.parameters.Clear();
                                list.Add(ipgWk);
                                strdata = textFieldParser.ReadFields();
                            }
                            else if ((1 < strdata.Length) && (opeCheck != false))
                            {
                                inportParameterGroup ipgWk = new inportParameterGroup();
                                ipgWk.groupName = strdata[0];
                                ipgWk.parameters = new List<inportParameter>();
                                ipgWk.parameters.Clear();
                                list.Add(ipgWk);
                                strdata = textFieldParser.ReadFields();
                            }
                            else
                            {
                                // Every other row is a parameter of the most recent group, and
                                // rows before the first group are dropped. Field 0 is the ID, 2
                                // the set value, 4 the unit and 7 the optional comment.
                                // Surrounding double quotes are stripped from each.
                                if (0 < list.Count)
                                {
                                    inportParameter ipWk = new inportParameter();
                                    ipWk.ID = strdata[0];
                                    if (strdata[2].StartsWith("\"") && strdata[2].EndsWith("\""))
                                    {
                                        ipWk.data = strdata[2].Substring(1, strdata[2].Length - 2);
                                    }
                                    else
                                    {
                                        ipWk.data = strdata[2];
                                    }
                                    if (strdata[4].StartsWith("\"") && strdata[4].EndsWith("\""))
                                    {
                                        ipWk.unit = strdata[4].Substring(1, strdata[4].Length - 2);
                                    }
                                    else
                                    {
                                        ipWk.unit = strdata[4];
                                    }
                                    if (strdata.Length >= 8)
                                    {
                                        if (strdata[7].StartsWith("\"") && strdata[7].EndsWith("\""))
                                        {
                                            ipWk.comment = strdata[7].Substring(1, strdata[7].Length - 2);
                                        }
                                        else
                                        {
                                            ipWk.comment = strdata[7];
                                        }
                                    }
                                    else
                                    {
                                        ipWk.comment = "";
                                    }
                                    list[list.Count - 1].parameters.Add(ipWk);
                                }
                                // Exported rows carry 7 fields, or 8 when a comment is present.
                                // Any other count raises the field-count warning after a clean
                                // structure check.
                                if (strdata.Length != 7 && strdata.Length != 8)
                                {
                                    msgflg = true;
                                }
                            }
                        }
                    }

                    textFieldParser.Close();
                    textFieldParser = null;

                    // Checks the structure against the visible tabs: 1 means the group count
                    // differs, 2 a group's row count differs, 9 an ID is missing. Each of these
                    // lets the user decide whether to go on.
                    returnValue = ImportParameterCheck(list);

                    if (returnValue != 0)
                    {
                        if (returnValue == 1)
                        {
                            wk = MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.EMsg_Tab_NG_Param + msg, ApplicationName, MessageBoxButtons.YesNo);
                            if (wk != DialogResult.Yes)
                            {
                                return false;
                            }
                        }
                        else if (returnValue == 2)
                        {
                            wk = MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.EMsg_TabData_NG_Param + msg, ApplicationName, MessageBoxButtons.YesNo);
                            if (wk != DialogResult.Yes)
                            {
                                return false;
                            }
                        }
                        else if (returnValue == 9)
                        {
                            wk = MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.EMsg_ID_NG + msg, ApplicationName, MessageBoxButtons.YesNo);
                            if (wk != DialogResult.Yes)
                            {
                                return false;
                            }
                        }
                        else
                        {
                            wk = MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.EMsg_Check_NG, ApplicationName, MessageBoxButtons.OK);
                            return false;
                        }
                    }
                    else if (msgflg)
                    {
                        // Shown only when the structure check passed. The user may accept rows
                        // with an unexpected field count.
                        wk = MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.EMsg_ItemCount_NG + msg, ApplicationName, MessageBoxButtons.YesNo);
                        if (wk != DialogResult.Yes)
                        {
                            return false;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any exception, for example a short row or an unreadable file, closes the
                    // parser, shows the message and fails with a null list.
                    if (textFieldParser != null)
                    {
                        textFieldParser.Close();
                    }
                    MessageBox.Show(ex.Message, ApplicationName, MessageBoxButtons.OK);
                    list = null;
                    return false;
                }
            }
            else
            {
                list = null;
                return false;
            }
            return true;
        }

        /// <summary>
        /// パラメータインポートチェックメソッド
        /// </summary>
        /// <param name="checklist">チェック対象のパラメータリスト</param>
        /// <returns>チェック結果(0:正常 / 1:Tab不一致 / 2:Tab-Data不一致 / 9:ParameterID不一致)</returns>
        private int ImportParameterCheck(List<inportParameterGroup> checklist)
        {
            // Matches file groups to tabs by position, skipping ALL, so file group i goes with tab
            // i+1. For example, tabs ALL, A and B need exactly 2 file groups. Each group must then
            // have as many rows as its tab has visible rows, and each of its IDs must appear among
            // those rows.
            int returnValue, i, j, k;

            int addi1 = 1;

            returnValue = 0;

            // A tab count of 3 (ALL plus two groups) expects 2 groups in the file. Any other count
            // returns 1 without checking rows.
            if (checklist.Count != this.ClassificationTab.TabCount - addi1)
            {
                returnValue = 1;
            }

            else
            {
                // ファイルデータチェック
                for (i = 0; i < checklist.Count; i++)
                {
                    ParameterDataGridView dataGridView = GetParameterDataGrid(ClassificationTab.TabPages[i + addi1]);
                    int bi = 0;
                    for (j = 0; j < dataGridView.RowCount; j++)
                    {
                        if (dataGridView.Rows[j].Visible == true)
                        {
                            bi++;
                        }
                    }

                    // ファイルから読み込んだパラメータ数と画面表示されているパラメータ数とチェック
                    if (checklist[i].parameters.Count != bi)
                    {
                        returnValue = 2;
                        break;
                    }
                    for (j = 0; j < checklist[i].parameters.Count; j++)
                    {
                        bool pointerchk = false;
                        for (k = 0; k < dataGridView.RowCount; k++)
                        {
                            if (dataGridView.Rows[k].Visible == true)
                            {
                                if (checklist[i].parameters[j].ID == dataGridView[0, k].Value.ToString())
                                {
                                    pointerchk = true;
                                    break;
                                }
                            }
                        }
                        // A missing ID leaves only the inner loop, so later groups are still
                        // checked and a later row count failure can replace 9 with 2.
                        if (pointerchk == false)
                        {
                            returnValue = 9;
                            break;
                        }
                    }
                }
            }
            return returnValue;
        }
        /// <summary>
        /// パラメータエクスポートメソッド
        /// </summary>
        /// <param name="filePath">エクスポート先パス</param>
        private void ExportParameter(string filePath)
        {
            // Writes a CSV in UTF-8 that GetImportParameter reads back. First a header line, then
            // for each non-ALL tab a blank line, the tab's text, a quoted heading row and one
            // quoted row per visible grid row. An existing file is overwritten.
            if (filePath != null)
            {
                StreamWriter stream;

                // カルチャ情報のリストセパレータを区切り文字として使用
                string spWk = Culture.TextInfo.ListSeparator;

                this.Cursor = Cursors.WaitCursor;

                // CSVファイルの文字コードをUTF-8に指定して開く
                System.Text.Encoding resEncoding = Encoding.GetEncoding("utf-8");
                stream = new StreamWriter(filePath, false, resEncoding);


                //ファイルのヘッダーを出力する
                string wkStr = "DeviceName:" + Device.Information.DisplayName + spWk;
                wkStr += "Type:ParameterSet" + spWk;
                wkStr += "Version:" + System.Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString();
                stream.WriteLine(wkStr);

                if (0 < this.ClassificationTab.TabPages.Count)
                {
                    for (int i = 0; i < this.ClassificationTab.TabPages.Count; i++)
                    {
                        if (this.ClassificationTab.TabPages[i].Name == "ALL")
                        {
                            continue;
                        }
                        stream.WriteLine("");
                        wkStr = this.ClassificationTab.TabPages[i].Text;
                        stream.WriteLine(wkStr);
                        wkStr = "\"" + DataIDHdr.HeaderText + "\"" + spWk +
                                        "\"" + DataNameHdr.HeaderText + "\"" + spWk +
                                        "\"" + SetDataHdr.HeaderText + "\"" + spWk +
                                        "\"" + DeviceDataHdr.HeaderText + "\"" + spWk +
                                        "\"" + UnitHdr.HeaderText + "\"" + spWk +
                                        "\"" + DefaultDataHdr.HeaderText + "\"" + spWk +
                                        "\"" + RangeHdr.HeaderText + "\"" + spWk +
                                        "\"" + Comment.HeaderText + "\"";
                        // The comment heading is written only when comments are shown, so that
                        // heading rows match the rows below.
                        if (mCommentVisible)
                        {
                            wkStr = "\"" + DataIDHdr.HeaderText + "\"" + spWk +
                                            "\"" + DataNameHdr.HeaderText + "\"" + spWk +
                                            "\"" + SetDataHdr.HeaderText + "\"" + spWk +
                                            "\"" + DeviceDataHdr.HeaderText + "\"" + spWk +
                                            "\"" + UnitHdr.HeaderText + "\"" + spWk +
                                            "\"" + DefaultDataHdr.HeaderText + "\"" + spWk +
                                            "\"" + RangeHdr.HeaderText + "\"" + spWk +
                                            "\"" + Comment.HeaderText + "\"";
                        }
                        else
                        {
                            wkStr = "\"" + DataIDHdr.HeaderText + "\"" + spWk +
                                            "\"" + DataNameHdr.HeaderText + "\"" + spWk +
                                            "\"" + SetDataHdr.HeaderText + "\"" + spWk +
                                            "\"" + DeviceDataHdr.HeaderText + "\"" + spWk +
                                            "\"" + UnitHdr.HeaderText + "\"" + spWk +
                                            "\"" + DefaultDataHdr.HeaderText + "\"" + spWk +
                                            "\"" + RangeHdr.HeaderText + "\"";
                        }
                        stream.WriteLine(wkStr);

                        if (0 < this.ClassificationTab.TabPages[i].Controls.Count)
                        {
                            ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[i]);

                            for (int j = 0; j < grd.RowCount; j++)
                            {
                                if (grd.Rows[j].Visible == true)
                                {
                                    wkStr = "\"" + grd[0, j].Value.ToString() + "\"" ;

                                    // Each row holds the 8 column values, quoted. An empty comment
                                    // is left out, giving the 7-field rows the importer expects;
                                    // with a comment the row has 8 fields.
                                    for (int k = 1; k < 8; k++)
                                    {
                                        // コメントが空の場合は出力しない
                                        if (k == 7 && grd[k, j].Value.ToString() == "")
                                        {
                                            continue;
                                        }
                                        wkStr += spWk;
                                        wkStr += "\"" + grd[k, j].Value.ToString() + "\"";
                                    }
                                    byte[] wkBytes = resEncoding.GetBytes(wkStr);
                                    wkStr = resEncoding.GetString(wkBytes);
                                    stream.WriteLine(wkStr);
                                }
                            }
                        }
                    }
                }

                stream.Close();
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// パラメータ比較メソッド
        /// </summary>
        /// <param name="cmp">比較結果</param>
        public void CompareToCurrentDisp(CompareResult[] cmp)
        {
            // Writes the result of a device comparison to the log: the device, an opening line,
            // one line per result, then a closing count. Each line comes from the first visible
            // row of a non-ALL tab whose ID equals the result's parameter name, and carries a jump
            // URI to that row. The count is the number of results, whether or not a row was found.
            ClearMessageLog();

            ShowMessageLog();	//show

            string strMsg;
            int i, j, no;

            strMsg = DeviceItemLbl.Text + DeviceNameLbl.Text;
            Message(strMsg);
            strMsg = String.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Opening, DeviceDataHdr.HeaderText);
            Message(strMsg);

            if (cmp != null)
            {
                if (cmp.Length > 0)
                {
                    no = cmp.Length;
                    for (i = 0; i < cmp.Length; i++)
                    {
                        string pos = URI + "/";

                        for (j = 0; j < ClassificationTab.TabPages.Count; j++)
                        {
                            // パラメータの位置を特定する
                            if (ClassificationTab.TabPages[j].Name == "ALL")
                            {
                                continue;
                            }

                            bool matchFlag = false;
                            ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[j]);
                            // pos gains one escaped tab name for each non-ALL tab passed. A match
                            // on the n-th such tab therefore yields n tab segments, and
                            // IJumpableUri.Jump turns that segment count back into a tab index.
                            pos = pos + Uri.EscapeDataString(ClassificationTab.TabPages[j].Text) + "/";
                            int no_row = 0;

                            for (int k = 0; k < grd.RowCount; k++)
                            {
                                if (grd.Rows[k].Visible == true)
                                {
                                    no_row++;
                                    if (grd[0, k].Value.ToString() == cmp[i].ParameterName)
                                    {
                                        // The line has the ID right-aligned in 10 characters, five
                                        // spaces, the name fitted by LengthToString to 40 units,
                                        // Space2, and the result's descriptor.
                                        strMsg = grd[0, k].Value.ToString().Trim().PadLeft(10, ' ') + "     ";
                                        strMsg += LengthToString(grd[1, k].Value.ToString().Trim(), 40);
                                        strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;
                                        strMsg += cmp[i].Descriptor;

                                        // 親のTabPage内での行目を特定してURIを生成する
                                        string posWk = pos + Uri.EscapeDataString(cmp[i].ParameterName);
                        
                                        Uri jumpUri = new Uri(posWk);
                                        Message(strMsg, jumpUri);

                                        matchFlag = true;
                                        break;
                                    }
                                }
                            }

                            // Only the first matching tab reports a result, so the same parameter
                            // is not reported once per tab.
                            if (matchFlag == true)
                            {
                                break;
                            }
                        }
                    }
                }
                else
                {
                    no = 0;
                }
            }
            else
            {
                no = 0;
            }
            if (no <= 0)
            {
                strMsg = Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Ending0;
            }
            else
            {
                strMsg = String.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Ending1, no.ToString());
            }

            Message(strMsg);
        }

        /// <summary>
        /// デフォルト値比較メソッド
        /// </summary>
        private void CompareToDefaultValue()
        {
            // Lists, in the log, each visible row on the non-ALL tabs whose set value text differs
            // from its default value text, with a jump URI to the row and a closing count. The
            // comparison is on the displayed text only.
            try
            {
                
                string pos = URI + "/";
                int i, j, no;
                string strMsg;
            
                no = 0;
                this.Cursor = Cursors.WaitCursor;
                ClearMessageLog();

                strMsg = DeviceItemLbl.Text + DeviceNameLbl.Text;
                Message(strMsg);
                strMsg = String.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Opening, DefaultDataHdr.HeaderText);
                Message(strMsg);
                for (i = 0; i < this.ClassificationTab.TabPages.Count; i++)
                {

                    if (this.ClassificationTab.TabPages[i].Name=="ALL")
                    {
                        continue;
                    }
                    //対象デバイス
                    {
                        ParameterDataGridView grid = GetParameterDataGrid(ClassificationTab.TabPages[i]);
                        // Just as in CompareToCurrentDisp, each tab passed adds a segment, so the
                        // segment count in a row's URI encodes its tab index.
                        pos = pos + Uri.EscapeDataString(ClassificationTab.TabPages[i].Text) + "/";
                        int no_row = 0;
                        for (j = 0; j < grid.RowCount; j++)
                        {
                            if (grid.Rows[j].Visible == true)
                            {
                                no_row++;
                                if (grid[2, j].Value.ToString() != grid[5, j].Value.ToString())
                                {
                                    no++;
                                    // Each line holds the ID, the name (40 units), the set-value
                                    // label (12) and value (24), and the default label (12) and
                                    // value (24). Every part goes through LengthToString so the
                                    // columns line up in the log.
                                    strMsg = grid[0, j].Value.ToString().Trim().PadLeft(10, ' ') + "     ";
                                    strMsg += LengthToString(grid[1, j].Value.ToString().Trim(), 40);
                                    strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;
                                    strMsg += LengthToString(SetDataHdr.HeaderText.Trim(), 12);
                                    strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;

                                    strMsg += LengthToString(grid[2, j].Value.ToString().Trim(), 24);

                                    strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;
                                    strMsg += LengthToString(DefaultDataHdr.HeaderText.Trim(), 12);
                                    strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;

                                    strMsg += LengthToString(grid[5, j].Value.ToString().Trim(), 24);

                                    string posWk = pos + Uri.EscapeDataString(grid[0, j].Value.ToString());
                        
                                    Uri jumpUri = new Uri(posWk);
                                    Message(strMsg, jumpUri);
                                }
                            }
                        }
                    }
                }
                if (no <= 0)
                {
                    strMsg = Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Ending0;
                }
                else
                {
                    strMsg = String.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Ending1, no.ToString());
                }

                Message(strMsg);

                ShowMessageLog();

                this.Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// Fits text to length*(DefaultFont.Size-4) points. The text is shortened with "..." until
        /// it fits, then padded with spaces while the text plus ":" still fits. With an 8.25-point
        /// default font, lengths 40, 24 and 12 give 170, 102 and 51 points.
        /// </summary>
        private string LengthToString(string istr, int length)
        {
            Bitmap bmap = new Bitmap(1, 1);
            Graphics g = Graphics.FromImage(bmap);
            Font f = Control.DefaultFont;

            int paintWidth = Convert.ToInt32(length * (f.Size - 4));

            g.PageUnit = GraphicsUnit.Point;
            SizeF ssout = g.MeasureString(istr, f);
            string outstr;
            outstr = istr;
            // Shortening stops at one character plus "...", since i never reaches 0.
            for (int i = istr.Length - 1; i > 0; i--)
            {
                if (ssout.Width <= paintWidth)
                {
                    break;
                }
                outstr = istr.Substring(0, i) + "...";
                ssout = g.MeasureString(outstr, f);
            }
            ssout = g.MeasureString(outstr + ":", f);
            // Padding is capped at length*2 spaces, which ends the loop even when a space adds no
            // measurable width.
            for (int i = 0; i < length * 2; i++)
            {
                if (ssout.Width > paintWidth)
                {
                    break;
                }
                outstr += " ";
                ssout = g.MeasureString(outstr + ":", f);
            }
            g.Dispose();
            bmap.Dispose();
            return outstr;
        }

        /// <summary>
        /// ファイル情報比較メソッド
        /// </summary>
        /// <param name="filePath">パラメータファイルパス</param>
        private void CompareToFileValue(string filePath)
        {
            // Compares each visible row of a non-ALL tab with the file group that has the same
            // name as the tab's text. A row is reported when its ID is in that group but the set
            // value or the unit text differs. Rows missing from the file are not reported, and a
            // file that fails to parse logs an error line instead.
            try
            {
                string pos = URI + "/";

                this.Cursor = Cursors.WaitCursor;

                ClearMessageLog();
                ShowMessageLog();

                int g, i, j, no;
                string strMsg;

                no = 0;
                strMsg = DeviceItemLbl.Text + DeviceNameLbl.Text;
                Message(strMsg);
                strMsg = String.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Opening, Draviria.IntegrationUI.Properties.Strings.FileValue);
                Message(strMsg);

                // ファイルからList読み込み
                String fileVersion;
                String deviceTypeName;

                // Passing true makes any parse warnings use the comparison wording.
                bool result = GetImportParameter(filePath, out inports, true, out fileVersion, out deviceTypeName);
                if (result == false)
                {
                    strMsg = Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Error;
                    Message(strMsg);
                }
                else
                {
                    // file・画面に表示されているデータチェック
                    for (g = 0; g < ClassificationTab.TabPages.Count; g++)
                    {
                        // ALLは比較対象外
                        if (ClassificationTab.TabPages[g].Name == "ALL")
                        {
                            continue;
                        }

                        ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[g]);
                        pos = pos + Uri.EscapeDataString(ClassificationTab.TabPages[g].Text) + "/";
                        for (i = 0; i < this.inports.Count; i++)
                        {
                            if (ClassificationTab.TabPages[g].Text == this.inports[i].groupName)
                            {
                                int no_row = 0;
                                for (j = 0; j < grd.RowCount; j++)
                                {
                                    if (grd.Rows[j].Visible == true)
                                    {
                                        no_row++;
                                        for (int k = 0; k < this.inports[i].parameters.Count; k++)
                                        {
                                            if (grd[0, j].Value.ToString() == this.inports[i].parameters[k].ID)
                                            {
                                                // Both the value and the unit must match exactly as
                                                // text for the row to count as equal.
                                                if ((grd[2, j].Value.ToString() == this.inports[i].parameters[k].data) && (grd[4, j].Value.ToString() == this.inports[i].parameters[k].unit))
                                                {
                                                    break;
                                                }
                                                else
                                                {
                                                    no++;
                                                    strMsg = grd[0, j].Value.ToString().Trim().PadLeft(10, ' ') + "     ";
                                                    strMsg += LengthToString(grd[1, j].Value.ToString().Trim(), 40);
                                                    strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;
                                                    strMsg += LengthToString(SetDataHdr.HeaderText.Trim(), 12);
                                                    strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;
                                                    strMsg += LengthToString(grd[2, j].Value.ToString().Trim(), 24);
                                                    strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;
                                                    strMsg += LengthToString(Draviria.IntegrationUI.Properties.Strings.FileValue.Trim(), 12);
                                                    strMsg += Draviria.IntegrationUI.Properties.Strings.Space2;
                                                    strMsg += LengthToString(this.inports[i].parameters[k].data.Trim(), 24);

                                                    // 親のTabPage内での行目を特定してURIを生成する
                                                    string posWk = pos + Uri.EscapeDataString(grd[0, j].Value.ToString());
                        
                                                    Uri jumpUri = new Uri(posWk);
                                                    Message(strMsg, jumpUri);
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                    if (no <= 0)
                    {
                        strMsg = Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Ending0;
                    }
                    else
                    {
                        strMsg = String.Format(Draviria.IntegrationUI.Properties.Strings.Msg_Compare_Ending1, no.ToString());
                    }
                    Message(strMsg);
                }
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
            finally
            {
                // Restored in finally, so a failure during comparison does not leave the wait
                // cursor.
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// 文字列をトレース出力する
        /// </summary>
        /// <param name="wkstr">string</param>
        static private void OutputString(string wkstr)
        {
            Tracing.TraceEventError(0, wkstr);
        }

        #endregion

        #region グリッド

        private void ClassificationTab_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Gives the grid of the newly selected tab DisplayComboBox(true), just as every
            // refresh does for the selected tab.
            ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[ClassificationTab.SelectedIndex]);

            if (grd != null)
            {
                grd.DisplayComboBox(true);
            }
        }

        /// <summary>
        /// When the shared combo box loses focus, its text is reset to column 2 of the current row
        /// of the selected tab's grid, or to empty text when that cell is null. The reset happens
        /// only after load has finished.
        /// </summary>
        private void SetDataComboBox_Leave(object sender, EventArgs e)
        {
            ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[ClassificationTab.SelectedIndex]);

            if (grd != null)
            {
                grd.DisplayComboBox(true);
            }
            if (grd.CurrentCell == null)
            {
                return;
            }
            int sel = grd.CurrentCell.RowIndex;
            string setv = "";
            if (grd[2, sel].Value != null)
            {
                setv = grd[2, sel].Value.ToString();
            }
            if (initFlag == true)
            {
                SetDataComboBox.Text = setv;
            }
        }

        private void SetDataComboBox_TextUpdate(object sender, EventArgs e)
        {

        }

        private void SetDataComboBox_SelectionChangeCommitted(object sender, EventArgs e)
        {
            selectionChangeCommitted();
        }

        /// <summary>
        /// Applies the combo box choice to the selected row. It finds the group whose name equals
        /// the selected tab's text (the ALL tab matches group 0, named "ALL"), puts the item into
        /// column 2 and runs a SetParameterValueCommand through the transaction domain, so the
        /// change can be undone.
        /// </summary>
        private void selectionChangeCommitted()
        {
            ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[ClassificationTab.SelectedIndex]);
            int sel = grd.CurrentCell.RowIndex;
            string str = grd[2, sel].Value.ToString();
            try
            {
                if (initFlag == true)
                {
                    int i;
                    int blockIndex = -1;
                    for (i = 0; i < this.groups.Count; i++)
                    {
                        if (groups[i].groupName == this.ClassificationTab.TabPages[this.ClassificationTab.SelectedIndex].Text)
                        {
                            blockIndex = i;
                            break;
                        }
                    }
                    // A tab with no group of that name is left alone.
                    if (0 <= blockIndex)
                        if (blockIndex < this.groups.Count)
                        {
                            grd[2, sel].Value = SetDataComboBox.SelectedItem;

                            // コマンド発行する必要がある
                            SetParameterValueCommand setParameterValueCommand = new SetParameterValueCommand(ObjectStore, Device);

                            string dataWk = grd[0, sel].Value.ToString();

                            // The grid row is mapped to the parameter's index within the group by
                            // matching the ID. If no name matches, the grid row index is used as
                            // is.
                            for (int i3 = 0; i3 < groups[blockIndex].parameters.Count; i3++)
                            {
                                if(dataWk.Equals(groups[blockIndex].parameters[i3].Name))
                                {
                                    sel = i3;
                                    break;
                                }
                            }

                            setParameterValueCommand.AddParameterSettingValue(groups[blockIndex].parameters[sel], SetDataComboBox.SelectedItem.ToString());
                            setParameterValueCommand.Execute(TransactionDomain);
                        }
                }
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        private void SetDataComboBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Enter is consumed as a character here. KeyDown carries out the Enter action.
            if (e.KeyChar == '\r')
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Enter commits the choice, then moves the grid's current cell to column 0 of the next row
        /// below whose cell in the current column is visible, skipping hidden rows. Up and Down
        /// step through the items without wrapping.
        /// </summary>
        private void SetDataComboBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                selectionChangeCommitted();

                ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[ClassificationTab.SelectedIndex]);

                grd.Select();
                // Indices are held in short, so this expects fewer than 32768 rows.
                short columnSt, row;
                columnSt = (short)grd.CurrentCell.ColumnIndex;
                row = (short)grd.CurrentCell.RowIndex;
                while (row < grd.RowCount - 1)
                {
                    row += 1;
                    try
                    {
                        if (grd[columnSt, row].Visible == true)
                        {
                            grd.CurrentCell = grd[0, row];
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        CommonFunc.errorDispMessage(this, ex);
                        break;
                    }
                }

                e.Handled = true;
            }
            else if (e.KeyCode == Keys.Up)
            {
                if (SetDataComboBox.SelectedIndex > 0)
                {
                    SetDataComboBox.SelectedIndex -= 1;
                }

                e.Handled = true;
            }
            else if (e.KeyCode == Keys.Down)
            {
                if (SetDataComboBox.SelectedIndex < SetDataComboBox.Items.Count - 1)
                {
                    SetDataComboBox.SelectedIndex += 1;
                }

                e.Handled = true;
            }
        }
        #endregion グリッド

        #region 操作

        /// <summary>
        /// パラメータダウンロードメソッド
        /// </summary>
        /// <param name="eDownloadParam">ダウンロードタイプ</param>
        private void downloadParameters(EnumDownloadParam eDownloadParam)
        {
            // Select mode takes the selected, visible rows of the current tab. Changed mode takes,
            // across all non-ALL tabs, the visible rows whose column 0 is light pink and whose
            // column 2 is neither gold nor crimson. ParameterListDisplay uses those colours for
            // set value not equal to device value, Changed and Error. Only Changed mode returns
            // early on an empty list.
            try
            {
                ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[ClassificationTab.SelectedIndex]);
                List<Draviria.Integration.IParameter> list = new List<Draviria.Integration.IParameter>();
                // ダウンロードパラメータを作成
                if (eDownloadParam == EnumDownloadParam.Select)
                {
                    for (int i = 0; i < grd.RowCount; i++)
                    {
                        if (grd.Rows[i].Selected == true && grd.Rows[i].Visible == true)
                        {
                            list.Add((Draviria.Integration.IParameter)mDevice.ParameterList.GetParameter(grd[0, i].Value.ToString()));
                        }
                    }
                }
                // Changesダウンロードの場合　比較結果でパラメータカラーがピンクのもの
                else
                {
                    for (int i = 0; i < this.ClassificationTab.TabPages.Count; i++)
                    {
                        if (!(this.ClassificationTab.TabPages[i].Name == "ALL"))
                        {
                            ParameterDataGridView wkGrd = GetParameterDataGrid(ClassificationTab.TabPages[i]);
                            for (int j = 0; j < wkGrd.RowCount; j++)
                            {
                                if ((wkGrd[0, j].Style.BackColor == Color.LightPink) && (wkGrd.Rows[j].Visible == true)
                                    && (wkGrd[2, j].Style.BackColor != Color.Gold) && (wkGrd[2, j].Style.BackColor != Color.Crimson))
                                {
                                    list.Add((Draviria.Integration.IParameter)mDevice.ParameterList.GetParameter(wkGrd[0, j].Value.ToString()));
                                }
                            }
                        }
                    }
                    if (list.Count == 0)
                    {
                        return;
                    }
                }

                // 転送初期化
                Configuration.PrepareToUploadDownload();

                // パラメータダウンロード
                Configuration.DownloadParameters(mDevice, list);

                // パラメータダウンロード中断メッセージ
                Draviria.IntegrationUI.ProgressDialog pd = new ProgressDialog(mDevice, Draviria.IntegrationUI.Properties.Messages.DownLoadMessage, true);
                DialogResult result = pd.ShowDialog();

                // キャンセルが指定された場合
                if (result == System.Windows.Forms.DialogResult.Cancel)
                {
                    // ダウンロード中であれば
                    if (mDevice.ProgressEnd == false)
                    {
                        // ダウンロードをキャンセル
                        Configuration.CancelUploadDownload(mDevice);

                        MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.DownloadCancelMessage);
                        do
                        {
                            Application.DoEvents();
                        } while (Configuration.IsParameterDownloadable(mDevice) == false);

                        ParameterListDisplayCmpSearch();
                        Application.DoEvents();
                    }
                    else
                    {
                        ParameterListDisplayCmpSearch();
                        Application.DoEvents();
                    }
                }
                else
                {
                    ParameterListDisplayCmpSearch();
                }

                // ダウンロードが終了した場合
                // ダウンロード画面内でダウンロードが終了したら自動でウインドウは消される
                // その後、アップロードウインドウが別途開かれる
                if (mDevice.ProgressResult == ProgressResultTypes.Success)
                {
                    // 転送初期化
                    Configuration.PrepareToUploadDownload();

                    // パラメータアップロード
                    Configuration.UploadParameters(mDevice, list);
                    // After a successful download, the same parameters are uploaded again in a
                    // second progress dialog, and the groups are rebuilt from the device.
                    pd = null;
                    // パラメータアップロード
                    pd = new ProgressDialog(mDevice, Draviria.IntegrationUI.Properties.Messages.UpLoadMessage, true);
                    result = pd.ShowDialog();

                    // キャンセルが指定された場合
                    if (result == System.Windows.Forms.DialogResult.Cancel)
                    {
                        // アップロードをキャンセル
                        Configuration.CancelUploadDownload(mDevice);

                        MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.UploadCancelMessage);
                    }

                    groups.Clear();
                    GetParameterGroups(mDevice.ParameterList, groups);
                    CreateAllGroups();
                }
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// パラメータ全ダウンロードメソッド
        /// </summary>
        private void downloadAllParmeters()
        {
            // Downloads every parameter. After a cancel it waits, as downloadParameters does,
            // until the device is downloadable again. On success it uploads all parameters again
            // and then rebuilds and refreshes the grid.
            try
            {
                // 転送初期化
                Configuration.PrepareToUploadDownload();

                // パラメータダウンロード
                Configuration.DownloadAllParameters(mDevice);

                // パラメータダウンロード中断メッセージ
                Draviria.IntegrationUI.ProgressDialog pd = new ProgressDialog(mDevice, Draviria.IntegrationUI.Properties.Messages.DownLoadMessage, true);
                DialogResult result = pd.ShowDialog();

                // キャンセルが指定された場合
                if (result == System.Windows.Forms.DialogResult.Cancel)
                {
                    // ダウンロードをキャンセル
                    Configuration.CancelUploadDownload(mDevice);

                    MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.DownloadCancelMessage);
                    do
                    {
                        Application.DoEvents();
                    } while (Configuration.IsParameterDownloadable(mDevice) == false);

                    ParameterListDisplayCmpSearch();
                    Application.DoEvents();
                }
                else
                {
                    ParameterListDisplayCmpSearch();
                }

                ParameterListDisplayCmpSearch();

                // ダウンロードが終了した場合
                // ダウンロード画面内でダウンロードが終了したら自動でウインドウは消される
                // その後、アップロードウインドウが別途開かれる
                if (mDevice.ProgressResult == ProgressResultTypes.Success)
                {
                    // 転送初期化
                    Configuration.PrepareToUploadDownload();

                    // パラメータアップロード
                    Configuration.UploadAllParameters(mDevice);
                    pd = null;
                    // パラメータアップロード
                    pd = new ProgressDialog(mDevice, Draviria.IntegrationUI.Properties.Messages.UpLoadMessage, true);
                    result = pd.ShowDialog();

                    // キャンセルが指定された場合
                    if (result == System.Windows.Forms.DialogResult.Cancel)
                    {
                        // アップロードをキャンセル
                        Configuration.CancelUploadDownload(mDevice);
                    }
                    groups.Clear();
                    GetParameterGroups(mDevice.ParameterList, groups);//Getgroup
                    CreateAllGroups();
                    ParameterListDisplayCmpSearch();
                }
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// パラメータアップロードメソッド
        /// </summary>
        private void uploadParameters()
        {
            // Uploads the selected visible rows of the current tab, then rebuilds the groups and
            // refreshes the grid, whether the upload finished or was cancelled.
            try
            {
                ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[ClassificationTab.SelectedIndex]);
                if (grd != null)
                {
                    grd.DisplayComboBox(true);
                }

                // アップロードパラメータを作成
                List<Draviria.Integration.IParameter> list = new List<Draviria.Integration.IParameter>();
                for (int i = 0; i < grd.RowCount; i++)
                {
                    if (grd.Rows[i].Selected == true && grd.Rows[i].Visible == true)
                    {
                        list.Add((Draviria.Integration.IParameter)mDevice.ParameterList.GetParameter(grd[0, i].Value.ToString()));
                    }
                }

                // 転送初期化
                Configuration.PrepareToUploadDownload();

                // パラメータアップロードを実行
                Configuration.UploadParameters(mDevice, list);

                Draviria.IntegrationUI.ProgressDialog pd = new ProgressDialog(mDevice, Draviria.IntegrationUI.Properties.Messages.UpLoadMessage, true);
                DialogResult result = pd.ShowDialog();
                // キャンセルが指定された場合
                if (result == System.Windows.Forms.DialogResult.Cancel)
                {
                    // アップロードをキャンセル
                    Configuration.CancelUploadDownload(mDevice);

                    MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.UploadCancelMessage);
                }

                groups.Clear();
                GetParameterGroups(mDevice.ParameterList, groups);//Getgroup
                CreateAllGroups();
                ParameterListDisplayCmpSearch();
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// パラメータ全アップロードメソッド
        /// </summary>
        private void uploadAllParameters()
        {
            // Same as uploadParameters for every parameter; the selection is not consulted.
            try
            {
                // 転送初期化
                Configuration.PrepareToUploadDownload();

                // パラメータアップロードを実行
                Configuration.UploadAllParameters(mDevice);
                Draviria.IntegrationUI.ProgressDialog pd = new ProgressDialog(mDevice, Draviria.IntegrationUI.Properties.Messages.UpLoadMessage, true);
                DialogResult result = pd.ShowDialog();
                // キャンセルが指定された場合
                if (result == System.Windows.Forms.DialogResult.Cancel)
                {
                    // アップロードをキャンセル
                    Configuration.CancelUploadDownload(mDevice);

                    MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.UploadCancelMessage);
                }
                groups.Clear();
                GetParameterGroups(mDevice.ParameterList, groups); //Getgroup
                CreateAllGroups();
                ParameterListDisplayCmpSearch();
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// パラメータインポートメソッド
        /// </summary>
        private void ImportParameter()
        {
            try
            {
                // Fileを開く
                DialogResult ret = ParameterOpenFileDialog.ShowDialog();
                if (ret == System.Windows.Forms.DialogResult.OK)
                {
                    // A header whose device name lacks "Servo" gets an information box, and the
                    // import still goes ahead.
                    if (!IsParameterDeviceServo(ParameterOpenFileDialog.FileName))
                    {
                        MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.ImportParameterCsvMessage,
                                        Draviria.IntegrationUI.Properties.Messages.ImportParameterCsvCaption,
                                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    ImportParameter(ParameterOpenFileDialog.FileName);
                }
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// パラメータエクスポートメソッド
        /// </summary>
        private void ExportParameter()
        {
            try
            {
                // Fileを表示
                ParameterSaveFileDialog.Filter = Draviria.IntegrationUI.Properties.Strings.CsvFilter;
                DialogResult ret = ParameterSaveFileDialog.ShowDialog();

                if (ret == System.Windows.Forms.DialogResult.OK)
                {
                    // パラメータエクスポート
                    ExportParameter(ParameterSaveFileDialog.FileName);
                }
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// パラメータ比較メソッド
        /// </summary>
        private void CompareToCurrentValue()
        {
            // Only starts the comparison and shows a progress dialog. The results arrive through
            // Configuration.CompareFinished, which passes them on to CompareToCurrentDisp for this
            // device.
            try
            {
                // 現在値比較              
                Configuration.CompareAllParameters(mDevice);

                // 比較中断メッセージ
                Draviria.IntegrationUI.ProgressDialog pd = new ProgressDialog(mDevice, Draviria.IntegrationUI.Properties.Messages.CompareMessage, false);
                DialogResult result = pd.ShowDialog();
            }
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }
        #endregion

        #region メソッド
        /// <summary>
        /// Reads only the header line and rebuilds the device name from field 0 after the
        /// 11-character "DeviceName:" prefix, joined with fields 1 to Length-3. It returns true
        /// when that name contains "Servo". Any exception, or a header with fewer than three
        /// fields, gives false.
        /// </summary>
        private bool IsParameterDeviceServo(string filePath)
        {
            bool returnValue = false;

            TextFieldParser textFieldParser = null;

            string[] strdata;
            string deviceType;

            if (filePath != null)
            {
                try
                {
                    textFieldParser = new TextFieldParser(filePath, System.Text.Encoding.Default);

                    //ファイルの読み込み処理
                    textFieldParser.TrimWhiteSpace = false;
                    textFieldParser.TextFieldType = FieldType.Delimited;
                    textFieldParser.SetDelimiters(new string[] { Culture.TextInfo.ListSeparator });

                    strdata = textFieldParser.ReadFields();

                    // ファイルのヘッダー部分（ファイル内容の１行目）からデバイス名を取得
                    if (strdata != null && strdata.Length >= 3)
                    {
                        deviceType = strdata[0].Substring(11);

                        for (int i = 1; i < (strdata.Length - 2); i++)
                        {
                            deviceType = deviceType + Culture.TextInfo.ListSeparator + strdata[i];
                        }

                        // For example, [DeviceName:X Servo, Type:ParameterSet, Version:V] gives "X
                        // Servo" and true.
                        returnValue = (deviceType.Contains("Servo"));
                    }
                }
                catch (Exception)
                {
                    if (textFieldParser != null)
                    {
                        textFieldParser.Close();
                    }
                }
            }

            return returnValue;

        }
        #endregion

        #region IParameterCompareToCurrentValueCommandメンバ

        /// <summary>
        /// 現在値比較 コマンド状態取得
        /// </summary>
        /// <returns>現在値比較 コマンド状態</returns>
        CommandStates IParameterCompareToCurrentValueCommand.GetCommandState()
        {
            // Comparing with the device needs a live connection. Comparing with defaults or a file
            // works offline.
            if (mDevice.IsConnected == false)
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }

        /// <summary>
        /// 現在値比較 コマンド実行
        /// </summary>
        void IParameterCompareToCurrentValueCommand.Execute()
        {
            CompareToCurrentValue();
        }
        #endregion

        #region IParameterCompareToDefaultValueCommandメンバ

        /// <summary>
        /// デフォルト値比較 コマンド状態取得
        /// </summary>
        /// <returns>デフォルト値比較 コマンド状態</returns>
        CommandStates IParameterCompareToDefaultValueCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        /// <summary>
        /// デフォルト値比較 コマンド実行
        /// </summary>
        void IParameterCompareToDefaultValueCommand.Execute()
        {
            CompareToDefaultValue();
        }
        #endregion

        #region IParameterCompareToFileValueCommandメンバ

        /// <summary>
        /// ファイル値比較 コマンド状態取得
        /// </summary>
        /// <returns>ファイル値比較 コマンド状態</returns>
        CommandStates IParameterCompareToFileValueCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        /// <summary>
        /// ファイル値比較 コマンド実行
        /// </summary>
        void IParameterCompareToFileValueCommand.Execute()
        {
            // Fileを開く
            DialogResult ret = ParameterOpenFileDialog.ShowDialog();
            if (ret == System.Windows.Forms.DialogResult.OK)
            {
                CompareToFileValue(ParameterOpenFileDialog.FileName);
            }
        }
        #endregion

        #region IParameterDownloadCommandメンバ

        /// <summary>
        /// パラメータダウンロード コマンド状態取得
        /// </summary>
        /// <returns>パラメータダウンロード コマンド状態</returns>
        CommandStates IParameterDownloadCommand.GetCommandState()
        {
            if (mDevice.IsConnected == false)
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }

        /// <summary>
        /// パラメータダウンロード コマンド実行
        /// </summary>
        void IParameterDownloadCommand.Execute()
        {
            // Downloads only the rows selected on the current tab.
            downloadParameters(EnumDownloadParam.Select);
        }
        #endregion

        #region IParameterDownloadAllCommandメンバ

        /// <summary>
        /// パラメータ全ダウンロード コマンド状態取得
        /// </summary>
        /// <returns>パラメータ全ダウンロード コマンド状態</returns>
        CommandStates IParameterDownloadAllCommand.GetCommandState()
        {
            if (mDevice.IsConnected == false)
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }

        /// <summary>
        /// パラメータ全ダウンロード コマンド実行
        /// </summary>
        void IParameterDownloadAllCommand.Execute()
        {
            downloadAllParmeters();
        }
        #endregion

        #region IParameterDownloadChangedCommandメンバ

        /// <summary>
        /// 変更パラメータダウンロード コマンド状態取得
        /// </summary>
        /// <returns>変更パラメータダウンロード コマンド状態</returns>
        CommandStates IParameterDownloadChangedCommand.GetCommandState()
        {
            if (mDevice.IsConnected == false)
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }

        /// <summary>
        /// 変更パラメータダウンロード コマンド実行
        /// </summary>
        void IParameterDownloadChangedCommand.Execute()
        {
            // Downloads the rows that are marked as differing from the device on all group tabs.
            downloadParameters(EnumDownloadParam.Changed);
        }
        #endregion

        #region IParameterUploadCommandメンバ

        /// <summary>
        /// パラメータアップロード コマンド状態取得
        /// </summary>
        /// <returns>パラメータアップロード コマンド状態</returns>
        CommandStates IParameterUploadCommand.GetCommandState()
        {
            if (mDevice.IsConnected == false)
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }

        /// <summary>
        /// パラメータアップロード コマンド実行
        /// </summary>
        void IParameterUploadCommand.Execute()
        {
            uploadParameters();
        }
        #endregion

        #region IParameterUploadAllCommandメンバ

        /// <summary>
        /// パラメータ全アップロード コマンド状態取得
        /// </summary>
        /// <returns>パラメータ全アップロード コマンド状態</returns>
        CommandStates IParameterUploadAllCommand.GetCommandState()
        {
            if (mDevice.IsConnected == false)
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }

        /// <summary>
        /// パラメータ全アップロード コマンド実行
        /// </summary>
        void IParameterUploadAllCommand.Execute()
        {
            uploadAllParameters();
        }
        #endregion

        #region IParameterImportCommandメンバ

        /// <summary>
        /// パラメータインポート コマンド状態取得
        /// </summary>
        /// <returns>パラメータインポート コマンド状態</returns>
        CommandStates IParameterImportCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        /// <summary>
        /// パラメータインポート コマンド実行
        /// </summary>
        void IParameterImportCommand.Execute()
        {
            ImportParameter();
        }
        #endregion

        #region IParameterExportCommandメンバ

        /// <summary>
        /// パラメータエクスポート コマンド状態取得
        /// </summary>
        /// <returns>パラメータエクスポート コマンド状態</returns>
        CommandStates IParameterExportCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        /// <summary>
        /// パラメータエクスポート コマンド実行
        /// </summary>
        void IParameterExportCommand.Execute()
        {
            ExportParameter();
        }
        #endregion

        #region メッセージ ログ
        /// <summary>
        /// メッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        private void Message(string messageText)
        {
            // Every overload fetches the category log lazily and does nothing when no log service
            // is available.
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText);
            }
        }

        /// <summary>
        /// 重要度付きメッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        /// <param name="severity">重要度</param>
        private void Message(string messageText, MessageSeverity severity)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText, severity);
            }
        }

        /// <summary>
        /// オブジェクトを付けてメッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        /// <param name="tag">タグ</param>
        private void Message(string messageText, object tag)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText, tag);
            }
        }

        /// <summary>
        /// ジャンプURIを付けてメッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        /// <param name="jumpUri">ジャンプURI</param>
        private void Message(string messageText, Uri jumpUri)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText, jumpUri);
            }
        }

        /// <summary>
        /// オブジェクトと重要度をつけてメッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        /// <param name="tag">タグ</param>
        /// <param name="severity">重要度</param>
        private void Message(string messageText, object tag, MessageSeverity severity)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText, tag, severity);
            }
        }

        /// <summary>
        /// オブジェクトとジャンプ URI をつけてメッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        /// <param name="tag">タグ</param>
        /// <param name="jumpUri">ジャンプURI</param>
        private void Message(string messageText, object tag, Uri jumpUri)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText, tag, jumpUri);
            }
        }

        /// <summary>
        /// ジャンプ URI、重要度をつけてメッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        /// <param name="jumpUri">ジャンプURI</param>
        /// <param name="severity">重要度</param>
        private void Message(string messageText, Uri jumpUri, MessageSeverity severity)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText, jumpUri, severity);
            }
        }

        /// <summary>
        /// オブジェクト、ジャンプ URI、重要度をつけてメッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        /// <param name="tag">タグ</param>
        /// <param name="jumpUri">ジャンプURI</param>
        /// <param name="severity">重要度</param>
        private void Message(string messageText, object tag, Uri jumpUri, MessageSeverity severity)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText, tag, jumpUri, severity);
            }
        }

        /// <summary>
        /// オブジェクト、ジャンプ URI、ヘルプ URI、重要度をつけてメッセージをログ出力
        /// </summary>
        /// <param name="messageText">出力メッセージ</param>
        /// <param name="tag">タグ</param>
        /// <param name="jumpUri">ジャンプURI</param>
        /// <param name="helpUri">ヘルプURI</param>
        /// <param name="severity">重要度</param>
        private void Message(string messageText, object tag, Uri jumpUri, Uri helpUri, MessageSeverity severity)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(messageText, tag, jumpUri, helpUri, severity);
            }
        }

        /// <summary>
        /// ログ消去
        /// </summary>
        private void ClearMessageLog()
        {
            IMessageLogs2 messageLogs = MessageLogs;
            if (messageLogs != null)
            {
                // Clears only this editor's category, not the other logs.
                messageLogs.ClearMessageLog(MessageLogCategory);
            }
        }

        /// <summary>
        /// ログ表示
        /// </summary>
        private void ShowMessageLog()
        {
            IMessageLogs2 messageLogs = MessageLogs;
            if (messageLogs != null)
            {
                messageLogs.Show(MessageLogCategory);
            }
        }

        /// <summary>
        /// 指定されたジャンプ先へのジャンプ処理を実行する
        /// </summary>
        /// <param name="destination">ジャンプ先のURI</param>
        /// <param name="tag">ジャンプ時に使用するタグ</param>
        void IJumpableUri.Jump(Uri destination, object tag)
        {
            // Reverses the URIs built by the compare methods. With the device tag as the first
            // segment and the ID as the last, the tab index is Length-2 (the -1 and +incNo
            // cancel). For example, 4 segments select tab 2, the second tab after ALL. The ID row
            // is then selected, made current and scrolled into view.
            string[] strWk = destination.Segments;
            // ALLだった場合に対応する為、ALLの分タブ番号をインクリメント
            int incNo = 1; 
            if ((strWk != null) && (strWk.Length > 2))
            {
                // 対象のタブがあるかチェック
                if ((strWk.Length - 2) <= ClassificationTab.TabPages.Count - incNo)
                {
                    // ClassificationTab->TabPages
                    // ALLが'0'の可能性がある為、インデックス+１
                    ClassificationTab.SelectedIndex = strWk.Length - 2 - 1 + incNo;

                    // ParameterDataGridView
                    ParameterDataGridView grd = GetParameterDataGrid(ClassificationTab.TabPages[strWk.Length - 2 - 1 + incNo]);
                    if (grd != null)
                    {
                        for (int i = 0; i < grd.RowCount; i++)
                        {
                            // The last segment is unescaped before comparison, since the compare
                            // methods escaped the ID.
                            if (grd[0, i].Value.ToString() == Uri.UnescapeDataString(strWk[strWk.Length - 1]))
                            {
                                grd.ClearSelection();
                                grd.Rows[i].Selected = true;
                                grd.CurrentCell = grd[2, i];
                                // 表示が消えていないか確認
                                Rectangle rect = grd.GetRowDisplayRectangle(i, false);
                                // An all-zero display rectangle means the row is off screen, so
                                // the grid is scrolled to it.
                                if(rect.X == 0 && rect.Y == 0 && rect.Width == 0 && rect.Height == 0)
                                {
                                    grd.FirstDisplayedScrollingRowIndex = i;
                                }
                                break;
                            }
                        }
                    }

                }
            }
        }
        #endregion

        #region 右クリック

        /// <summary>
        /// Right-click enables the device-dependent menu items (download, upload, changed download,
        /// compare with current) only while the device is connected, then opens the menu at the
        /// click point relative to this control. The grids also route their clicks here.
        /// </summary>
        private void ParameterSet_MouseClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                if (this.Device.IsConnected == true)
                {
                    this.toolStripMenuItemDownLoad.Enabled = true;
                    this.toolStripMenuItemDownloadAll.Enabled = true;
                    this.toolStripMenuItemUpload.Enabled = true;
                    this.toolStripMenuItemUploadAll.Enabled = true;
                    this.toolStripMenuItemCurrent.Enabled = true;
                    this.toolStripMenuItemDownloadChanged.Enabled = true;
                }
                else
                {
                    this.toolStripMenuItemDownLoad.Enabled = false;
                    this.toolStripMenuItemDownloadAll.Enabled = false;
                    this.toolStripMenuItemUpload.Enabled = false;
                    this.toolStripMenuItemUploadAll.Enabled = false;
                    this.toolStripMenuItemCurrent.Enabled = false;
                    this.toolStripMenuItemDownloadChanged.Enabled = false;
                }
                this.contextMenuStripParameterSet.Show(this, e.X, e.Y);
            }
        }

        private void toolStripMenuItemDownLoad_Click(object sender, EventArgs e)
        {
            downloadParameters(EnumDownloadParam.Select);
        }

        private void toolStripMenuItemDownloadAll_Click(object sender, EventArgs e)
        {
            downloadAllParmeters();
        }

        private void toolStripMenuItemDownloadChanged_Click(object sender, EventArgs e)
        {
            downloadParameters(EnumDownloadParam.Changed);
        }

        private void toolStripMenuItemUpload_Click(object sender, EventArgs e)
        {
            uploadParameters();
        }

        private void toolStripMenuItemUploadAll_Click(object sender, EventArgs e)
        {
            uploadAllParameters();
        }

        private void toolStripMenuItemImport_Click(object sender, EventArgs e)
        {
            ImportParameter();
        }

        private void toolStripMenuItemExport_Click(object sender, EventArgs e)
        {
            ExportParameter();
        }

        private void toolStripMenuItemCurrent_Click(object sender, EventArgs e)
        {
            CompareToCurrentValue();
        }

        private void toolStripMenuItemDefault_Click(object sender, EventArgs e)
        {
            CompareToDefaultValue();
        }

        private void toolStripMenuItemFile_Click(object sender, EventArgs e)
        {
            // Fileを開く
            DialogResult ret = ParameterOpenFileDialog.ShowDialog();
            if (ret == System.Windows.Forms.DialogResult.OK)
            {
                CompareToFileValue(ParameterOpenFileDialog.FileName);
            }
        }

        private void toolStripMenuItemPrint_Click(object sender, EventArgs e)
        {
            ListPrintPreview();
        }
        #endregion

        /// <summary>
        /// ダウンロード対象の種類
        /// </summary>
        private enum EnumDownloadParam : int
        {
            /// <summary>
            /// Select downloads the selected rows of the current tab. Changed downloads the rows
            /// marked as differing on every group tab.
            /// </summary>
            Select = 0,
            Changed = 1,
        }

        /// <summary>
        /// ファイルから読み込んだパラメータ
        /// </summary>
        private struct inportParameter
        {
            /// <summary>
            /// One parameter row from a CSV file: ID from field 0, data from field 2, unit from
            /// field 4, comment from field 7 or empty, each with any surrounding quotes removed.
            /// </summary>
            public string ID;
            public string data;
            public string unit;
            public string comment;
        }

        /// <summary>
        /// ファイルから読み込んだパラメータグループ
        /// </summary>
        private struct inportParameterGroup
        {
            /// <summary>
            /// A group name row from the file and the parameter rows that follow it, up to the next
            /// group.
            /// </summary>
            public string groupName;
            public List<inportParameter> parameters;
        }
    }
}
