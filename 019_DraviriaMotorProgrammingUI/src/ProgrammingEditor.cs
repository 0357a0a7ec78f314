/*
 * Builds and runs the program editor for one device. On Load it reads the programming definition
 * from the device's DTM object. It then sets up the program grid and one data tab per data group,
 * restores the stored program source from the domain object, and hooks the frame's Closed event so
 * the source is written back when there are unsaved edits. Framework services such as the UI
 * framework, object store, device manager and message logs are looked up lazily through the editor
 * frame as an IServiceProvider, so EditorFrame must be assigned before any of them are read.
 * prgCommon holds the shared state: the definition tables, the per-task edit tables and the grid
 * currently in use. Selecting a task tab points prgCommon at that task's grid. Disposal closes the
 * transaction domain and detaches from the device's PropertyChanged event.
 */
namespace Draviria.MotorProgrammingUI
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Printing;
    using System.Linq;
    using System.Reflection;
    using System.Windows.Forms;
    using Syritia.UIFramework;
    using Draviria.DeviceContainer;
    using Draviria.Integration;
    using Draviria.IntegrationDomain;
    using Draviria.IntegrationUI;
    using Draviria.IntegrationViews;
    using Draviria.IntegrationViews.Commands;
    using Draviria.MotorProgrammingCommon;
    using Draviria.MotorProgrammingData;
    using Draviria.MotorProgrammingInfo;
    using Draviria.MotorProgrammingUI.FindReplace;
    using Jigfdt.Fdt100;
    using Syritia.ObjectStore;
    using Draviria.MotorProgrammingUI.Properties;
    using Syritia.Components;
    
    partial class ProgrammingEditor : UserControl, Syritia.UIFramework.IToolboxCategoryProvider, Draviria.IntegrationViews.IProgramEditorControl, Draviria.IntegrationViews.IEditorControl, Draviria.IntegrationViews.ITransactionProvider, Draviria.IntegrationViews.Commands.IEditCommand, Draviria.IntegrationViews.Commands.IEditCutCommand, Draviria.IntegrationViews.Commands.IEditCopyCommand, Draviria.IntegrationViews.Commands.IEditPasteCommand, Draviria.IntegrationViews.Commands.IEditInsertCommand, Draviria.IntegrationViews.Commands.IEditDeleteCommand, Draviria.IntegrationViews.Commands.IEditFindCommand, Draviria.IntegrationViews.Commands.IEditReplaceCommand, Draviria.IntegrationViews.Commands.IFilePrintCommand, Draviria.IntegrationViews.Commands.IProgramCommand, Draviria.IntegrationViews.Commands.IProgramCompileCommand, Draviria.IntegrationViews.Commands.IProgramDownloadCommand, Draviria.IntegrationViews.Commands.IProgramUploadCommand, Draviria.IntegrationViews.Commands.IProgramCompileDownloadCommand, Draviria.IntegrationViews.Commands.IProgramPasswordSetCommand, Draviria.IntegrationViews.Commands.IProgramSaveCommand, Draviria.IntegrationViews.Commands.IProgramLoadCommand, Draviria.IntegrationViews.Commands.IProgramClearCommand, Draviria.IntegrationViews.Commands.IProgramRunCommand, Draviria.IntegrationViews.Commands.IProgramContinueCommand, Draviria.IntegrationViews.Commands.IProgramStopCommand, Draviria.IntegrationViews.Commands.IProgramNewCommand, Draviria.IntegrationViews.Commands.IProgramAddCommand, Draviria.IntegrationViews.Commands.IProgramDelCommand, Draviria.IntegrationViews.Commands.IProgramImportCommand, Draviria.IntegrationViews.Commands.IProgramExportCommand, Draviria.IntegrationUI.IJumpableUri
    {
        // Category name passed to GetMessageLog by the MessageLog property. Being a public const,
        // its value is copied into any caller that reads it.
        public const string MessageLogCategory = "ProgramFind";

        // The stored program record that is read on Load and written by SaveProgramToProject. The
        // ProgramData setter assigns it with "as", so a value that does not implement
        // IProgrammingData leaves this field null.
        private IProgrammingData mDomainObject;
        private IEditorFrame mEditorFrame;
        private IUIFramework mUIFramework;
        private ITransactionDomain mTransactionDomain;
        private IDevice mDevice;
        private IDeviceTool mDeviceTool;
        // Result of the most recent CheckSupport read; each read of CheckSupport recomputes it
        // instead of returning the cached value.
        private bool mCheckSupport;
        // The device's Device.ComIDtm object. It is immediately cast to IMotorProgrammingInfo, so
        // that cast throws InvalidCastException if the object does not implement the interface.
        private IDtm comIDtm;
        private IMotorProgrammingInfo mIMotorProgrammingInfo;
        private IObjectStore mObjectStore;
        private IMessageLogs2 mMessageLogs;
        private IMessageLog2 mMessageLog;
        private Control mMyControl;
        // Shared editing state used by the grid code. Load creates it, and every read of
        // CheckSupport assigns a new instance as well, replacing whatever Load had built into it.
        private ProgrammingCommon prgCommon;
        private ToolStrip[] mToolStrip;
        private List<CategoryItem> mCategories;
        [NonSerialized]
        public ProgrammingEditorGridView programGridView;
        [NonSerialized]
        public List<ProgrammingEditorGridView> programGridViews;
        // Set true only when Load finishes the success path and false on its failure path. It is
        // set before LoadProgramSource runs, so code reached during loading already sees it as
        // true.
        public bool ProgramDisplay_OK;
        public bool C_Compile_OK;
        // Unsaved-edits flag read through IsDirty. Load clears it after restoring the source, and
        // SaveProgramToProject clears it after writing the source back.
        private bool isProgramDirty;
        public SearchDialog searchDlg;
        private int mFunctionPrintTabNo;
        private int mProgramPrntLine;
        private int mDataPrntLine;
        private int mProgramTaskTabNo;
        private int mDataTaskTabNo;
        private List<KeyValuePair<bool, PrintPageCallback>> mPrintExecuteInfos;
        private List<bool> mPrintSelectedList;
        // Find/replace delegates addressed by position; Load fills them in a fixed order, which is
        // the order the lookups depend on.
        private List<FindReplaceCallback> mFindReplaceCallbackList;
        private List<FindReplacePrivateCallback> mFindPrivateCallbackList;
        private List<FindReplacePrivateCallback> mReplacePrivateCallbackList;
        private FindReplaceDialogVO mFindReplaceDialogVO;
        private Dictionary<string, FindedPositionCellInfo> mLastFindedPositionDictionary;
        private List<FindResultInfo> mFindResultInfoList;
        private Dictionary<string, bool> mIsUserOperationDictionary;
        private KeyValuePair<string, FindedPositionCellInfo> mReplaceTargetCell;
        private bool mIsAllQuickFinded;
        // Jump target string for this editor, set in Load to the "motorprogramming:" prefix
        // followed by the device's SystemTag.
        private string URI;

        private IContainer components;
        private TabControl programTabControl;
        private TabPage tabPage1;
        private TabPage tabPage2;
        private Button CalculationBtn;
        private TabControl DataTabControl;
        private TabPage dataTabPage1;
        private DataGridView dataGridView1;
        private TabControl TaskTabControl;
        private TabPage Task1tabPage;
        private TextBox ProgramNameTxt;
        private Label ProgramNameLbl;
        private TextBox ProgramStatusTxt;
        private Label ProgramStatusLbl;
        private TextBox ProgramNoTxt;
        private Label ProgramNoLbl;
        private Label ProgramNumUnitLbl;
        private TextBox ProgramNumTxt;
        private Label ProgramNumLbl;
        private Label ProgramCounterUnitLbl;
        private TextBox ProgramCounterTxt;
        private Label ProgramCounterLbl;
        private ComboBox comboBox1;
        private ProgrammingEditorGridView programmingEditorGridView1;
        private Label DeviceNameLbl;
        private Label DeviceItemLbl;
        private PrintDialog printDialogProgram;
        private PrintDocument printDocumentProgram;
        private PrintPreviewDialog printPreviewDialogProgram;
        private PageSetupDialog pageSetupDialogProgram;
        private OpenFileDialog openFileDialog1;
        private SaveFileDialog saveFileDialog1;
        private Timer CloseTimer;
        private DataGridViewTextBoxColumn VariableClm;
        private DataGridViewTextBoxColumn DefinitionClm;
        private DataGridViewTextBoxColumn ResultClm;
        private DataGridViewTextBoxColumn DataCommentClm;
        private Timer StatusTimer;
        private ContextMenuStrip programmingEditorContextMenuStrip;
        private ToolStripMenuItem copyToolStripMenuItem;
        private ToolStripMenuItem cutToolStripMenuItem;
        private ToolStripMenuItem deleteToolStripMenuItem;
        private ToolStripMenuItem findToolStripMenuItem;
        private ToolStripMenuItem insertToolStripMenuItem;
        private ToolStripMenuItem pasteToolStripMenuItem;
        private ToolStripMenuItem redoToolStripMenuItem;
        private ToolStripMenuItem undoToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripMenuItem replaseToolStripMenuItem;
        private PictureBox pictureBoxNotify;
        private Label labelNotify;
        private DataGridViewTextBoxColumn LineClm;
        private DataGridViewTextBoxColumn LabelClm;
        private DataGridViewTextBoxColumn MnemonicClm;
        private DataGridViewTextBoxColumn Param1Clm;
        private DataGridViewTextBoxColumn Param2Clm;
        private DataGridViewTextBoxColumn Param3Clm;
        private DataGridViewTextBoxColumn Param4Clm;
        private DataGridViewTextBoxColumn Param5Clm;
        private DataGridViewTextBoxColumn Param6Clm;
        private DataGridViewTextBoxColumn PrgramCommentClm;

        public IMotorProgrammingInfo IMotorProgrammingInfo
        {
            get { return mIMotorProgrammingInfo; }
        }

        public event EventHandler CategoriesChanged;
        
        // Raises CategoriesChanged with this control as sender and empty event data; with no
        // subscribers it does nothing.
        protected void OnCategoriesChanged()
        {
            if (CategoriesChanged != null)
            {
                CategoriesChanged(this, new EventArgs());
            }
        }

        // InitializeComponent must run first so the designer-created controls exist before
        // anything else touches them. prgCommon stays null until Load or CheckSupport creates it.
        public ProgrammingEditor()//コンストラクタ
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();

            C_Compile_OK = false;
            isProgramDirty = false;
            ProgramDisplay_OK = false;
            programGridViews = new List<ProgrammingEditorGridView>();

            searchDlg = null;

            mMyControl = this;
            // The Disposed handler reads Device, so a Device must have been assigned before this
            // control is disposed.
            Disposed += ProgrammingEditor_Disposed;
        }

        // Default program folder under the user's Personal special folder, computed once when the
        // instance is constructed.
        private string userProgramFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\EzSQPrograms";

        // The getter returns the stored record through its IProgramData base; the setter keeps
        // only values that are IProgrammingData.
        public IProgramData ProgramData
        {
            get { return mDomainObject; }
            set { mDomainObject = value as IProgrammingData; }
        }

        // Property with side effects. It requires Device to be set, replaces prgCommon, comIDtm
        // and mIMotorProgrammingInfo, and reloads the definition. It returns true when a
        // definition exists and TaskMax > 0. It does not apply Load's upper limit of 5, so with
        // TaskMax 6 this returns true while Load takes its failure path.
        public bool CheckSupport//コードがサポートされているか確認
        {
            get
            {
                prgCommon = new ProgrammingCommon();
                comIDtm = Device.ComIDtm;
                mIMotorProgrammingInfo = (IMotorProgrammingInfo)comIDtm;

                //ツール上のコードの名前、絶対パスの代入
                prgCommon.DeviceName = Device.Information.DisplayName;
                //定義ファイルから、コードの情報を取得する
                prgCommon.programmingTbl =  mIMotorProgrammingInfo.GetProgrammingInfo();
                // Paths and size constants are set only when a definition was returned; with a
                // null table they stay at their ProgrammingCommon defaults.
                if (prgCommon.programmingTbl != null)
                {
                    //コードファイル出力パスを設定する
                    prgCommon.SpecDataPath = prgCommon.programmingTbl.path;
                    //出力用のパスを設定する
                    prgCommon.OutputPath = Application.LocalUserAppDataPath + @"\";
                    //コードファイルの出力に使用する定数
                    prgCommon.changeMaxSize();
                }
                mCheckSupport = false;
                //コード情報が取得できた場合
                if (prgCommon.programmingTbl != null && prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax > 0)
                {
                    mCheckSupport = true;
                }
                return mCheckSupport;
            }
        }

        public bool IsDirty
        {
            get
            {
                return isProgramDirty;
            }
        }

        // Writes the editor contents into the domain object only when there are unsaved edits, and
        // returns true in every case. It reads prgCommon.PrgCodeInfo, so it relies on Load having
        // filled that object. The name comes from PrgCodeInfo, not from the name text box.
        public bool SaveProgramToProject()
        {
            if (isProgramDirty)
            {
                DateTime dateTimeNow = DateTime.Now;
                mDomainObject.ProgramName = prgCommon.PrgCodeInfo.PrgName;
                // Modified time is stored as local time in year/month/day hour:minute:second text
                // form.
                mDomainObject.ModifiedTime = dateTimeNow.ToString("yyyy/MM/dd HH:mm:ss");
                mDomainObject.ToolVersion = prgCommon.PrgCodeInfo.ToolVer;
                // The grid contents are turned into source text by GenerateProgramSource, the
                // counterpart of the LoadProgramSource call in Load.
                mDomainObject.ProgramSource = this.GenerateProgramSource();

                isProgramDirty = false;
                IUIFramework ui = UIFramework;
                if ( ui != null )
                {
                    // Assigning null first makes the next assignment a different selection even
                    // when mDomainObject was already selected, so the framework receives the
                    // updated object again.
                    ui.SelectedObject = null;
                    ui.SelectedObject = mDomainObject;
                }
                
            }
            return true;
        }

        #region Attribute

        // Setting the frame also refreshes the frame title through UpdateFrameTitle.
        public IEditorFrame EditorFrame
        {
            get { return mEditorFrame; }
            set
            {
                mEditorFrame = value;
                UpdateFrameTitle();
            }
        }

        // Created on first read from ObjectStore and cached. If no store is available it returns
        // null and tries again on the next read. ProgrammingEditor_Disposed closes the cached
        // instance.
        public ITransactionDomain TransactionDomain
        {
            get
            {
                if (mTransactionDomain == null)
                {
                    IObjectStore store = ObjectStore;
                    if (store != null)
                    {
                        mTransactionDomain = store.CreateTransactionDomain();
                    }
                }
                return mTransactionDomain;
            }
        }

        public IDevice Device
        {
            get { return mDevice; }
            set { mDevice = value; }
        }

        // Resolved through the frame's IDeviceManager by the device's SystemTag and cached once
        // non-null. The direct cast of EditorFrame means a null frame causes a
        // NullReferenceException, and a frame that is not an IServiceProvider causes an
        // InvalidCastException.
        public IDeviceTool DeviceTool
        {
            get
            {
                if (mDeviceTool == null)
                {
                    IDeviceManager deviceManager = (IDeviceManager)((IServiceProvider)this.EditorFrame).GetService(typeof(IDeviceManager));
                    if (deviceManager != null)
                    {
                        mDeviceTool = deviceManager.GetDtmInstance(mDevice.SystemTag);
                    }
                }
                return mDeviceTool;
            }
        }

        // Looked up from the frame on first read. A null result is not cached, so the lookup
        // repeats on later reads. This uses the same direct cast as DeviceTool, so EditorFrame
        // must be set first.
        protected IUIFramework UIFramework
        {
            get
            {
                if (mUIFramework == null)
                {
                    mUIFramework = (IUIFramework)((IServiceProvider)this.EditorFrame).GetService(typeof(IUIFramework));
                }
                return mUIFramework;
            }
        }
        
        public IObjectStore ObjectStore
        {
            get
            {
                if (mObjectStore == null)
                {
                    mObjectStore = (IObjectStore)((IServiceProvider)this.EditorFrame).GetService(typeof(IObjectStore));
                }
                return mObjectStore;
            }
        }

        // Uses "as", so it yields null rather than throwing when the frame is missing or is not a
        // service provider.
        public IServiceProvider ServiceProvider
        {
            get
            {
                return this.EditorFrame as IServiceProvider;
            }
        }

        // Unlike the other service properties, this one tolerates a missing frame by going through
        // ServiceProvider and returning null.
        protected IMessageLogs2 MessageLogs
        {
            get
            {
                IServiceProvider provider = ServiceProvider;
                if (mMessageLogs == null && provider != null)
                {
                    mMessageLogs = (IMessageLogs2)provider.GetService(typeof(IMessageLogs2));
                }
                return mMessageLogs;
            }
        }

        // Fetches the log for MessageLogCategory on first successful read; while MessageLogs is
        // null it returns null and retries later.
        protected IMessageLog2 MessageLog
        {
            get
            {
                if (mMessageLog == null)
                {
                    IMessageLogs2 logs = MessageLogs;
                    if (logs != null)
                    {
                        mMessageLog = logs.GetMessageLog(MessageLogCategory);
                    }
                }
                return mMessageLog;
            }
        }

        #endregion

        #region EventHandler

        // Releases the transaction domain if one was ever created. It then removes the
        // PropertyChanged handler added in Load; a new delegate with the same target and method
        // matches the earlier subscription, so removal works.
        private void ProgrammingEditor_Disposed(object sender, EventArgs e)
        {
            if (mTransactionDomain != null)
            {
                mTransactionDomain.Close();
            }
            Device.PropertyChanged -= new EventHandler<PropertyChangedEventArgs>(ProgrammingEditor_PropertyChanged);
        }

        bool FLG_DataCalAbend;//データのアベンド計算実行可否フラグ
        // Loads the definition and classifies it into ret: 0 means usable, 1 means no tasks, and 2
        // means no definition or more than five tasks. On 0 it builds the grids, restores the
        // saved source and starts the status timer. Otherwise it reports the error, hides itself
        // and starts CloseTimer.
        private void ProgrammingEditor_Load(object sender, EventArgs e)//エディタ画面生成直後の処理
        {
            int ret = 0;

            prgCommon = new ProgrammingCommon();
            // Device must already be assigned; it is dereferenced here and in the lines that
            // follow.
            URI = "motorprogramming:" + Device.SystemTag;
            comIDtm = Device.ComIDtm;
            mIMotorProgrammingInfo = (IMotorProgrammingInfo)comIDtm;

            comboBox1.MaxDropDownItems = 30;


            //データタブのaddイベントを追加する処理
            TaskTabControl.Selected += TaskTabControl_Selected;

            // Balanced by the removal in ProgrammingEditor_Disposed.
            Device.PropertyChanged += new EventHandler<PropertyChangedEventArgs>(ProgrammingEditor_PropertyChanged);

            //ツール上のコードの名前、絶対パスの代入	
            prgCommon.DeviceName = Device.Information.DisplayName;


            // Undo and redo start disabled because no edit exists yet; the other edit items are
            // available from the start.
            undoToolStripMenuItem.Enabled = false;
            redoToolStripMenuItem.Enabled = false;
            cutToolStripMenuItem.Enabled = true;
            copyToolStripMenuItem.Enabled = true;
            pasteToolStripMenuItem.Enabled = true;
            deleteToolStripMenuItem.Enabled = true;
            insertToolStripMenuItem.Enabled = true;
            findToolStripMenuItem.Enabled = true;
            replaseToolStripMenuItem.Enabled = true;
            
            //定義ファイルから、コードの情報を取得する
            prgCommon.programmingTbl = mIMotorProgrammingInfo.GetProgrammingInfo();

            if (prgCommon.programmingTbl != null)
            {
                //コードファイル出力パスを設定する
                prgCommon.SpecDataPath = prgCommon.programmingTbl.path;
                //出力用のパスを設定する
                prgCommon.OutputPath = Application.LocalUserAppDataPath + @"\";
                //コードファイルの出力に使用する定数
                prgCommon.changeMaxSize();
            }

            // Worked cases: a null table gives 2; TaskMax 0 gives 1 (not supported); TaskMax 3
            // gives 0; TaskMax 7 gives 2 (info failed).
            if (prgCommon.programmingTbl == null) {
                ret = 2;
            }
            else if (prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax <= 0)
            {
                ret = 1;
            }
            else if (prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax > 5)
            {
                ret = 2;
            }
            else
            {
                //プログラム命令情報一覧データ表示用データ作成、データ作成、IO関係コンボボックスの情報表示
                prgCommon.setFormatList();

                //データの演算アベンド対象を取得
                prgCommon.setAgstInfo();
                // GroupExist selects which variant builds the input button information, with or
                // without group numbers.
                if (prgCommon.programmingTbl.ProgramSettingTbl.programTask.GroupExist == false)
                {
                    prgCommon.setInputBtnInfo();
                }
                else
                {
                    prgCommon.setInputBtnInfoGroupNo();
                }

                ProgramItemDisp();//コードを表示
                DeviceNameLbl.Text = mDevice.DisplayName;
                ret = 0;
            }

            if (ret == 0)
            {
                Point location;
                location = new Point();
                location.X = TaskTabControl.Left;
                location.Y = TaskTabControl.Top;

                programGridView = programmingEditorGridView1;
                // The grid is positioned from the top-left corner of TaskTabControl and receives
                // the combo box, object store and transaction domain it works with.
                programmingEditorGridView1.Init(location, TaskTabControl, comboBox1, ObjectStore, TransactionDomain);
                // Row count comes from the definition's per-task line count, cast to int.
                programmingEditorGridView1.RowCount = (int)prgCommon.programmingTbl.ProgramSettingTbl.programTask.Line;

              
                // Giving the line-number column the same colors when selected as when not selected
                // keeps those cells looking unchanged when a row is selected.
                LineClm.DefaultCellStyle.SelectionBackColor = LineClm.DefaultCellStyle.BackColor;
                LineClm.DefaultCellStyle.SelectionForeColor = LineClm.DefaultCellStyle.ForeColor;

                // Edit table for the first task, with one prgEditInfo per grid row, while column 0
                // gets 1-based line numbers. For example, row 0 shows "1" and row 9 shows "10".
                prgEditTaskInfo information = new prgEditTaskInfo();
                information.PrgEditTbl.Clear();
                for (int loop = 0; loop < (programmingEditorGridView1.RowCount); loop++)//タスクの行ループ
                {
                    programmingEditorGridView1[0, loop].Value = (loop + 1).ToString();
                    prgEditInfo columnList = new prgEditInfo();//プログラム表示リスト数分用意
                    information.PrgEditTbl.Add(columnList);
                }
                // Provisional value; it is replaced by getEndLine() a few lines below.
                information.PrgLine = 2;
                // This becomes PrgEditTask[0], the entry that belongs to the designer grid and the
                // first task tab.
                prgCommon.PrgEditTask.Add(information);

                // The grid list is reset to the designer grid alone, matching the first task tab,
                // so TaskTabControl_Selected finds index 0.
                programGridViews.Clear();
                programGridViews.Add(programmingEditorGridView1);

                prgCommon.gridView = programmingEditorGridView1;
                
                //メインタスク・サブタスクの名前を入れる
                if (prgCommon.programmingTbl.ProgramTbl.Count >= 2)
                {
                    programmingEditorGridView1[2, 0].Value = prgCommon.programmingTbl.ProgramTbl[0].PrgName;
                    programmingEditorGridView1[2, 1].Value = prgCommon.programmingTbl.ProgramTbl[1].PrgName;
                    programmingEditorGridView1.CurrentCell = programmingEditorGridView1[2, 1];
                }

                //行数表示
                prgCommon.PrgEditTask[0].PrgLine = getEndLine();//end行の表示
                ProgramNumTxt.Text = getEndLine(programmingEditorGridView1).ToString();//コード行数表示
                // Falls back to "NewFile" when the stored program name is null or empty.
                string Name = "NewFile";
                if (!String.IsNullOrEmpty(mDomainObject.ProgramName))
                {
                    Name = mDomainObject.ProgramName;
                }
                ProgramNameTxt.Text = Name;//ファイル名表示
                ProgramNoTxt.Text = "0001";//コード番号表示
                prgCommon.PrgCodeInfo.PrgName = Name;//タイトル代入

                prgCommon.PrgCodeInfo.PrgNum = "0001";//コード番号代入

                prgCommon.PrgCodeInfo.ToolName = "EzSQ";//ツール名称代入

                // Tool version is the version of the assembly that contains this editor;
                // SaveProgramToProject later copies it into the domain object.
                prgCommon.PrgCodeInfo.ToolVer = Assembly.GetExecutingAssembly().GetName().Version.ToString();//バージョン

                prgCommon.PrgCodeInfo.DeviceType = Device.Information.DisplayName;//機種名情報代入

                // One timestamp is used for both start and renew times, so they are equal when the
                // editor opens.
                DateTime dateTimeNow = DateTime.Now;
                prgCommon.PrgCodeInfo.EdStartTime = dateTimeNow.ToString("yyyyMMddHHmmss");//現在の日付/時刻を設定
                prgCommon.PrgCodeInfo.EdRenewTime = dateTimeNow.ToString("yyyyMMddHHmmss");

                DataGridView dataTab2tabGridView;
                TabPage newDataTabPage;
                // One data tab per DataTbl entry. Entry 0 reuses the designer tab and
                // dataGridView1, and each later entry gets a new tab whose grid copies
                // dataGridView1's geometry and columns. Each grid has num rows, and column 0 shows
                // VariableTbl entries from startCode onward; for example, startCode 10 and num 3
                // show entries 10, 11 and 12.
                if (prgCommon.programmingTbl.DataTbl != null && prgCommon.programmingTbl.DataTbl.Count > 0)
                {
                    for (int loop = 0; loop < (prgCommon.programmingTbl.DataTbl.Count); loop++)//データ名称数分ループ
                    {
                        dataTab2tabGridView = null;
                        newDataTabPage = null;
                        if (loop == 0)
                        {
                            //データのカラムの見た目をコードに合わせる
                            this.dataGridView1.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                            this.dataGridView1.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                            this.dataGridView1.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
                            this.dataGridView1.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
                            this.dataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                            this.dataGridView1.AllowUserToAddRows = false;
                            this.dataGridView1.AllowUserToDeleteRows = false;
                            this.dataGridView1.AllowUserToResizeRows = false;
                            this.dataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;


                            DataTabControl.TabPages[0].Text = prgCommon.programmingTbl.DataTbl[loop].GrpName;//名称はデータ配列の1つ目
                            //データに表示する物を、指定した数だけ作成
                            this.dataGridView1.RowCount = (int)prgCommon.programmingTbl.DataTbl[loop].num;
                            for (int cnt = 0; cnt < prgCommon.programmingTbl.DataTbl[loop].num; cnt++)
                            {
                                dataGridView1[0, cnt].Value = prgCommon.programmingTbl.VariableTbl[prgCommon.programmingTbl.DataTbl[loop].startCode + cnt].Disp;
                            }
                        }
                        else//2個目以降
                        {
                           
                            newDataTabPage = new TabPage(prgCommon.programmingTbl.DataTbl[loop].GrpName);
                            // Generated names are 1-based; loop 1 gives "dataTabPage2" and
                            // "dataGridView2", following on from the designer's first tab and
                            // grid.
                            newDataTabPage.Name = "dataTabPage" + (loop + 1).ToString();
                            dataTab2tabGridView = new DataGridView();
                            dataTab2tabGridView.Name = "dataGridView" + (loop + 1).ToString();
                            dataTab2tabGridView.Top = this.dataGridView1.Top;
                            dataTab2tabGridView.Left = this.dataGridView1.Left;
                            dataTab2tabGridView.Width = this.dataGridView1.Width;
                            dataTab2tabGridView.Height = this.dataGridView1.Height;
                            dataTab2tabGridView.RowHeadersVisible = false;
                            dataTab2tabGridView.ImeMode = this.dataGridView1.ImeMode;

                            // Each column copies the header text, width and read-only setting of
                            // the matching dataGridView1 column, so all data tabs keep the same
                            // four-column layout.
                            dataTab2tabGridView.Columns.Add("VariableClm", this.dataGridView1.Columns[0].HeaderText);
                            dataTab2tabGridView.Columns[0].Width = this.dataGridView1.Columns[0].Width;
                            dataTab2tabGridView.Columns[0].ReadOnly = this.dataGridView1.Columns[0].ReadOnly;
                            dataTab2tabGridView.Columns.Add("DefinitionClm", this.dataGridView1.Columns[1].HeaderText);
                            dataTab2tabGridView.Columns[1].Width = this.dataGridView1.Columns[1].Width;
                            dataTab2tabGridView.Columns[1].ReadOnly = this.dataGridView1.Columns[1].ReadOnly;
                            dataTab2tabGridView.Columns.Add("ResultClm", this.dataGridView1.Columns[2].HeaderText);
                            dataTab2tabGridView.Columns[2].Width = this.dataGridView1.Columns[2].Width;
                            dataTab2tabGridView.Columns[2].ReadOnly = this.dataGridView1.Columns[2].ReadOnly;
                            dataTab2tabGridView.Columns.Add("DataCommentClm", this.dataGridView1.Columns[3].HeaderText);
                            dataTab2tabGridView.Columns[3].Width = this.dataGridView1.Columns[3].Width;
                            dataTab2tabGridView.Columns[3].ReadOnly = this.dataGridView1.Columns[3].ReadOnly;
                            dataTab2tabGridView.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                            dataTab2tabGridView.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                            dataTab2tabGridView.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
                            dataTab2tabGridView.Columns[3].SortMode = DataGridViewColumnSortMode.NotSortable;
                            dataTab2tabGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                            dataTab2tabGridView.AllowUserToAddRows = false;
                            dataTab2tabGridView.AllowUserToDeleteRows = false;
                            dataTab2tabGridView.AllowUserToResizeRows = false;
                            dataTab2tabGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
                            newDataTabPage.Controls.Add(dataTab2tabGridView);
                            DataTabControl.TabPages.Add(newDataTabPage);
                            //データに表示する物を、指定した数だけ作成
                            dataTab2tabGridView.RowCount = (int)prgCommon.programmingTbl.DataTbl[loop].num;
                            for (int cnt = 0; cnt < prgCommon.programmingTbl.DataTbl[loop].num; cnt++)
                            {
                                dataTab2tabGridView[0, cnt].Value = prgCommon.programmingTbl.VariableTbl[prgCommon.programmingTbl.DataTbl[loop].startCode + cnt].Disp;
                            }
                        }
                    }
                }


               # region FindReplaceDialog用のデリゲート

                // Callers select these callbacks by index, so inserting or reordering entries
                // changes which operation each index runs.
                mFindReplaceCallbackList = new List<FindReplaceCallback>();
                mFindReplaceCallbackList.Add(new FindReplaceCallback(QuickFindExcuteCallback));             //リストのインデックス　0
                mFindReplaceCallbackList.Add(new FindReplaceCallback(IndividualReplaceExcuteCallback));     //リストのインデックス　1
                mFindReplaceCallbackList.Add(new FindReplaceCallback(AllFindExcuteCallback));               //リストのインデックス　2
                mFindReplaceCallbackList.Add(new FindReplaceCallback(AllReplaceExcuteCallback));            //リストのインデックス　3
                mFindReplaceCallbackList.Add(new FindReplaceCallback(CheckedChangedCallback));              //リストのインデックス　4

                mFindPrivateCallbackList = new List<FindReplacePrivateCallback>();
                mFindPrivateCallbackList.Add(new FindReplacePrivateCallback(FindAllStayedExcute));

                mReplacePrivateCallbackList = new List<FindReplacePrivateCallback>();
                mReplacePrivateCallbackList.Add(new FindReplacePrivateCallback(ReplaceAllStayedExcute));

                #endregion

                InitializeIsUserOperationDictionary();


                //プログラム・データ・スタートでイベントを追加する

                foreach (TabPage tabPage in this.programTabControl.TabPages)
                {//programTabControl上のタブ（プログラム・データ・スタート）の数だけ走る

                    // Walks every nested tab control, including the data tabs created above, and
                    // attaches DataGridView_CellValueChanged to each grid. That is why the data
                    // tabs have to be built before this loop.
                    TabControl tabControl = GetTabControl(tabPage);
                    //ここはプログラムのタブ内に作れるデータの数だけ走る（タブの数だけ走る）
                    foreach (TabPage cellTabPage in tabControl.TabPages)
                    {
                        DataGridView dataGridView = GetDataGridView(cellTabPage);
                        dataGridView.CellValueChanged += DataGridView_CellValueChanged;

                    }

                }


                // Layout is adjusted only after every tab and grid exists.
                SizeChange();
                ProgramDisplay_OK = true;

                programmingEditorGridView1.DisplayComboBox();
                // The saved source is loaded into the prepared grids first, and then the stored
                // tool version is passed to CheckVersionAndDoNecessary.
                LoadProgramSource(mDomainObject.ProgramSource);
                CheckVersionAndDoNecessary(mDomainObject.ToolVersion);

                // Closing the frame triggers SaveProgramToProject, so unsaved edits reach the
                // domain object at that point. This handler is attached only on the success path.
                mEditorFrame.Closed += new EventHandler(EditorFrame_Closed);
                // Filling the grids from saved source fires cell-change events, so the flag is
                // cleared afterwards so that the freshly loaded program does not count as edited.
                isProgramDirty = false;
                // Enabling the timer already starts it, so the later Start call has no further
                // effect; ticks arrive every 200 ms.
                StatusTimer.Enabled = true;
                StatusTimer.Interval = 200;
                StatusTimer.Start();

                // Selection is cleared and then set, as in SaveProgramToProject, so the framework
                // receives this domain object as the new selection.
                IUIFramework ui = UIFramework;
                if (ui != null)
                {
                    ui.SelectedObject = null;
                    ui.SelectedObject = mDomainObject;
                }

            }
            //失敗したら閉める
            else
            {
                // ret 1 (no tasks) gets the not-supported message; ret 2 gets the info-failed
                // message.
                if (ret == 1)
                {
                    MessageBox.Show(Strings.ProgramNotSupported, Strings.DataTitle);
                }
                else
                {
                    MessageBox.Show(Strings.ProgramInfoFailed, Strings.DataTitle);
                }
                ProgramItemDisp();
                ProgramDisplay_OK = false;

                // The control hides itself, and closing is left to CloseTimer. A Windows Forms
                // timer raises Tick only after Load has returned, so its 20 ms tick runs outside
                // this handler.
                this.Visible = false;
                CloseTimer.Enabled = true;
                CloseTimer.Interval = 20;
                CloseTimer.Start();
            }

        }

        // Saving on close is a no-op unless edits are pending, because SaveProgramToProject checks
        // the dirty flag.
        private void EditorFrame_Closed(object sender, EventArgs e)
        {
            SaveProgramToProject();
        }


        private void TaskTabControl_Selected(Object sender, TabControlEventArgs e)//タスクのタブがクリックされた時の処理
        {
            // Switches the active grid by tab position, which requires programGridViews to hold
            // the task grids in tab order.
            programGridView = programGridViews[e.TabPageIndex];

            prgCommon.gridView = programGridView;

            // Label and sub-name lists are rebuilt after prgCommon.gridView points at the newly
            // selected grid, so they reflect that task.
            prgCommon.setLabelName();
            prgCommon.setSubName();
        }
        #endregion

    }
}
