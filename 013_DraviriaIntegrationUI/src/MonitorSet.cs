/*
 * Dialog that creates a new monitor or edits an existing one: the user picks a display type, a
 * cycle value and an ordered list of device parameters, each with a display unit and coefficient.
 * The constructor copies the passed monitor's items into setInfos, which stays index-aligned with
 * the rows of ChannelListGrd. Add, Delete, Up, Down and cell edits change that list and then
 * redraw or patch the grid, while ButtonCheck keeps the buttons in line with the row count and
 * selection. SetBtn_Click validates the inputs and builds a CreateNewMonitorCommand when no
 * monitor was passed, or a ChangeMonitorSettingCommand otherwise, then runs it in a lazily created
 * transaction domain and closes with OK. Services are resolved lazily from the service provider,
 * and FormClosed releases the process observer and the transaction domain.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Syritia.Components.Tracing;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationImpl;
using Draviria.IntegrationDomain;
using Syritia.ObjectStore;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// モニタ設定ダイアログ
    /// </summary>
    public class MonitorSet : FormAccessingCommonResources
    {
        /// <summary>ChannelListGrd の列（No, Device, ID, Name, Unit, Coefficient）。</summary>
        private enum Items { No, DeviceName, DataName, DataExplain, Unit, Coefficient }

        /// <summary>
        /// Inclusive lower bound for the cycle value checked in SetBtn_Click: 100 and 1000 pass,
        /// while 99 or 1001 show MonitorCycleRangeError and keep the dialog open.
        /// </summary>
        private const int INTERVAL_MIN = 100;

        /// <summary>
        /// Inclusive upper bound paired with INTERVAL_MIN; text that is not an integer at all is
        /// rejected earlier with MonitorCycleError.
        /// </summary>
        private const int INTERVAL_MAX = 1000;

        /// <summary>
        /// オブジェクトストア
        /// </summary>
        private IObjectStore mObjectStore;

        /// <summary>
        /// コンフィグレーション
        /// </summary>
        private IConfiguration mConfiguration;

        /// <summary>
        /// モニタマネージャ
        /// </summary>
        private IMonitorManager mMonitorManager;

        /// <summary>
        /// トランザクション ドメイン
        /// </summary>
        private ITransactionDomain mTransactionDomain;

        /// <summary>
        /// プロセス オブザーバ
        /// </summary>
        private IProcessObserver mProcessObserver;

        /// <summary>
        /// サービス プロバイダ
        /// </summary>
        IServiceProvider mServiceProvider;

        /// <summary>
        /// モニタ
        /// </summary>
        private IMonitor mMonitor;

        /// <summary>
        /// One entry per grid row. Because this is a struct, an element read from setInfos is a
        /// copy, so any change has to be written back by index, as ChannelListGrd_CellEndEdit does.
        /// </summary>
        private struct monitorSetInfo
        {
            /// <summary>
            /// Device object resolved by display name through Configuration.
            /// </summary>
            public IDevice device;

            public string DeviceName;

            public string DisplayUnit;

            /// <summary>
            /// Coefficient shown in the Coefficient column; rows added in this dialog start at 1.0.
            /// </summary>
            public decimal TransformCoefficient;

            /// <summary>
            /// Set only for rows loaded from an existing monitor; DisplayList shows it in place of
            /// the name when parameterInfo is null.
            /// </summary>
            public string parameterID;

            /// <summary>
            /// Null when the process observer's item list for the device has no entry for the ID,
            /// which DisplayList marks with an error text.
            /// </summary>
            public IParameterItemInfo parameterInfo;

            /// <summary>
            /// Stored item of the edited monitor, or null for rows added here; the update branch of
            /// SetBtn_Click chooses the MonitorParameterInfo constructor by this.
            /// </summary>
            public IMonitorItem monitorItem;
        }

        /// <summary>
        /// Entry i describes grid row i; the handlers index both by the same row number, so every
        /// edit path has to keep this alignment.
        /// </summary>
        List<monitorSetInfo> setInfos;

        /// <summary>
        /// 追加フラグ
        /// </summary>
        bool AddFlag;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="serviceProvider">サービスプロバイダ</param>
        /// <param name="monitor">　モニタ情報　</param>
        public MonitorSet(IServiceProvider serviceProvider, IMonitor monitor)
            : base(serviceProvider)
        {
            // デザイナサポートのため
            InitializeComponent();
            // Must be assigned before the MonitorManager and Configuration properties are used
            // just below, since both resolve their service through this field.
            mServiceProvider = serviceProvider;
            mMonitor = monitor;
            setInfos = new List<monitorSetInfo>();
            // The observer obtained here is used for parameter lookups, passed to MonitorSelect
            // and the update command, and released in MonitorSet_FormClosed.
            mProcessObserver = this.MonitorManager.GetProcessObserver(this);

            if (mMonitor != null)
            {
                if (0 < mMonitor.Items.Count)
                {
                    for (int i=0; i<mMonitor.Items.Count; i++)
                    { 
                        monitorSetInfo setInfo;
                        setInfo.device = this.Configuration.GetDeviceByName(mMonitor.Items[i].DeviceName);
                        setInfo.DeviceName = mMonitor.Items[i].DeviceName;
                        // The initial unit comes from the stored monitor item.
                        setInfo.DisplayUnit = mMonitor.Items[i].DisplayUnit;
                        setInfo.TransformCoefficient = mMonitor.Items[i].TransformCoefficient;
                        // ParameterGet reads setInfo.device, so the device has to be resolved
                        // first.
                        setInfo.parameterInfo = ParameterGet(setInfo.device, mMonitor.Items[i].ParameterId);
                        setInfo.parameterID = mMonitor.Items[i].ParameterId;
                        // Keeping the original item marks the row as existing, which makes
                        // SetBtn_Click rebuild it from the item rather than from device and
                        // parameterInfo.
                        setInfo.monitorItem = mMonitor.Items[i];
                        this.setInfos.Add(setInfo);
                    }
                }
            }
        }

        /// <summary>
        /// パラメータアイテム情報取得
        /// </summary>
        /// <param name="device">Ｄｅｖｉｃｅオブジェクト</param>
        /// <param name="parameterID">パラメタＩＤ</param>
        /// <returns>パラメータアイテム情報</returns>
        public IParameterItemInfo ParameterGet(IDevice device, string parameterID)
        {
            // Looks the ID up in the item list the observer returns for the device's SystemTag; a
            // missing ID yields null instead of an exception.
            if (mProcessObserver.GetItemList(device.SystemTag).ContainsKey(parameterID))
            {
                return mProcessObserver.GetItemList(device.SystemTag)[parameterID];
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// オブジェクトストア
        /// </summary>
        protected IObjectStore ObjectStore
        {
            // Resolved once on first use and cached; while no service provider is set, or the
            // provider returns null, the lookup is retried on every access.
            get
            {
                if ((this.mObjectStore == null)
                    && (mServiceProvider != null))
                {
                    this.mObjectStore =
                        (IObjectStore)mServiceProvider.GetService(
                            typeof(IObjectStore));
                }

                return this.mObjectStore;
            }
        }

        /// <summary>
        /// コンフィグレーション
        /// </summary>
        protected IConfiguration Configuration
        {
            // Same lazy, cached lookup as ObjectStore, here for IConfiguration.
            get
            {
                if ((this.mConfiguration == null)
                    && (this.mServiceProvider != null))
                {
                    this.mConfiguration = (IConfiguration)
                        this.mServiceProvider.GetService(
                        typeof(IConfiguration));
                }

                return this.mConfiguration;
            }
        }

        /// <summary>
        /// モニタマネージャ
        /// </summary>
        protected IMonitorManager MonitorManager
        {
            // Same lazy, cached lookup, used by the constructor to get the process observer and by
            // both commands in SetBtn_Click.
            get
            {
                if ((this.mMonitorManager == null)
                    && (this.mServiceProvider != null))
                {
                    this.mMonitorManager = (IMonitorManager)
                        this.mServiceProvider.GetService(
                            typeof(IMonitorManager));
                }

                return this.mMonitorManager;
            }
        }

        /// <summary>
        /// モニタ
        /// </summary>
        public IMonitor Monitor
        {
            // After a successful create in SetBtn_Click this returns the monitor the command
            // produced, so the caller can read it once the dialog returns OK.
            get
            {
                return this.mMonitor;
            }
        }

        /// <summary>
        /// トランザクションドメイン
        /// </summary>
        public ITransactionDomain TransactionDomain
        {
            // Created from the object store on first access and reused for later commands; stays
            // null when no object store is available. MonitorSet_FormClosed closes it.
            get
            {
                if (this.mTransactionDomain == null)
                {
                    IObjectStore objectStore = this.ObjectStore;
                    if (objectStore != null)
                    {
                        this.mTransactionDomain =
                            objectStore.CreateTransactionDomain();
                    }
                }

                return this.mTransactionDomain;
            }
        }

        #region イベント関連
        /// <summary>
        /// ロードイベントハンドラ
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void MonitorSet_Load(object sender, EventArgs e)
        {
            // Any failure while preparing the dialog is traced and shown, and ends the dialog with
            // Cancel.
            try
            {
                // 選択状態の設定
                this.ChannelListGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                // 終端の空行抑止
                this.ChannelListGrd.AllowUserToAddRows = false;
                // 行削除禁止
                this.ChannelListGrd.AllowUserToDeleteRows = false;
               
                //No.
                this.ChannelListGrd.Columns[0].ReadOnly = true;
                // Sorting is disabled on every column because sorting would reorder grid rows
                // without reordering setInfos, breaking the row-to-entry alignment.
                this.ChannelListGrd.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                //D-Name
                this.ChannelListGrd.Columns[1].ReadOnly = true;
                this.ChannelListGrd.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                //DID
                this.ChannelListGrd.Columns[2].ReadOnly = true;
                this.ChannelListGrd.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
                //DataName
                this.ChannelListGrd.Columns[3].ReadOnly = true;
                this.ChannelListGrd.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
                //Unit
                this.ChannelListGrd.Columns[4].ReadOnly = false;
                // Unit and Coefficient (columns 4 and 5) are the only editable columns; their
                // edits are handled in ChannelListGrd_CellEndEdit.
                this.ChannelListGrd.Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
                //係数
                this.ChannelListGrd.Columns[5].ReadOnly = false;
                this.ChannelListGrd.Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;

                if (mMonitor != null)
                {
                    // 更新 ----------

                    AddFlag = false;
                    // 画面制御(モニタタイプ)
                    if (mMonitor.MonitorType == MonitorTypes.TimeChart)
                    {
                        // For an existing monitor the type radios are locked so the type cannot
                        // change in edit mode, and the checked radio reflects the stored type. For
                        // any other type both radios keep their designer state and stay enabled.
                        DispTypeRdo1.Enabled = false;
                        DispTypeRdo2.Enabled = false;
                        DispTypeRdo1.Checked = true;
                        DispTypeRdo2.Checked = false;
                    }
                    else if (mMonitor.MonitorType == MonitorTypes.FFT)
                    {
                        DispTypeRdo1.Enabled = false;
                        DispTypeRdo2.Enabled = false;
                        DispTypeRdo1.Checked = false;
                        DispTypeRdo2.Checked = true;
                    }
                    // モニタサイクル
                    MonitorCycleTxt.Text = mMonitor.Interval.ToString();
                    // リスト設定
                    DisplayList();
                    // DisplayList has to fill the grid before ButtonCheck, which reads the row
                    // count and selection.
                    ButtonCheck();
                    // Set starts enabled in edit mode, so the existing settings can be saved
                    // unchanged.
                    SetBtn.Enabled = true;
                }
                else
                {
                    // 新規 ----------

                    AddFlag = true;
                    // 画面制御(モニタタイプ)
                    DispTypeRdo1.Enabled = true;
                    // For a new monitor the type can be chosen freely and defaults to the first
                    // radio, which SetBtn_Click maps to TimeChart.
                    DispTypeRdo2.Enabled = true;
                    DispTypeRdo1.Checked = true;
                    DispTypeRdo2.Checked = false;
                    // モニタサイクル
                    MonitorCycleTxt.Text = "200";
                    // 上下追加行削除ボタン
                    this.UpBtn.Enabled = false;
                    // With an empty list nothing can be moved or deleted, and Set stays disabled
                    // until rows are added.
                    this.DownBtn.Enabled = false;
                    this.AddBtn.Enabled = true;
                    this.DeleteBtn.Enabled = false;
                    // 設定ボタン
                    this.SetBtn.Enabled = false;
                    // キャンセルボタン
                    this.CancelBtn.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);

                // Cancel tells the caller that nothing was saved.
                DialogResult = DialogResult.Cancel;
                Close();
            }
        }

        /// <summary>
        /// フォームクローズイベント
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void MonitorSet_FormClosed(object sender, FormClosedEventArgs e)
        {
            try
            {
                // Releases the observer taken in the constructor; this runs on every close,
                // including Cancel.
                this.mProcessObserver.Release();

                // The domain exists only if TransactionDomain was read, which happens only in
                // SetBtn_Click.
                if (this.mTransactionDomain != null)
                {
                    this.mTransactionDomain.Close();

                    // The store's current domain is cleared only when it is this dialog's domain,
                    // so a domain set by other code is left in place.
                    IObjectStore objectStore = this.ObjectStore;
                    if ((objectStore != null)
                        && (objectStore.CurrentTransactionDomain == this.mTransactionDomain))
                    {
                        objectStore.CurrentTransactionDomain = null;
                    }

                    this.mTransactionDomain = null;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
        }

        /// <summary>
        /// リスト表示
        /// </summary>
        private void DisplayList()
        {
            // The grid's row count is taken from the list, so a shorter list drops trailing rows
            // and an empty list clears the grid.
            if ((this.setInfos != null) && (0 <= this.setInfos.Count))
            {
                this.ChannelListGrd.RowCount = this.setInfos.Count;

                for (int i = 0; i < this.setInfos.Count; i++)
                {
                    // Row numbers are 1-based and recomputed on every redraw, so they follow
                    // deletions and moves.
                    this.ChannelListGrd[(int)Items.No, i].Value = (i + 1).ToString();
                    this.ChannelListGrd[(int)Items.DeviceName, i].Value = this.setInfos[i].DeviceName;
                    if (this.setInfos[i].parameterInfo != null)
                    {
                        this.ChannelListGrd[(int)Items.DataName, i].Value = this.setInfos[i].parameterInfo.Name;
                        this.ChannelListGrd[(int)Items.DataExplain, i].Value = this.setInfos[i].parameterInfo.Descriptor;
                        // Error text is cleared explicitly because rows are reused after a move or
                        // delete and may still carry the marker from a previous entry.
                        this.ChannelListGrd[(int)Items.DataName, i].ErrorText = null;
                    }
                    else
                    {
                        this.ChannelListGrd[(int)Items.DataName, i].Value = this.setInfos[i].parameterID;
                        this.ChannelListGrd[(int)Items.DataExplain, i].Value = string.Empty;
                        // A parameter the observer no longer lists is shown by its stored ID, with
                        // an error marker in the name cell.
                        this.ChannelListGrd[(int)Items.DataName, i].ErrorText = Properties.Strings.UnavailableParameter;
                    }
                    this.ChannelListGrd[(int)Items.Unit, i].Value = this.setInfos[i].DisplayUnit;
                    // The coefficient is held as text in the grid; SetBtn_Click parses it back
                    // with decimal.Parse.
                    this.ChannelListGrd[(int)Items.Coefficient, i].Value = this.setInfos[i].TransformCoefficient.ToString();
                }
            }
        }

        /// <summary>
        /// 設定ボタンのクリックイベントハンドラ
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void SetBtn_Click(object sender, EventArgs e)
        {
            // Any exception, including a coefficient cell that decimal.Parse rejects, is traced
            // and shown, and the dialog stays open.
            try
            {
                // When no monitor was passed to the constructor a new one is created; otherwise
                // the passed monitor is changed.
                if (this.AddFlag)
                {
                    // 新規 ----------

                    CreateNewMonitorCommand cmd = new CreateNewMonitorCommand(
                        this.ObjectStore, this.MonitorManager);

                    // モニタサイクル
                    int mCycle;
                    // Validation runs in this order: cycle parse, cycle range, then item count for
                    // the chosen type. The first failure shows a message and returns without
                    // executing anything.
                    bool ret = int.TryParse(this.MonitorCycleTxt.Text, out mCycle);
                    if (ret)
                    {
                        if (INTERVAL_MIN <= mCycle && mCycle <= INTERVAL_MAX)
                        {
                            cmd.Interval = mCycle;
                        }
                        else
                        {
                            string appName = this.CommonResources.ApplicationName;
                            MessageBox.Show(Properties.Messages.MonitorCycleRangeError, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }
                    }
                    else
                    {
                        string appName = this.CommonResources.ApplicationName;
                        MessageBox.Show(Properties.Messages.MonitorCycleError, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return;
                    }
                    // モニタタイプ
                    if (this.DispTypeRdo2.Checked)
                    {
                        // The second radio maps to FFT, which allows at most 8 items; for example,
                        // 9 items show MonitorGraphCountError formatted with 8 and abort.
                        if (setInfos != null && 8 < setInfos.Count)
                        {
                            string appName = this.CommonResources.ApplicationName;
                            string strMessage = string.Format(Properties.Messages.MonitorGraphCountError, 8);
                            MessageBox.Show(strMessage, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;                            
                        }
                        else
                        {
                            cmd.MonitorType = MonitorTypes.FFT;
                        }
                    }
                    else
                    {
                        // TimeChart allows at most 50 items; 51 or more abort with the same
                        // message formatted with 50.
                        if (setInfos != null && 50 < setInfos.Count)
                        {
                            string appName = this.CommonResources.ApplicationName;
                            string strMessage = string.Format(Properties.Messages.MonitorGraphCountError, 50);
                            MessageBox.Show(strMessage, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }
                        else
                        {
                            cmd.MonitorType = MonitorTypes.TimeChart;
                        }
                    }
                    // パラメータ
                    cmd.Parameters.Clear();
                    if (this.setInfos != null && 0 < this.setInfos.Count)
                    {
                        for (int i = 0; i < this.setInfos.Count; i++)
                        {
                            // The coefficient is taken from the grid text, not from setInfos; a
                            // null cell or text that is not a decimal makes Parse throw, and the
                            // outer catch reports it.
                            decimal coefficient = decimal.Parse(this.ChannelListGrd[(int)Items.Coefficient, i].Value as string);
                            string unit;
                            // An empty unit cell may hold null, which becomes an empty string.
                            if (this.ChannelListGrd[(int)Items.Unit, i].Value != null)
                            {
                                unit = this.ChannelListGrd[(int)Items.Unit, i].Value as string;
                            }
                            else
                            {
                                unit = "";
                            }
                            MonitorParameterInfo parame = new MonitorParameterInfo(
                                this.setInfos[i].device,
                                this.setInfos[i].parameterInfo,
                                coefficient,
                                unit);
                            // Parameters are added in grid order, so row order becomes item order
                            // in the command.
                            cmd.Parameters.Add(parame);
                        }
                    }

                    // ゲット ----------
                    ITransactionDomain transactionDomain = this.TransactionDomain;
                    // The command runs in the dialog's transaction domain, and ClearTransactions
                    // is then called on that same domain.
                    cmd.Execute(transactionDomain);
                    transactionDomain.ClearTransactions();

                    // Publishes the new monitor through the Monitor property.
                    this.mMonitor = cmd.CreatedMonitor;
                }
                else
                {
                    // 更新 ----------

                    ChangeMonitorSettingCommand cmd = new ChangeMonitorSettingCommand(
                        this.ObjectStore, this.MonitorManager, this.mMonitor);

                    // モニタサイクル
                    int mCycle;
                    // Same validation order and limits as the create branch.
                    bool ret = int.TryParse(this.MonitorCycleTxt.Text, out mCycle);
                    if (ret)
                    {
                        if (INTERVAL_MIN <= mCycle && mCycle <= INTERVAL_MAX)
                        {
                            cmd.Interval = mCycle;
                        }
                        else
                        {
                            string appName = this.CommonResources.ApplicationName;
                            MessageBox.Show(Properties.Messages.MonitorCycleRangeError, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }
                    }
                    else
                    {
                        string appName = this.CommonResources.ApplicationName;
                        MessageBox.Show(Properties.Messages.MonitorCycleError, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return;
                    }
                    // モニタタイプ
                    if (this.DispTypeRdo2.Checked)
                    {
                        if (setInfos != null && 8 < setInfos.Count)
                        {
                            string appName = this.CommonResources.ApplicationName;
                            string strMessage = string.Format(Properties.Messages.MonitorGraphCountError, 8);
                            MessageBox.Show(strMessage, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }
                        else
                        {
                            cmd.MonitorType = MonitorTypes.FFT;
                        }
                    }
                    else
                    {
                        if (setInfos != null && 50 < setInfos.Count)
                        {
                            string appName = this.CommonResources.ApplicationName;
                            string strMessage = string.Format(Properties.Messages.MonitorGraphCountError, 50);
                            MessageBox.Show(strMessage, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }
                        else
                        {
                            cmd.MonitorType = MonitorTypes.TimeChart;
                        }
                    }
                    // パラメータ
                    cmd.Parameters.Clear();
                    if (this.setInfos != null && 0 < this.setInfos.Count)
                    {
                        for (int i = 0; i < this.setInfos.Count; i++)
                        {
                            decimal coefficient = decimal.Parse(this.ChannelListGrd[(int)Items.Coefficient, i].Value as string);
                            string unit;
                            if (this.ChannelListGrd[(int)Items.Unit, i].Value != null)
                            {
                                unit = this.ChannelListGrd[(int)Items.Unit, i].Value as string;
                            }
                            else
                            {
                                unit = "";
                            }
                            MonitorParameterInfo parame;
                            // Rows added in this dialog have no stored item and are built from
                            // device and parameterInfo, as in the create branch.
                            if (this.setInfos[i].monitorItem == null)
                            {
                                parame = new MonitorParameterInfo(
                                    this.setInfos[i].device,
                                    this.setInfos[i].parameterInfo,
                                    coefficient,
                                    unit);
                            }
                            else
                            {
                                // Rows that came from the edited monitor are rebuilt from their
                                // stored item, then the unit and coefficient from the grid
                                // override the item's values.
                                parame = new MonitorParameterInfo(
                                    this.Configuration,
                                    this.mProcessObserver,
                                    this.setInfos[i].monitorItem);
                                parame.DisplayUnit = unit;
                                parame.TransformCoefficient = coefficient;
                            }
                            cmd.Parameters.Add(parame);
                        }
                    }

                    // ゲット ----------
                    ITransactionDomain transactionDomain = this.TransactionDomain;
                    // mMonitor is left as it was, since this command works on the monitor that was
                    // passed in.
                    cmd.Execute(transactionDomain);
                    transactionDomain.ClearTransactions();
                }

                // ダイアログを閉じる
                DialogResult = DialogResult.OK;
                // OK is reached only after the command executed without throwing.
                Close();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// キャンセルクリックイベントハンドラ
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void CancelBtn_Click(object sender, EventArgs e)
        {
            // Closing triggers MonitorSet_FormClosed, which releases the observer.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// 追加ボタンのクリックイベントハンドラ
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void AddBtn_Click(object sender, EventArgs e)
        {
            try
            {
                // The Configuration property is read here, before mConfiguration is used directly
                // below, so the field is filled by then.
                MonitorSelect frm = new MonitorSelect(this.CommonResources,
                    this.mProcessObserver, this.Configuration.Devices, this.ChannelListGrd);

                // Nothing changes unless the selection dialog returns OK.
                DialogResult ret = frm.ShowDialog();
                if (ret == DialogResult.OK)
                {
                    IDevice device = frm.Device;
                    List<IParameterItemInfo> parameters = frm.Parameters;

                    if (parameters != null && 0 < parameters.Count)
                    {
                        // 行数取得
                        int count = this.ChannelListGrd.RowCount;
                        // 行数を設定
                        this.ChannelListGrd.RowCount = count + parameters.Count;
                        // Rows are appended after the existing ones. For example, with 3 rows and
                        // 2 selected parameters the grid grows to 5, and the new rows at indices 3
                        // and 4 are numbered 4 and 5.
                        for (int i = 0; i < parameters.Count; i++)
                        {
                            monitorSetInfo setInfo = new monitorSetInfo();
                            // All new rows share the one device returned by MonitorSelect,
                            // resolved again by its display name.
                            setInfo.device = this.mConfiguration.GetDeviceByName(device.DisplayName);
                            setInfo.DeviceName = device.DisplayName;
                            // The display unit defaults to the parameter's own unit name, and the
                            // coefficient to 1.0.
                            setInfo.DisplayUnit = parameters[i].UnitName;
                            setInfo.TransformCoefficient = 1.0M;
                            setInfo.parameterInfo = parameters[i];
                            // A missing stored item marks the row as new for the update branch of
                            // SetBtn_Click.
                            setInfo.monitorItem = null;
                            // Lands in setInfos at index count + i, matching the grid row filled
                            // just below.
                            this.setInfos.Add(setInfo);

                            this.ChannelListGrd[(int)Items.No, count + i].Value = (count + 1 + i).ToString();
                            this.ChannelListGrd[(int)Items.DeviceName, count + i].Value = device.DisplayName;
                            this.ChannelListGrd[(int)Items.DataName, count + i].Value = parameters[i].Name;
                            this.ChannelListGrd[(int)Items.DataExplain, count + i].Value = parameters[i].Descriptor;
                            this.ChannelListGrd[(int)Items.Unit, count + i].Value = parameters[i].UnitName;
                            this.ChannelListGrd[(int)Items.Coefficient, count + i].Value = setInfo.TransformCoefficient.ToString();
                        }
                    }
                    // 設定ボタン
                    this.SetBtn.Enabled = true;

                    // Set is enabled and the other buttons rechecked even when the selection
                    // returned no parameters.
                    this.ButtonCheck();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 削除ボタンのクリックイベントハンドラ
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void DeleteBtn_Click(object sender, EventArgs e)
        {
            try
            {
                // Acts only when at least one row is selected.
                if (0 < this.ChannelListGrd.SelectedRows.Count)
                {
                    int count = 0;
                    // Walks the grid, which still has the old layout, and removes matching entries
                    // from setInfos; count shifts the index because each removal moves later
                    // entries left. For example, with rows 1 and 3 selected, i = 1 removes index
                    // 1, then i = 3 removes index 2, which is the original fourth entry.
                    for (int i = 0; i < this.ChannelListGrd.Rows.Count; i++)
                    {
                        if (this.ChannelListGrd.Rows[i].Selected == true)
                        {
                            this.setInfos.RemoveAt(i - count);
                            count++;
                        }
                    }

                    // 設定ボタン
                    this.SetBtn.Enabled = true;

                    // Redraws from the shortened list, which also reduces the grid's row count.
                    this.DisplayList();

                    this.ButtonCheck();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ↑ボタンのクリックイベントハンドラ
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void UpBtn_Click(object sender, EventArgs e)
        {
            try
            {
                // Uses the current cell's row, not the selected rows.
                int idx = this.ChannelListGrd.CurrentCell.RowIndex;
                if ((0 < idx) && (idx + 1 <= this.ChannelListGrd.RowCount))
                {
                    // Inserting a copy one place above pushes the original down to idx + 1, where
                    // it is removed. For example, [A, B, C] with idx 2: inserting C at 1 gives [A,
                    // C, B, C], and removing index 3 gives [A, C, B].
                    this.setInfos.Insert(idx - 1, setInfos[idx]);
                    this.setInfos.RemoveAt(idx + 1);

                    // 設定ボタン
                    this.SetBtn.Enabled = true;

                    this.DisplayList();

                    // Moves the current cell to the entry's new position, so repeated clicks keep
                    // moving the same entry.
                    this.ChannelListGrd.CurrentCell = this.ChannelListGrd[(int)Items.No, idx - 1];
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// ↓ボタンのクリックイベントハンドラ
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void DownBtn_Click(object sender, EventArgs e)
        {
            try
            {
                int idx = this.ChannelListGrd.CurrentCell.RowIndex;
                // The last row cannot move down.
                if ((0 <= idx) && (idx + 1 < this.ChannelListGrd.RowCount))
                {
                    // Inserts a copy of the entry below at idx, which pushes that entry to idx + 2
                    // for removal. For example, [A, B, C] with idx 0: inserting B at 0 gives [B,
                    // A, B, C], and removing index 2 gives [B, A, C].
                    this.setInfos.Insert(idx, setInfos[idx + 1]);
                    this.setInfos.RemoveAt(idx + 2);

                    // 設定ボタン
                    this.SetBtn.Enabled = true;

                    this.DisplayList();

                    // The current cell follows the moved entry down.
                    this.ChannelListGrd.CurrentCell = this.ChannelListGrd[(int)Items.No, idx + 1];
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// データグリッド行状態変更イベントハンドラ
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void ChannelListGrd_RowStateChanged(object sender, DataGridViewRowStateChangedEventArgs e)
        {
            // Only selection changes re-evaluate the buttons; other row state changes are ignored.
            if (e.StateChanged == DataGridViewElementStates.Selected)
            {
                this.ButtonCheck();
            }
        }

        /// <summary>
        /// 選択状態チェック
        /// </summary>
        private void ButtonCheck()
        {
            // With no rows, nothing can be saved, deleted or moved.
            if (this.ChannelListGrd.RowCount == 0)
            {
                this.SetBtn.Enabled = false;
                this.DeleteBtn.Enabled = false;
                this.UpBtn.Enabled = false;
                this.DownBtn.Enabled = false;
            }
            else
            {
                if (0 < this.ChannelListGrd.SelectedRows.Count)
                {
                    // 削除
                    this.DeleteBtn.Enabled = true;

                    // Moving is allowed only for a single selected row; with several rows selected
                    // both move buttons are disabled.
                    if (this.ChannelListGrd.SelectedRows.Count == 1)
                    {
                        // Up is enabled for any row but the first, and Down for any row but the
                        // last; in a 3-row grid, row 0 allows only Down and row 2 only Up.
                        int idx = this.ChannelListGrd.SelectedRows[0].Index;
                        // 上へ
                        if ((0 < idx) && (idx + 1 <= this.ChannelListGrd.RowCount))
                        {
                            this.UpBtn.Enabled = true;
                        }
                        else
                        {
                            this.UpBtn.Enabled = false;
                        }
                        // 下へ
                        if ((0 <= idx) && (idx + 1 < this.ChannelListGrd.RowCount))
                        {
                            this.DownBtn.Enabled = true;
                        }
                        else
                        {
                            this.DownBtn.Enabled = false;
                        }
                    }
                    else
                    {
                        this.UpBtn.Enabled = false;
                        this.DownBtn.Enabled = false;
                    }
                }
                else
                {
                    // 削除
                    this.DeleteBtn.Enabled = false;

                    this.UpBtn.Enabled = false;
                    this.DownBtn.Enabled = false;
                }
            }
        }

        /// <summary>
        /// データグリッドビューの行編集開始時に発生します
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void ChannelListGrd_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
        }

        /// <summary>
        /// データグリッドビューの行編集完了時に発生します
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void ChannelListGrd_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // Edits of the two editable columns are written back into setInfos; the other columns
            // are read-only.
            if (e.ColumnIndex == (int)Items.Unit)
            {
                monitorSetInfo setInfo = this.setInfos[e.RowIndex];
                string unit = this.ChannelListGrd[e.ColumnIndex, e.RowIndex].Value as string;
                // Set is enabled only when the unit actually changed, but the value is stored
                // either way.
                if (setInfo.DisplayUnit != unit)
                {
                    this.SetBtn.Enabled = true;
                }
                setInfo.DisplayUnit = unit;
                // Writes the struct copy back; without this the edit would be lost.
                this.setInfos[e.RowIndex] = setInfo;
            }
            else if (e.ColumnIndex == (int)Items.Coefficient)
            {
                monitorSetInfo setInfo = this.setInfos[e.RowIndex];
                // Default value for the case where parsing is skipped; an empty cell leaves ret
                // false.
                decimal coefficient = 1.0M;
                string num = this.ChannelListGrd[e.ColumnIndex, e.RowIndex].Value as string;
                bool ret = false;
                if (!string.IsNullOrEmpty(num))
                {
                    ret = decimal.TryParse(num, out coefficient);
                }
                // A valid number updates setInfos and enables Set. An empty or invalid one
                // disables Set and leaves the previous coefficient in setInfos, while the grid
                // keeps the invalid text.
                if (ret)
                {
                    // 設定ボタン
                    this.SetBtn.Enabled = true;
                    setInfo.TransformCoefficient = coefficient;
                    this.setInfos[e.RowIndex] = setInfo;
                }
                else
                {
                    // 設定ボタン
                    this.SetBtn.Enabled = false;
                }
            }
        }

        /// <summary>
        /// モニタサイクルテキスト変更イベント
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void MonitorCycleTxt_TextChanged(object sender, EventArgs e)
        {
            // 設定ボタン
            this.SetBtn.Enabled = true;

            // ButtonCheck turns Set off again when the grid is empty.
            this.ButtonCheck();
        }

        /// <summary>
        /// モニタサイクルテキスト検証イベント
        /// </summary>
        /// <param name="sender">イベント発行元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void MonitorCycleTxt_Validating(object sender, CancelEventArgs e)
        {

        }
        #endregion

        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Its columns, in the order added in InitializeComponent, are indexed by the Items enum:
        /// NoHdr 0, DeviceNameHdr 1, DataIDHdr 2, DataNameHdr 3, UnitHdr 4, CoefficientHdr 5.
        /// </summary>
        private System.Windows.Forms.DataGridView ChannelListGrd;
        private System.Windows.Forms.Button CancelBtn;
        private System.Windows.Forms.Button SetBtn;
        private System.Windows.Forms.GroupBox DispTypeGrp;
        /// <summary>
        /// When checked, MonitorSet_Load and SetBtn_Click treat the type as FFT.
        /// </summary>
        private System.Windows.Forms.RadioButton DispTypeRdo2;
        /// <summary>
        /// When checked, SetBtn_Click treats the type as TimeChart.
        /// </summary>
        private System.Windows.Forms.RadioButton DispTypeRdo1;
        private System.Windows.Forms.Button AddBtn;
        private System.Windows.Forms.Label MonitorCycleLbl;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox MonitorCycleTxt;
        private System.Windows.Forms.Button DeleteBtn;
        private System.Windows.Forms.Button DownBtn;
        private System.Windows.Forms.Button UpBtn;
        private System.Windows.Forms.DataGridViewTextBoxColumn NoHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn DeviceNameHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn DataIDHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn DataNameHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn UnitHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn CoefficientHdr;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only on an explicit dispose, then lets the base form
            // release its own resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonitorSet));
            this.ChannelListGrd = new System.Windows.Forms.DataGridView();
            this.CancelBtn = new System.Windows.Forms.Button();
            this.SetBtn = new System.Windows.Forms.Button();
            this.DispTypeGrp = new System.Windows.Forms.GroupBox();
            this.DispTypeRdo2 = new System.Windows.Forms.RadioButton();
            this.DispTypeRdo1 = new System.Windows.Forms.RadioButton();
            this.AddBtn = new System.Windows.Forms.Button();
            this.MonitorCycleLbl = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.MonitorCycleTxt = new System.Windows.Forms.TextBox();
            this.DeleteBtn = new System.Windows.Forms.Button();
            this.DownBtn = new System.Windows.Forms.Button();
            this.UpBtn = new System.Windows.Forms.Button();
            this.NoHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DeviceNameHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataIDHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataNameHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.UnitHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.CoefficientHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.ChannelListGrd)).BeginInit();
            this.DispTypeGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // ChannelListGrd
            // 
            this.ChannelListGrd.AccessibleDescription = null;
            this.ChannelListGrd.AccessibleName = null;
            this.ChannelListGrd.AllowUserToResizeRows = false;
            resources.ApplyResources(this.ChannelListGrd, "ChannelListGrd");
            this.ChannelListGrd.BackgroundImage = null;
            this.ChannelListGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.ChannelListGrd.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.NoHdr,
            this.DeviceNameHdr,
            this.DataIDHdr,
            this.DataNameHdr,
            this.UnitHdr,
            this.CoefficientHdr});
            this.ChannelListGrd.Font = null;
            this.ChannelListGrd.Name = "ChannelListGrd";
            this.ChannelListGrd.RowHeadersVisible = false;
            this.ChannelListGrd.RowTemplate.Height = 21;
            this.ChannelListGrd.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.ChannelListGrd_CellBeginEdit);
            this.ChannelListGrd.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.ChannelListGrd_CellEndEdit);
            this.ChannelListGrd.RowStateChanged += new System.Windows.Forms.DataGridViewRowStateChangedEventHandler(this.ChannelListGrd_RowStateChanged);
            // 
            // CancelBtn
            // 
            this.CancelBtn.AccessibleDescription = null;
            this.CancelBtn.AccessibleName = null;
            resources.ApplyResources(this.CancelBtn, "CancelBtn");
            this.CancelBtn.AutoEllipsis = true;
            this.CancelBtn.BackgroundImage = null;
            this.CancelBtn.Font = null;
            this.CancelBtn.Name = "CancelBtn";
            this.CancelBtn.UseVisualStyleBackColor = true;
            this.CancelBtn.Click += new System.EventHandler(this.CancelBtn_Click);
            // 
            // SetBtn
            // 
            this.SetBtn.AccessibleDescription = null;
            this.SetBtn.AccessibleName = null;
            resources.ApplyResources(this.SetBtn, "SetBtn");
            this.SetBtn.AutoEllipsis = true;
            this.SetBtn.BackgroundImage = null;
            this.SetBtn.Font = null;
            this.SetBtn.Name = "SetBtn";
            this.SetBtn.UseVisualStyleBackColor = true;
            this.SetBtn.Click += new System.EventHandler(this.SetBtn_Click);
            // 
            // DispTypeGrp
            // 
            this.DispTypeGrp.AccessibleDescription = null;
            this.DispTypeGrp.AccessibleName = null;
            resources.ApplyResources(this.DispTypeGrp, "DispTypeGrp");
            this.DispTypeGrp.BackgroundImage = null;
            this.DispTypeGrp.Controls.Add(this.DispTypeRdo2);
            this.DispTypeGrp.Controls.Add(this.DispTypeRdo1);
            this.DispTypeGrp.Font = null;
            this.DispTypeGrp.Name = "DispTypeGrp";
            this.DispTypeGrp.TabStop = false;
            // 
            // DispTypeRdo2
            // 
            this.DispTypeRdo2.AccessibleDescription = null;
            this.DispTypeRdo2.AccessibleName = null;
            resources.ApplyResources(this.DispTypeRdo2, "DispTypeRdo2");
            this.DispTypeRdo2.BackgroundImage = null;
            this.DispTypeRdo2.Font = null;
            this.DispTypeRdo2.Name = "DispTypeRdo2";
            this.DispTypeRdo2.TabStop = true;
            this.DispTypeRdo2.UseVisualStyleBackColor = true;
            // 
            // DispTypeRdo1
            // 
            this.DispTypeRdo1.AccessibleDescription = null;
            this.DispTypeRdo1.AccessibleName = null;
            resources.ApplyResources(this.DispTypeRdo1, "DispTypeRdo1");
            this.DispTypeRdo1.BackgroundImage = null;
            this.DispTypeRdo1.Font = null;
            this.DispTypeRdo1.Name = "DispTypeRdo1";
            this.DispTypeRdo1.TabStop = true;
            this.DispTypeRdo1.UseVisualStyleBackColor = true;
            // 
            // AddBtn
            // 
            this.AddBtn.AccessibleDescription = null;
            this.AddBtn.AccessibleName = null;
            this.AddBtn.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.AddBtn, "AddBtn");
            this.AddBtn.BackgroundImage = null;
            this.AddBtn.Font = null;
            this.AddBtn.Name = "AddBtn";
            this.AddBtn.UseVisualStyleBackColor = true;
            this.AddBtn.Click += new System.EventHandler(this.AddBtn_Click);
            // 
            // MonitorCycleLbl
            // 
            this.MonitorCycleLbl.AccessibleDescription = null;
            this.MonitorCycleLbl.AccessibleName = null;
            resources.ApplyResources(this.MonitorCycleLbl, "MonitorCycleLbl");
            this.MonitorCycleLbl.AutoEllipsis = true;
            this.MonitorCycleLbl.Font = null;
            this.MonitorCycleLbl.Name = "MonitorCycleLbl";
            // 
            // label2
            // 
            this.label2.AccessibleDescription = null;
            this.label2.AccessibleName = null;
            resources.ApplyResources(this.label2, "label2");
            this.label2.AutoEllipsis = true;
            this.label2.Font = null;
            this.label2.Name = "label2";
            // 
            // MonitorCycleTxt
            // 
            this.MonitorCycleTxt.AccessibleDescription = null;
            this.MonitorCycleTxt.AccessibleName = null;
            resources.ApplyResources(this.MonitorCycleTxt, "MonitorCycleTxt");
            this.MonitorCycleTxt.BackgroundImage = null;
            this.MonitorCycleTxt.Font = null;
            this.MonitorCycleTxt.Name = "MonitorCycleTxt";
            this.MonitorCycleTxt.TextChanged += new System.EventHandler(this.MonitorCycleTxt_TextChanged);
            this.MonitorCycleTxt.Validating += new System.ComponentModel.CancelEventHandler(this.MonitorCycleTxt_Validating);
            // 
            // DeleteBtn
            // 
            this.DeleteBtn.AccessibleDescription = null;
            this.DeleteBtn.AccessibleName = null;
            this.DeleteBtn.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.DeleteBtn, "DeleteBtn");
            this.DeleteBtn.BackgroundImage = null;
            this.DeleteBtn.Font = null;
            this.DeleteBtn.Name = "DeleteBtn";
            this.DeleteBtn.UseVisualStyleBackColor = true;
            this.DeleteBtn.Click += new System.EventHandler(this.DeleteBtn_Click);
            // 
            // DownBtn
            // 
            this.DownBtn.AccessibleDescription = null;
            this.DownBtn.AccessibleName = null;
            this.DownBtn.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.DownBtn, "DownBtn");
            this.DownBtn.BackgroundImage = null;
            this.DownBtn.Font = null;
            this.DownBtn.Name = "DownBtn";
            this.DownBtn.UseVisualStyleBackColor = true;
            this.DownBtn.Click += new System.EventHandler(this.DownBtn_Click);
            // 
            // UpBtn
            // 
            this.UpBtn.AccessibleDescription = null;
            this.UpBtn.AccessibleName = null;
            this.UpBtn.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.UpBtn, "UpBtn");
            this.UpBtn.BackgroundImage = null;
            this.UpBtn.Font = null;
            this.UpBtn.Name = "UpBtn";
            this.UpBtn.UseVisualStyleBackColor = true;
            this.UpBtn.Click += new System.EventHandler(this.UpBtn_Click);
            // 
            // NoHdr
            // 
            resources.ApplyResources(this.NoHdr, "NoHdr");
            this.NoHdr.Name = "NoHdr";
            // 
            // DeviceNameHdr
            // 
            resources.ApplyResources(this.DeviceNameHdr, "DeviceNameHdr");
            this.DeviceNameHdr.Name = "DeviceNameHdr";
            // 
            // DataIDHdr
            // 
            resources.ApplyResources(this.DataIDHdr, "DataIDHdr");
            this.DataIDHdr.Name = "DataIDHdr";
            // 
            // DataNameHdr
            // 
            resources.ApplyResources(this.DataNameHdr, "DataNameHdr");
            this.DataNameHdr.Name = "DataNameHdr";
            // 
            // UnitHdr
            // 
            resources.ApplyResources(this.UnitHdr, "UnitHdr");
            this.UnitHdr.Name = "UnitHdr";
            // 
            // CoefficientHdr
            // 
            resources.ApplyResources(this.CoefficientHdr, "CoefficientHdr");
            this.CoefficientHdr.Name = "CoefficientHdr";
            // 
            // MonitorSet
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.UpBtn);
            this.Controls.Add(this.DownBtn);
            this.Controls.Add(this.DeleteBtn);
            this.Controls.Add(this.MonitorCycleTxt);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.MonitorCycleLbl);
            this.Controls.Add(this.AddBtn);
            this.Controls.Add(this.DispTypeGrp);
            this.Controls.Add(this.SetBtn);
            this.Controls.Add(this.CancelBtn);
            this.Controls.Add(this.ChannelListGrd);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MonitorSet";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.MonitorSet_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MonitorSet_FormClosed);
            ((System.ComponentModel.ISupportInitialize)(this.ChannelListGrd)).EndInit();
            this.DispTypeGrp.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
