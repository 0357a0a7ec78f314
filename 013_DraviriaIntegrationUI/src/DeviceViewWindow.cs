/*
 * Shows one device in an editor window: a topology panel (PC, line, device icon, address and
 * descriptions), the state of its communication device (mDevice.Parent.Parent), buttons for the
 * device's command functions, and connect and delete buttons. Services come lazily from the editor
 * frame, so EditorFrame must be set before the Load event, which subscribes to frame,
 * configuration and device events and renders the view. The delegates are kept in eventEntry so
 * that deletion or closing can remove the same instances. Each later event re-renders through
 * ShowTopology, ShowDeviceFunctions or ShowAboutNetworkState, and mystate records the lifecycle so
 * that a deletion in progress is not taken for an external removal.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Draviria.Integration;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.DtmCustomInterface;
using Draviria.IntegrationDomain;

namespace Draviria.IntegrationUI {
    /// <summary>
    /// Hosted as an editor control; it also exposes a transaction domain for deletions and lists
    /// the device's functions as wizard commands.
    /// </summary>
    public class DeviceViewWindow : UserControl, IEditorControl, ITransactionProvider, IWizardCommand {
        /// <summary>Modbus/USB　standard UUID</summary>
        private const string modbusUsbUuid = "{f3cdb5b2-9791-4f31-96a9-c81fc478252d}";
        /// <summary>
        /// Owns contextMenuStripDevice, which is created with this container, so both are released
        /// in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelFunction;
        private System.Windows.Forms.Panel panelTopology;
        private System.Windows.Forms.PictureBox pictureBoxPC;
        private System.Windows.Forms.ProgressBar progressBarLine;
        private System.Windows.Forms.PictureBox pictureBoxDevice;
        private System.Windows.Forms.Button buttonConnect;
        private System.Windows.Forms.Label labelDevice;
        private System.Windows.Forms.Label labelPC;
        private System.Windows.Forms.TextBox textBoxDescription;
        private System.Windows.Forms.Label labelCommName;
        private System.Windows.Forms.Label labelCommStatus;
        private System.Windows.Forms.Label labelConnection;
        private System.Windows.Forms.TextBox textBoxCommDescription;
        private System.Windows.Forms.Button buttonDelete;
        private System.Windows.Forms.GroupBox groupBoxCommunication;
        private System.Windows.Forms.Label labelConnectionTitle;
        private System.Windows.Forms.Label labelCommNameTitle;
        private System.Windows.Forms.Label labelCommStatusTitle;
        private System.Windows.Forms.Label labelAddress;
        private System.Windows.Forms.ContextMenuStrip contextMenuStripDevice;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemParameterOpen;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemProgramOpen;
        /// <summary>
        /// Lifecycle marker holding "Init", "Loaded", "Closing", "Closed", "Deleteing" or
        /// "Deleted"; only Configuration_ConfigurationChanged reads it, and only by comparing
        /// against the exact spelling "Deleteing".
        /// </summary>
        private string mystate = "Init";
        /// <summary>
        /// The displayed device; its Parent.Parent is treated as the communication device whose
        /// Channels hold the sibling devices. Configuration_ConfigurationChanged sets it to null
        /// once the device leaves the configuration, which is why nearly every handler returns
        /// early on null.
        /// </summary>
        private IDevice mDevice;
        /// <summary>
        /// Also serves as this window's IServiceProvider through the ServiceProvider property.
        /// </summary>
        private IEditorFrame mEditorFrame;
        /// <summary>
        /// Created on first use of TransactionDomain and closed in the Disposed handler.
        /// </summary>
        private ITransactionDomain mTransactionDomain;
        /// <summary>
        /// Cached service; it stays null, and lookups are retried on the next access, until the
        /// frame returns a service.
        /// </summary>
        private IUIFramework mUIFramework;
        private IObjectStore mObjectStore;
        private IConfiguration mConfiguration;
        private IDeviceContainerConfiguration mDeviceContainerConfiguration;
        /// <summary>
        /// Holds the exact delegate instances added in Load under fixed keys, so that removal uses
        /// the same objects. A count above zero means the subscriptions are still live; both the
        /// delete path and the Closed handler rely on that.
        /// </summary>
        private IDictionary<string, object> eventEntry = new Dictionary<string, object>();

        #region ウィンドウコンストラクタ、デストラクタ

        /// <summary>
        /// ウィンドウのデストラクタ
        /// </summary>
        protected override void Dispose(bool disposing) {
            // components is created in InitializeComponent, so the null check only matters if the
            // constructor failed before that point.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        ///コンストラクタ:
        ///デバイスを引数とするコンストラクタ
        ///各コントロールの初期化を実施する
        /// </summary>
        /// <param name="device">表示対象のデバイス</param>
        public DeviceViewWindow(IDevice device) {
            // Stored without a null check; Load and the render methods dereference it and its
            // Parent.Parent, so the device must be non-null and attached to a communication device
            // by load time.
            mDevice = device;
            InitializeComponent();
        }

        /// <summary>
        /// Layout and resource setup for every child control. Text and positions come from the
        /// resource file by control name, the function table is capped at 700 pixels wide, and the
        /// three communication labels are capped at 170 by 15 pixels. The Load and Enter events are
        /// wired here, and all other subscriptions wait for Load.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DeviceViewWindow));
            this.tableLayoutPanelFunction = new System.Windows.Forms.TableLayoutPanel();
            this.panelTopology = new System.Windows.Forms.Panel();
            this.labelAddress = new System.Windows.Forms.Label();
            this.textBoxDescription = new System.Windows.Forms.TextBox();
            this.labelDevice = new System.Windows.Forms.Label();
            this.labelPC = new System.Windows.Forms.Label();
            this.progressBarLine = new System.Windows.Forms.ProgressBar();
            this.pictureBoxDevice = new System.Windows.Forms.PictureBox();
            this.pictureBoxPC = new System.Windows.Forms.PictureBox();
            this.buttonConnect = new System.Windows.Forms.Button();
            this.labelCommName = new System.Windows.Forms.Label();
            this.labelCommStatus = new System.Windows.Forms.Label();
            this.labelConnection = new System.Windows.Forms.Label();
            this.textBoxCommDescription = new System.Windows.Forms.TextBox();
            this.buttonDelete = new System.Windows.Forms.Button();
            this.groupBoxCommunication = new System.Windows.Forms.GroupBox();
            this.labelConnectionTitle = new System.Windows.Forms.Label();
            this.labelCommNameTitle = new System.Windows.Forms.Label();
            this.labelCommStatusTitle = new System.Windows.Forms.Label();
            this.contextMenuStripDevice = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemParameterOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemProgramOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.panelTopology.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxDevice)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPC)).BeginInit();
            this.groupBoxCommunication.SuspendLayout();
            this.contextMenuStripDevice.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelFunction
            // 
            resources.ApplyResources(this.tableLayoutPanelFunction, "tableLayoutPanelFunction");
            this.tableLayoutPanelFunction.BackColor = System.Drawing.Color.Ivory;
            this.tableLayoutPanelFunction.Name = "tableLayoutPanelFunction";
            this.tableLayoutPanelFunction.MaximumSize = new System.Drawing.Size(700, 0);
            // 
            // panelTopology
            // 
            resources.ApplyResources(this.panelTopology, "panelTopology");
            this.panelTopology.BackColor = System.Drawing.SystemColors.Window;
            this.panelTopology.Controls.Add(this.labelAddress);
            this.panelTopology.Controls.Add(this.textBoxDescription);
            this.panelTopology.Controls.Add(this.labelDevice);
            this.panelTopology.Controls.Add(this.labelPC);
            this.panelTopology.Controls.Add(this.progressBarLine);
            this.panelTopology.Controls.Add(this.pictureBoxDevice);
            this.panelTopology.Controls.Add(this.pictureBoxPC);
            this.panelTopology.Name = "panelTopology";
            // 
            // labelAddress
            // 
            resources.ApplyResources(this.labelAddress, "labelAddress");
            this.labelAddress.Name = "labelAddress";
            // 
            // textBoxDescription
            // 
            this.textBoxDescription.AcceptsReturn = true;
            this.textBoxDescription.AcceptsTab = true;
            resources.ApplyResources(this.textBoxDescription, "textBoxDescription");
            this.textBoxDescription.BackColor = System.Drawing.SystemColors.Window;
            this.textBoxDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxDescription.Cursor = Cursors.Arrow;
            this.textBoxDescription.ForeColor = System.Drawing.SystemColors.InfoText;
            this.textBoxDescription.Name = "textBoxDescription";
            this.textBoxDescription.ReadOnly = true;
            this.textBoxDescription.ShortcutsEnabled = false;
            this.textBoxDescription.TabStop = false;
            // 
            // labelDevice
            // 
            resources.ApplyResources(this.labelDevice, "labelDevice");
            this.labelDevice.AutoEllipsis = true;
            this.labelDevice.Name = "labelDevice";
            // 
            // labelPC
            // 
            resources.ApplyResources(this.labelPC, "labelPC");
            this.labelPC.AutoEllipsis = true;
            this.labelPC.Name = "labelPC";
            // 
            // progressBarLine
            // 
            resources.ApplyResources(this.progressBarLine, "progressBarLine");
            this.progressBarLine.Name = "progressBarLine";
            // 
            // pictureBoxDevice
            // 
            resources.ApplyResources(this.pictureBoxDevice, "pictureBoxDevice");
            this.pictureBoxDevice.Name = "pictureBoxDevice";
            this.pictureBoxDevice.TabStop = false;
            this.pictureBoxDevice.MouseClick += new MouseEventHandler(pictureBoxDevice_MouseClick);
            // 
            // pictureBoxPC
            // 
            resources.ApplyResources(this.pictureBoxPC, "pictureBoxPC");
            this.pictureBoxPC.Image = global::Draviria.IntegrationUI.Properties.Resources.HostPC;
            this.pictureBoxPC.Name = "pictureBoxPC";
            this.pictureBoxPC.TabStop = false;
            // 
            // buttonConnect
            // 
            resources.ApplyResources(this.buttonConnect, "buttonConnect");
            this.buttonConnect.Name = "buttonConnect";
            this.buttonConnect.UseVisualStyleBackColor = true;
            this.buttonConnect.Click += new System.EventHandler(this.buttonConnect_Click);
            // 
            // labelCommName
            // 
            resources.ApplyResources(this.labelCommName, "labelCommName");
            this.labelCommName.MaximumSize = new System.Drawing.Size(170, 15);
            this.labelCommName.AutoEllipsis = true;
            this.labelCommName.Name = "labelCommName";
            // 
            // labelCommStatus
            // 
            resources.ApplyResources(this.labelCommStatus, "labelCommStatus");
            this.labelCommStatus.MaximumSize = new System.Drawing.Size(170, 15);
            this.labelCommStatus.Name = "labelCommStatus";
            // 
            // labelConnection
            // 
            resources.ApplyResources(this.labelConnection, "labelConnection");
            this.labelConnection.MaximumSize = new System.Drawing.Size(170, 15);
            this.labelConnection.Name = "labelConnection";
            // 
            // textBoxCommDescription
            // 
            this.textBoxCommDescription.AcceptsReturn = true;
            this.textBoxCommDescription.AcceptsTab = true;
            resources.ApplyResources(this.textBoxCommDescription, "textBoxCommDescription");
            this.textBoxCommDescription.BackColor = System.Drawing.SystemColors.ControlLight;
            this.textBoxCommDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxCommDescription.Cursor = Cursors.Arrow;
            this.textBoxCommDescription.ForeColor = System.Drawing.SystemColors.InfoText;
            this.textBoxCommDescription.Name = "textBoxCommDescription";
            this.textBoxCommDescription.ReadOnly = true;
            this.textBoxCommDescription.ShortcutsEnabled = false;
            this.textBoxCommDescription.TabStop = false;
            // 
            // buttonDelete
            // 
            resources.ApplyResources(this.buttonDelete, "buttonDelete");
            this.buttonDelete.Name = "buttonDelete";
            this.buttonDelete.UseVisualStyleBackColor = true;
            this.buttonDelete.Click += new System.EventHandler(this.buttonDelete_Click);
            // 
            // groupBoxCommunication
            // 
            resources.ApplyResources(this.groupBoxCommunication, "groupBoxCommunication");
            this.groupBoxCommunication.Controls.Add(this.labelConnectionTitle);
            this.groupBoxCommunication.Controls.Add(this.labelConnection);
            this.groupBoxCommunication.Controls.Add(this.labelCommNameTitle);
            this.groupBoxCommunication.Controls.Add(this.labelCommName);
            this.groupBoxCommunication.Controls.Add(this.labelCommStatusTitle);
            this.groupBoxCommunication.Controls.Add(this.labelCommStatus);
            this.groupBoxCommunication.Name = "groupBoxCommunication";
            this.groupBoxCommunication.TabStop = false;
            // 
            // labelConnectionTitle
            // 
            resources.ApplyResources(this.labelConnectionTitle, "labelConnectionTitle");
            this.labelConnectionTitle.Name = "labelConnectionTitle";
            // 
            // labelCommNameTitle
            // 
            resources.ApplyResources(this.labelCommNameTitle, "labelCommNameTitle");
            this.labelCommNameTitle.Name = "labelCommNameTitle";
            // 
            // labelCommStatusTitle
            // 
            resources.ApplyResources(this.labelCommStatusTitle, "labelCommStatusTitle");
            this.labelCommStatusTitle.Name = "labelCommStatusTitle";
            // 
            // contextMenuStripDevice
            // 
            resources.ApplyResources(this.contextMenuStripDevice, "contextMenuStripDevice");
            this.contextMenuStripDevice.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemParameterOpen,
            this.toolStripMenuItemProgramOpen});
            this.contextMenuStripDevice.Name = "contextMenuStripDevice";
            // 
            // toolStripMenuItemParameterOpen
            // 
            resources.ApplyResources(this.toolStripMenuItemParameterOpen, "toolStripMenuItemParameterOpen");
            this.toolStripMenuItemParameterOpen.Name = "toolStripMenuItemParameterOpen";
            this.toolStripMenuItemParameterOpen.ShortcutKeyDisplayString = null;
            this.toolStripMenuItemParameterOpen.Click += new System.EventHandler(this.toolStripMenuItemParameterOpen_Click);
            // 
            // toolStripMenuItemProgramOpen
            // 
            resources.ApplyResources(this.toolStripMenuItemProgramOpen, "toolStripMenuItemProgramOpen");
            this.toolStripMenuItemProgramOpen.Name = "toolStripMenuItemProgramOpen";
            this.toolStripMenuItemProgramOpen.ShortcutKeyDisplayString = null;
            this.toolStripMenuItemProgramOpen.Click += new System.EventHandler(this.toolStripMenuItemProgramOpen_Click);
            // 
            // DeviceViewWindow
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.textBoxCommDescription);
            this.Controls.Add(this.buttonConnect);
            this.Controls.Add(this.buttonDelete);
            this.Controls.Add(this.tableLayoutPanelFunction);
            this.Controls.Add(this.panelTopology);
            this.Controls.Add(this.groupBoxCommunication);
            this.Name = "DeviceViewWindow";
            this.Load += new System.EventHandler(this.DeviceViewWindow_Load);
            this.Enter += new System.EventHandler(this.DeviceViewWindow_Enter);
            this.panelTopology.ResumeLayout(false);
            this.panelTopology.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxDevice)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPC)).EndInit();
            this.groupBoxCommunication.ResumeLayout(false);
            this.groupBoxCommunication.PerformLayout();
            this.contextMenuStripDevice.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Private properies

        /// <summary>
        ///サービスプロパディ:
        ///サービスプロバイダ
        /// </summary>
        public IServiceProvider ServiceProvider {
            // Null until EditorFrame is assigned, so every service property below returns null
            // before that.
            get { return mEditorFrame; }
        }

        /// <summary>
        /// UIフレームワークプロパティ:
        /// </summary>
        protected IUIFramework UIFramework {
            // Example: on first access with the frame set, GetService is called and the result
            // cached; if it returns null, the next access asks again. The same pattern repeats for
            // the other three services.
            get {
                IServiceProvider provider = ServiceProvider;
                if (mUIFramework == null && provider != null) {
                    mUIFramework = (IUIFramework)provider.GetService(typeof(IUIFramework));
                }
                return mUIFramework;
            }
        }

        /// <summary>
        ///  オブジェクトストアプロパディ:
        /// </summary>
        protected IObjectStore ObjectStore {
            get {
                IServiceProvider provider = ServiceProvider;
                if (mObjectStore == null && provider != null) {
                    mObjectStore = (IObjectStore)provider.GetService(typeof(IObjectStore));
                }
                return mObjectStore;
            }
        }

        /// <summary>
        /// コンフィギュレーションプロパディ
        /// </summary>
        protected IConfiguration Configuration {
            get {
                IServiceProvider provider = ServiceProvider;
                if (mConfiguration == null && provider != null) {
                    mConfiguration = (IConfiguration)provider.GetService(typeof(IConfiguration));
                }
                return mConfiguration;
            }
        }

        /// <summary>
        /// Runs device functions for both the function buttons and the wizard Execute path.
        /// </summary>
        protected IDeviceContainerConfiguration DeviceContainerConfiguration {
            get {
                IServiceProvider provider = ServiceProvider;
                if (mDeviceContainerConfiguration == null && provider != null) {
                    mDeviceContainerConfiguration = (IDeviceContainerConfiguration)provider.GetService(typeof(IDeviceContainerConfiguration));
                }
                return mDeviceContainerConfiguration;
            }
        }
        #endregion

        #region Public properties
        /// <summary>
        /// デバイスウィンドウのエディタフレームpublicプロパティ:
        /// デバイスウィンドウがエディタウィンドウとして開かれた
        /// 際に、エディタフレームのパラメータが設定される。
        /// </summary>
        public IEditorFrame EditorFrame {
            get { return mEditorFrame; }
            // Sets the frame's caption from the DeviceView format string with the device's display
            // name, and its icon from the device information. The previous frame's events are not
            // detached.
            set {
                mEditorFrame = value;
                mEditorFrame.Caption = string.Format(Properties.Strings.DeviceView, mDevice.DisplayName);
                mEditorFrame.Icon = mDevice.Information.DeviceIcon;
            }
        }

        /// <summary>
        /// トランザクションドメインプロパティ
        /// </summary>
        public ITransactionDomain TransactionDomain {
            // Created once from the object store and reused. It stays null, with creation retried
            // on each access, while no store is available. DeleteDevice uses this domain for both
            // the device and the communication device.
            get {
                if (mTransactionDomain == null) {
                    IObjectStore store = ObjectStore;
                    if (store != null) {
                        mTransactionDomain = store.CreateTransactionDomain();
                    }
                }
                return mTransactionDomain;
            }
        }
        #endregion

        #region Interface IWizardCommand
        /// <summary>
        /// Copies every sub-function, without the Command-type filter that ShowDeviceFunctions
        /// applies to buttons.
        /// </summary>
        IFunction[] IWizardCommand.GetCommands() {
            IList<IFunction> list = mDevice.Function.AllSubFunctions;
            IFunction[] functions = new Integration.Function[list.Count];
            list.CopyTo(functions, 0);
            return functions;
        }

        /// <summary>
        /// Reports every function as enabled, whatever its own Enabled or Hidden flags are.
        /// </summary>
        CommandStates IWizardCommand.GetCommandState(IFunction func) {
            return CommandStates.Enabled;
        }

        /// <summary>
        /// A null function does nothing. Otherwise this follows the same path as a function button
        /// click, keyed by the device's SystemTag and display name.
        /// </summary>
        void IWizardCommand.Execute(IFunction function) {
            if (function != null) {
                IDeviceContainerConfiguration config = DeviceContainerConfiguration;
                if (config != null) {
                    config.ExecuteFunction(mDevice.SystemTag, function, mDevice.DisplayName);
                }
            }
        }
        #endregion

        #region Event Handler

        /// <summary>
        /// ウィンドウの消滅イベントハンドラ:
        /// アプリケーションによるウィンドウ消滅時の処理
        /// トランザクションドメインをクローズする。
        /// エラーが発生した場合は、ログを記録した後、処理を続行する。
        /// </summary>
        private void DeviceViewWindow_Disposed(object sender, System.EventArgs e) {
            // Subscribed in Load, so a window that was never loaded skips this cleanup. The
            // store's current domain is cleared only when it is this window's domain, so a domain
            // made current by another editor is left alone. Exceptions are traced and swallowed so
            // that disposal continues.
            try {
                //コントロールの破棄
                if (mTransactionDomain != null) {
                    mTransactionDomain.Close();     //ここはredo等動作させない
                    IObjectStore store = ObjectStore;
                    if (store != null && store.CurrentTransactionDomain == mTransactionDomain) {
                        store.CurrentTransactionDomain = null;
                    }
                    mTransactionDomain = null;
                }
            } catch (Exception ex) {
                // ログ取る
                Tracing.TraceEventError(0, ex.Message + "\n" + ex.StackTrace);
            }
        }

        /// <summary>
        /// Only records the state; the close is never cancelled.
        /// </summary>
        private void mEditorFrame_Closing(object sender, CancelEventArgs e) {
            mystate = "Closing";
        }

        private void mEditorFrame_Closed(object sender, EventArgs e) {
            mystate = "Closed";
            // eventEntry is empty when buttonDelete_Click has already unsubscribed. Skipping the
            // block then avoids the dictionary indexer throwing on missing keys.
            if (eventEntry.Count > 0) {
                Configuration.ConfigurationChanged -= (EventHandler)eventEntry["ConfigurationChanged"];
                Configuration.OnlineStatusChanged -= (EventHandler<OnlineStatusChangedEventArgs>)eventEntry["OnlineStatusChanged"];
                Configuration.DeviceStatusChanged -= (EventHandler<OnlineStatusChangedEventArgs>)eventEntry["DeviceStatusChanged"];

                if (mDevice != null) {
                    mDevice.ParameterChanged -= (EventHandler<ParameterChangedEventArgs>)eventEntry["DevParameterChanged"];
                    mDevice.FunctionChanged -= (EventHandler<EventArgs>)eventEntry["FunctionChanged"];
                    mDevice.PropertyChanged -= (EventHandler<PropertyChangedEventArgs>)eventEntry["DevPropertyChanged"];
                    mDevice.Parent.Parent.ParameterChanged -= (EventHandler<ParameterChangedEventArgs>)eventEntry["ComParameterChanged"];
                    mDevice.Parent.Parent.PropertyChanged -= (EventHandler<PropertyChangedEventArgs>)eventEntry["ComPropertyChanged"];
                }
                eventEntry.Clear();
            }
            // Removes the dynamically created function buttons and labels.
            tableLayoutPanelFunction.Controls.Clear();
        }

        /// <summary>
        /// ウィンドウのロードイベントハンドラ:
        /// アプリケーションによるウィンドウロード時の処理
        /// 各情報表示の更新・ボタンの表示を行う。
        /// </summary>
        private void DeviceViewWindow_Load(object sender, System.EventArgs e) {
            // Requires mEditorFrame to be set, since its Closing and Closed events are used
            // directly.
            this.Disposed += new System.EventHandler(DeviceViewWindow_Disposed);
            mEditorFrame.Closing += new CancelEventHandler(mEditorFrame_Closing);
            mEditorFrame.Closed += new EventHandler(mEditorFrame_Closed);

            this.VisibleChanged += new EventHandler(DeviceViewWindow_VisibleChanged);

            // Clicks on these containers do not fire Enter, so they are routed to Focus, which
            // fires Enter and updates the selection.
            panelTopology.Click += new EventHandler(DeviceViewWindow_Click);
            tableLayoutPanelFunction.Click += new EventHandler(DeviceViewWindow_Click);
            groupBoxCommunication.Click += new EventHandler(DeviceViewWindow_Click);
            pictureBoxPC.Click += new EventHandler(DeviceViewWindow_Click);
            pictureBoxDevice.Click += new EventHandler(DeviceViewWindow_Click);

            // イベント追加エントリ登録
            eventEntry.Add("ConfigurationChanged", new EventHandler(Configuration_ConfigurationChanged));
            // Dictionary.Add throws on an existing key, so Load can run only once per cleared
            // eventEntry.
            eventEntry.Add("OnlineStatusChanged", new EventHandler<OnlineStatusChangedEventArgs>(Configuration_OnlineStatusChanged));
            eventEntry.Add("DeviceStatusChanged", new EventHandler<OnlineStatusChangedEventArgs>(Configuration_DeviceStatusChanged));
            eventEntry.Add("DevParameterChanged", new EventHandler<ParameterChangedEventArgs>(mDevice_ParameterChanged));
            eventEntry.Add("ComParameterChanged", new EventHandler<ParameterChangedEventArgs>(Parent_ParameterChanged));
            eventEntry.Add("FunctionChanged", new EventHandler<EventArgs>(mDevice_FunctionChanged));
            eventEntry.Add("DevPropertyChanged", new EventHandler<PropertyChangedEventArgs>(mDevice_PropertyChanged));
            // The communication device's property changes go to the same handler as the device's
            // own, so they also refresh the caption and topology.
            eventEntry.Add("ComPropertyChanged", new EventHandler<PropertyChangedEventArgs>(mDevice_PropertyChanged));

            // イベント追加
            Configuration.ConfigurationChanged += (EventHandler)eventEntry["ConfigurationChanged"];
            Configuration.OnlineStatusChanged += (EventHandler<OnlineStatusChangedEventArgs>)eventEntry["OnlineStatusChanged"];
            Configuration.DeviceStatusChanged += (EventHandler<OnlineStatusChangedEventArgs>)eventEntry["DeviceStatusChanged"];

            mDevice.ParameterChanged += (EventHandler<ParameterChangedEventArgs>)eventEntry["DevParameterChanged"];
            mDevice.FunctionChanged += (EventHandler<EventArgs>)eventEntry["FunctionChanged"];
            mDevice.PropertyChanged += (EventHandler<PropertyChangedEventArgs>)eventEntry["DevPropertyChanged"];
            // These two subscriptions target the communication device, and their handlers treat
            // the sender as that device.
            mDevice.Parent.Parent.ParameterChanged += (EventHandler<ParameterChangedEventArgs>)eventEntry["ComParameterChanged"];
            mDevice.Parent.Parent.PropertyChanged += (EventHandler<PropertyChangedEventArgs>)eventEntry["ComPropertyChanged"];

            // ShowAboutNetworkState sets buttonConnect.Tag, which buttonConnect_Click relies on to
            // choose between connect and disconnect.
            ShowTopology();
            ShowDeviceFunctions();
            ShowAboutNetworkState();

            // 選択状態変更
            IUIFramework framework = UIFramework;
            if (framework != null) {
                // Clearing the selection first guarantees that the final assignment changes the
                // value from null to this device.
                framework.SelectedObject = null;
                framework.SelectedObject = mDevice;
            }
            mystate = "Loaded";
        }

        /// <summary>
        /// ウィンドウ上のコントロールはEnterが起動しないので、
        /// クリックされたときはここでフォーカスを設定する
        /// </summary>
        private void DeviceViewWindow_Click(object sender, EventArgs e) {
            Focus();
        }

        /// <summary>
        /// 通信接続解除ボタンイベントハンドラ:
        /// ボタンがクリックされたときに、ボタンのタグから
        /// 接続を行うのか、解除を行うのかを判断して、必要な処理を行う。
        /// エラーが発生した場合は、ダイアログにエラーを表示し処理を中止する。
        /// </summary>
        private void buttonConnect_Click(object sender, System.EventArgs e) {
            // A null device means it left the configuration and the window is closing.
            if (mDevice == null) {
                return;
            }
            try {
                // The Tag comes from ShowAboutNetworkState. Any value other than "connect",
                // including null, takes the disconnect branch.
                if ((string)buttonConnect.Tag == "connect") {
                    Configuration.Connect(mDevice);
                } else {
                    Configuration.Disconnect(mDevice);
                    // モードバス/USBならば、使用中かどうかを確認する
                    bool DisconnectCommunication = true;
                    // For other communication types, the communication device is always
                    // disconnected along with the device.
                    if (mDevice.Parent.Parent.Information.Uuid == modbusUsbUuid) {
                        int onlinedevicecount = 0;
                        // Example: channels hold this device plus B (connected) and C (not
                        // connected); the count becomes 1 and the communication device stays
                        // connected.
                        foreach (IChannel ch in mDevice.Parent.Parent.Channels) {
                            // The cast reaches the concrete Devices list; an IChannel of another
                            // type throws, and the catch below reports it.
                            Channel channel = (Channel)ch;      // IからDに変換
                            foreach (IDevice dev in channel.Devices) {
                                if (dev != mDevice && dev.IsConnected) {
                                    onlinedevicecount++;
                                }
                            }
                        }
                        // The count leaves out mDevice, whose disconnect is answered on another
                        // thread. A count of 1 or more keeps the communication device connected;
                        // 0 disconnects it.
                        if (onlinedevicecount > 0) {
                            DisconnectCommunication = false;
                        }
                    }
                    if (DisconnectCommunication) {
                        Configuration.Disconnect(mDevice.Parent.Parent);
                    }
                }
            } catch (Exception ex) {
                // Shows the error in a dialog; the exception does not propagate past this handler.
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// デバイス削除ボタンイベントハンドラ:
        /// ボタンがクリックされたときに、デバイスを削除し、
        /// 必要であれば通信機も削除してデバイス追加ウィンドウを開く。
        /// エラーが発生した場合は、ダイアログにエラーを表示し処理を中止する。
        /// </summary>
        private void buttonDelete_Click(object sender, System.EventArgs e) {
            if (mDevice == null) {
                return;
            }
            try {
                // Set before any deletion so that ConfigurationChanged events raised by
                // DeleteDevice do not null mDevice and hide the window mid-teardown.
                mystate = "Deleteing";
                // Held in a local so the later disconnect and delete act on the same communication
                // device whose channels are counted here.
                IDevice commDevice = mDevice.Parent.Parent;
                bool DeleteCommunication = true;
                // モードバス/USBならば、デバイスが一台のみならチャネルも削除
                if (commDevice.Information.Uuid == modbusUsbUuid) {
                    // Unlike the connect check, this count includes mDevice. One device in total
                    // (this one) deletes the communication device too; two or more keep it.
                    int devicecount = 0;
                    foreach (IChannel ch in commDevice.Channels) {
                        Channel channel = (Channel)ch;      // IからDに変換
                        devicecount += channel.Devices.Count;
                    }
                    if (devicecount > 1) {
                        DeleteCommunication = false;
                    }
                }
                // When DeleteDevice reports failure, the method returns with the subscriptions
                // intact and mystate still "Deleteing", so ConfigurationChanged keeps returning
                // early.
                ConfigurationHelper helper = new ConfigurationHelper(mEditorFrame);
                bool success = helper.DeleteDevice(mDevice, TransactionDomain);
                if (!success) {
                    return;
                }
                // Unsubscribed after the commDevice is gone and before the communication commDevice is
                // deleted, so no events from either reach this window during the rest of the
                // teardown.
                Configuration.ConfigurationChanged -= (EventHandler)eventEntry["ConfigurationChanged"];
                Configuration.OnlineStatusChanged -= (EventHandler<OnlineStatusChangedEventArgs>)eventEntry["OnlineStatusChanged"];
                Configuration.DeviceStatusChanged -= (EventHandler<OnlineStatusChangedEventArgs>)eventEntry["DeviceStatusChanged"];

                if (mDevice != null) {
                    mDevice.ParameterChanged -= (EventHandler<ParameterChangedEventArgs>)eventEntry["DevParameterChanged"];
                    mDevice.FunctionChanged -= (EventHandler<EventArgs>)eventEntry["FunctionChanged"];
                    mDevice.PropertyChanged -= (EventHandler<PropertyChangedEventArgs>)eventEntry["DevPropertyChanged"];
                    mDevice.Parent.Parent.ParameterChanged -= (EventHandler<ParameterChangedEventArgs>)eventEntry["ComParameterChanged"];
                    mDevice.Parent.Parent.PropertyChanged -= (EventHandler<PropertyChangedEventArgs>)eventEntry["ComPropertyChanged"];
                }
                // Emptying the dictionary makes mEditorFrame_Closed skip its unsubscribe block
                // when the frame closes below.
                eventEntry.Clear();

                if (DeleteCommunication) {
                    // The communication commDevice is disconnected before it is deleted, in the same
                    // transaction domain.
                    Configuration.Disconnect(commDevice);
                    success = helper.DeleteDevice(commDevice, TransactionDomain);
                }
                // The adding window is opened before this frame closes. An exception from
                // ShowDeviceAddingWindow reaches the catch and leaves this frame open.
                mystate = "Deleted";
                //デバイス追加ウィンドウを開く
                ShowDeviceAddingWindow();

                // Closing the frame raises Closed, which then only clears the function table.
                mEditorFrame.Close();

            } catch (Exception ex) {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// デバイス機能ボタンイベントハンドラ:
        /// デバイスが持つ機能のボタンが押された場合の処理。
        /// エラーが発生した場合は処理を中止する。
        /// </summary>
        private void btnFunction_Click(object sender, System.EventArgs e) {
            // 軸データエラー等で未登録の場合は何もしない
            if (mDevice == null) {
                return;
            }
            try {
                // The sender is a button built in ShowDeviceFunctions, whose Tag holds its
                // IFunction.
                Button btnFunction = sender as Button;
                if (btnFunction == null || mDevice == null) {
                    return;
                }
                IFunction function = btnFunction.Tag as IFunction;
                if (function != null) {
                    // 子ウィンドウを開く
                    IDeviceContainerConfiguration deviceContainerConfig = DeviceContainerConfiguration;
                    if (deviceContainerConfig != null) {
                        // Runs the function through the device container configuration, the same
                        // call as IWizardCommand.Execute.
                        deviceContainerConfig.ExecuteFunction(mDevice.SystemTag, function, mDevice.DisplayName);
                    }
                }
            } catch (Exception) {
            }
        }

        /// <summary>
        /// デバイスのプロパティーが変更された場合のイベントハンドラ:
        /// デバイスのプロパティーが変更された場合の再表示の処理
        /// </summary>
        private void mDevice_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            if (mDevice == null) {
                return;
            }
            // Rebuilt with the same format as the EditorFrame setter, so renames show in the
            // caption.
            mEditorFrame.Caption = string.Format(Properties.Strings.DeviceView, mDevice.DisplayName);
            ShowTopology();
        }

        /// <summary>
        /// デバイスの機能が変更された場合のイベントハンドラ:
        /// デバイスの機能が変更された場合の再表示の処理
        /// </summary>
        private void mDevice_FunctionChanged(object sender, EventArgs e) {
            if (mDevice == null) {
                return;
            }
            ShowDeviceFunctions();
        }

        /// <summary>
        /// デバイスのパラメータが変更された場合のイベントハンドラ
        /// </summary>
        private void mDevice_ParameterChanged(object sender, ParameterChangedEventArgs e) {
            if (mDevice == null) {
                return;
            }
            // The sender, not mDevice, is compared. The view redraws only when the shown address
            // or description differs; for example, the info "A;B" compares as "A", a line break,
            // then "B", matching the text set by ShowTopology.
            IDevice device = sender as IDevice;
            if (device != null) {
                if (labelAddress.Text != device.SlaveAddress
                    || textBoxDescription.Text != device.DeviceTypeInformation.Replace(";", "\r\n")) {
                    ShowTopology();
                    ShowAboutNetworkState();
                }
            }
        }

        /// <summary>
        /// 通信機のパラメータが変更された場合のイベントハンドラ
        /// </summary>
        private void Parent_ParameterChanged(object sender, ParameterChangedEventArgs e) {
            if (mDevice == null) {
                return;
            }
            IDevice device = sender as IDevice;
            if (device != null) {
                // Here the sender is the communication device, so only its description text box is
                // compared before redrawing.
                if (textBoxCommDescription.Text != device.DeviceTypeInformation.Replace(";", "\r\n")) {
                    ShowTopology();
                }
            }
        }
        /// <summary>
        /// ネットオープン通信デバイスの稼働状態が変更されたイベントハンドラ
        /// </summary>
        private void Configuration_DeviceStatusChanged(object sender, OnlineStatusChangedEventArgs e) {
            if (mDevice == null) {
                return;
            }
            // Status events for other devices are ignored; only this device or its communication
            // device triggers a redraw.
            if (e.Device == mDevice || e.Device == mDevice.Parent.Parent) {
                ShowTopology();
                ShowAboutNetworkState();
            }
        }

        /// <summary>
        /// ネットオープン通信デバイスのオープン状態が変更されたイベントハンドラ
        /// </summary>
        private void Configuration_OnlineStatusChanged(object sender, OnlineStatusChangedEventArgs e) {
            if (mDevice == null) {
                return;
            }
            // Same filter and redraw as the device-status handler, for open-state changes.
            if (e.Device == mDevice || e.Device == mDevice.Parent.Parent) {
                ShowTopology();
                ShowAboutNetworkState();
            }
        }

        /// <summary>
        /// コンフィグレーションが変更されたイベントハンドラ
        /// </summary>
        private void Configuration_ConfigurationChanged(object sender, System.EventArgs e) {
            // During this window's own deletion the device is expected to leave the configuration,
            // so the check is skipped.
            if (mDevice == null || mystate == ("Deleteing")) {
                return;
            }
            bool hit = false;
            IConfiguration config = sender as IConfiguration;
            // Searches the sender's device list by reference. When the device is missing, mDevice
            // is nulled and hiding the control raises VisibleChanged, which closes the frame.
            foreach (IDevice device in config.Devices) {
                if (device == mDevice) {
                    hit = true;
                    break;
                }
            }
            if (!hit) {
                mDevice = null;
                Visible = false;
            }
        }

        /// <summary>
        /// ウィンドウの表示状態が変更されたイベントハンドラ
        /// </summary>
        private void DeviceViewWindow_VisibleChanged(object sender, EventArgs e) {
            // Only a removed device closes the frame; ordinary show and hide changes do nothing.
            if (mDevice == null) {
                mEditorFrame.Close();
            }
        }

        /// <summary>デバイスウィンドウにフォーカスが移動したイベントハンドラ</summary>
        private void DeviceViewWindow_Enter(object sender, System.EventArgs e) {
            // デバイスが消えて操作不能な場合は何もしない
            if (mDevice == null) {
                return;
            }
            // Makes the property views follow this device whenever the window gains focus.
            IUIFramework fwk = UIFramework;
            if (fwk != null) {
                fwk.SelectedObject = mDevice;
            }
        }

        /// <summary>デバイス画像の右クリックでコンテキストメニューを表示するイベントハンドラ</summary>
        private void pictureBoxDevice_MouseClick(object sender, MouseEventArgs e) {
            if (mDevice == null) {
                return;
            }
            if (e.Button != MouseButtons.Right) {
                return;
            }
            // Parameters are enabled only when DeviceData is an IDeviceData with at least one
            // parameter list; programs are enabled only when the device is programmable. The menu
            // opens at the click point relative to the picture box.
            toolStripMenuItemParameterOpen.Enabled = false;
            IDeviceData data = mDevice.DeviceData as IDeviceData;
            if (data != null && data.ParameterLists.Count > 0) {
                toolStripMenuItemParameterOpen.Enabled = true;
            }
            toolStripMenuItemProgramOpen.Enabled = false;
            if (mDevice.Programable) {
                toolStripMenuItemProgramOpen.Enabled = true;
            }
            contextMenuStripDevice.Show((PictureBox)sender, e.X, e.Y);
        }

        /// <summary>使用しているパラメータを表示するイベントハンドラ</summary>
        private void toolStripMenuItemParameterOpen_Click(object sender, EventArgs e) {
            if (mDevice == null) {
                return;
            }
            IUIFramework framework = UIFramework;
            if (framework == null) {
                return;
            }
            IEditorFrame frame = null;
            // Any open ParameterSet editor for the same device is reactivated instead of opening a
            // second one.
            foreach (IEditorFrame prmFrame in framework.Editors) {
                ParameterSet prmSet = prmFrame.Control as ParameterSet;
                if (prmSet != null && prmSet.Device == mDevice) {
                    frame = prmFrame;
                    break;
                }
            }
            if (frame == null) {
                ParameterSet prmSet = new ParameterSet(mDevice);
                // The editor key is the ParameterViewerEditor name plus "#" and the display name.
                // The control receives its frame before EndInit.
                string targetType = Integration.IntegrationCommon.EnumEditorFrame.ParameterViewerEditor.ToString() + "#" + mDevice.DisplayName;
                frame = framework.OpenEditorWindow(targetType, prmSet);
                prmSet.EditorFrame = frame;
                frame.EndInit();
            } else {
                frame.Activate();
            }
        }

        /// <summary>使用している軸プログラムを表示するイベントハンドラ</summary>
        private void toolStripMenuItemProgramOpen_Click(object sender, EventArgs e) {
            if (mDevice == null) {
                return;
            }
            IUIFramework framework = UIFramework;
            if (framework == null) {
                return;
            }
            // When DeviceData is not an IDeviceData, pgmdata stays null and the editor search
            // below matches on null ProgramData.
            IProgramData pgmdata = null;
            IDeviceData devData = mDevice.DeviceData as IDeviceData;
            if (devData != null) {
                IList<IProgramData> list = devData.Program;
                if (list == null || list.Count == 0) {
                    return;
                }
                // Only the first program is opened; any extra programs are just traced.
                if (list.Count > 1) {
                    Tracing.TraceEventInformation(0, "[DeviceViewWindow]The device has some program. It is out the specification."
                    + mDevice.DisplayName);
                }
                pgmdata = list[0];
            }
            IEditorFrame frame = null;
            foreach (IEditorFrame pgmFrame in framework.Editors) {
                IProgramEditorControl pgmEditor = pgmFrame.Control as IProgramEditorControl;
                if (pgmEditor != null && pgmEditor.ProgramData == pgmdata) {
                    frame = pgmFrame;
                    break;
                }
            }
            if (frame == null) {
                // The editor control is created at run time: the program configuration for this
                // device type names an assembly and a type, which are loaded and instantiated by
                // name. If no configuration exists, or the instance is not a Control, nothing
                // opens.
                ISyritiaConfigurationService confService = (ISyritiaConfigurationService)ServiceProvider.GetService(typeof(ISyritiaConfigurationService));
                ProgramConfigurationListItem programConfig = ProgramConfigurationListItem.GetProgramConfiguration(confService, mDevice.Information);
                if (programConfig == null) {
                    return;
                }
                AssemblyName name = new AssemblyName();
                name.Name = programConfig.ControlAssemblyName;
                Assembly assembly = Assembly.Load(name);
                if (assembly == null) {
                    return;
                }
                Control control = assembly.CreateInstance(programConfig.ControlType) as Control;
                if (control != null) {
                    IProgramEditorControl pgmEditor = control as IProgramEditorControl;
                    if (pgmEditor != null) {
                        pgmEditor.Device = mDevice;
                        // Device must be assigned before CheckSupport is read. An unsupported
                        // device gets a message and no frame is opened.
                        if (!pgmEditor.CheckSupport) {
                            MessageBox.Show(Properties.Strings.ProgramNotSupported,
                                            Draviria.IntegrationUI.Properties.Strings.DataTitle);
                            return;
                        }
                    }
                    // The editor key is the PmacViewerEditor name plus "#" and the display name.
                    string targetType = Integration.IntegrationCommon.EnumEditorFrame.PmacViewerEditor.ToString() + "#" + mDevice.DisplayName;
                    frame = framework.OpenEditorWindow(targetType, control);
                    if (pgmEditor != null) {
                        // ProgramData and EditorFrame are set after the frame opens and before
                        // EndInit; a control that is not an IProgramEditorControl still opens but
                        // gets neither.
                        pgmEditor.ProgramData = pgmdata;
                        pgmEditor.EditorFrame = frame;
                    }
                    frame.EndInit();
                }
            } else {
                frame.Activate();
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// デバイスの接続構成を表示するメソッド
        /// </summary>
        private void ShowTopology() {
            // Semicolons in the type information become line breaks, so each part shows on its own
            // line of the read-only multiline boxes; the parameter-change handlers compare against
            // this same form.
            labelCommName.Text = mDevice.Parent.Parent.DisplayName;
            labelAddress.Text = mDevice.SlaveAddress;
            pictureBoxDevice.Image = (Bitmap)mDevice.Information.DeviceIcon.ToBitmap();
            // A red background around the device icon marks OnlineError; every other status shows
            // white.
            pictureBoxDevice.BackColor = ((mDevice.Status == DeviceStatusTypes.OnlineError) ? Color.Red : Color.White);
            labelDevice.Text = mDevice.DisplayName;
            textBoxCommDescription.Text = mDevice.Parent.Parent.DeviceTypeInformation.Replace(";", "\r\n");
            textBoxDescription.Text = mDevice.DeviceTypeInformation.Replace(";", "\r\n");
        }

        /// <summary>
        ///  デバイスのオンライン情報を表示するメソッド
        /// </summary>
        private void ShowAboutNetworkState() {
            //"接続",  "解除"
            if (mDevice.Parent.Parent.IsConnected) {
                // The communication status text follows the communication device's IsConnected,
                // separately from the device's own state below.
                labelCommStatus.Text = Properties.Strings.CommOpen;
            } else {
                labelCommStatus.Text = Properties.Strings.CommClose;
            }
            // The button follows IsConnecting rather than Status, and the Tag written here is what
            // the connect button reads. Online and OnlineError show a moving green marquee,
            // OnlineWarning shows a khaki marquee held still at speed 0, and any other status
            // while connecting shows an empty gray bar.
            if (mDevice.IsConnecting) {
                buttonConnect.Text = Properties.Strings.Disconnect;
                buttonConnect.Tag = "disconnect";
                if ((mDevice.Status == DeviceStatusTypes.Online) || (mDevice.Status == DeviceStatusTypes.OnlineError)) {
                    labelConnection.Text = Properties.Strings.DeviceOnline;
                    progressBarLine.BackColor = Color.DarkGreen;
                    progressBarLine.ForeColor = Color.LightGreen;
                    progressBarLine.Style = ProgressBarStyle.Marquee;
                    progressBarLine.MarqueeAnimationSpeed = 100;
                } else if (mDevice.Status == DeviceStatusTypes.OnlineWarning) {
                    labelConnection.Text = Properties.Strings.DeviceOnlineWithWarning;
                    progressBarLine.BackColor = Color.DarkKhaki;
                    progressBarLine.ForeColor = Color.LightYellow;
                    progressBarLine.Style = ProgressBarStyle.Marquee;
                    progressBarLine.MarqueeAnimationSpeed = 0;
                } else {
                    labelConnection.Text = string.Empty;
                    progressBarLine.BackColor = Color.LightGray;
                    progressBarLine.ForeColor = Color.LightGray;
                    progressBarLine.MarqueeAnimationSpeed = 0;
                    progressBarLine.Style = ProgressBarStyle.Blocks;
                    progressBarLine.Value = 0;
                }
            } else {
                // Not connecting always shows the offline text and an empty gray block bar.
                buttonConnect.Text = Properties.Strings.Connect;
                buttonConnect.Tag = "connect";        // view上で実行した際に、状態判断を行うのは大変
                labelConnection.Text = Properties.Strings.DeviceOffline;
                progressBarLine.BackColor = Color.LightGray;
                progressBarLine.ForeColor = Color.LightGray;
                progressBarLine.MarqueeAnimationSpeed = 0;
                progressBarLine.Style = ProgressBarStyle.Blocks;
                progressBarLine.Value = 0;
            }
        }

        /// <summary>
        /// 通信デバイスの機能情報表示メソッド
        /// </summary>
        private void ShowDeviceFunctions() {
            // A device without a Function tree gets no buttons.
            if (mDevice.Function == null) {
                return;
            }
            IList<IFunction> functions = mDevice.Function.AllSubFunctions;
            // Only Command and COM_PortCommand functions get controls, but the row index i counts
            // every sub-function. Skipped types therefore leave their row numbers unused.
            for (int i = 0; i < functions.Count; i++) {
                if (functions[i].Type == FunctionTypes.Command
                    || functions[i].Type == FunctionTypes.COM_PortCommand) {
                    // Controls are keyed by function name. On later calls an existing button only
                    // has its Enabled and Visible flags refreshed, and its "_EX" help label only
                    // its Visible flag, so labels and help text from the first render stay
                    // unchanged.
                    if (tableLayoutPanelFunction.Controls.ContainsKey(functions[i].Name)) {
                        tableLayoutPanelFunction.Controls[functions[i].Name].Enabled = functions[i].Enabled;
                        tableLayoutPanelFunction.Controls[functions[i].Name].Visible = !functions[i].Hidden;
                        tableLayoutPanelFunction.Controls[functions[i].Name + "_EX"].Visible = !functions[i].Hidden;
                    } else {
                        Button func = new Button();
                        // Each new function gets a fixed 140 by 50 button in column 0, carrying
                        // its function in Tag for btnFunction_Click.
                        func.Size = new Size(140, 50);
                        func.BackColor = System.Drawing.SystemColors.ButtonFace;
                        func.FlatStyle = FlatStyle.Standard;
                        func.Anchor = System.Windows.Forms.AnchorStyles.None;
                        func.Dock = DockStyle.None;
                        func.Name = functions[i].Name;
                        func.Text = functions[i].Label;
                        func.Tag = functions[i];
                        func.Click += new EventHandler(btnFunction_Click);
                        func.Enabled = functions[i].Enabled;
                        func.Visible = !functions[i].Hidden;
                        tableLayoutPanelFunction.Controls.Add(func, 0, i);

                        Label desc = new Label();
                        // The help label takes the function name plus "_EX", the key used by the
                        // update path above.
                        desc.Name = functions[i].Name + "_EX";
                        desc.AutoSize = true;
                        desc.Margin = new Padding(7);
                        desc.Text = functions[i].Help;
                        desc.Visible = !functions[i].Hidden;
                        tableLayoutPanelFunction.Controls.Add(desc, 1, i);

                        desc.Click += new EventHandler(DeviceViewWindow_Click);
                    }
                }
            }
        }


        /// <summary>
        /// デバイス追加ウィンドウを表示するメソッド
        /// </summary>
        private void ShowDeviceAddingWindow() {

            // The exception reaches the catch in buttonDelete_Click, which shows it in a dialog.
            IUIFramework framework = UIFramework;
            if (framework == null) {
                throw new InvalidOperationException(Properties.Messages.UIFrameworkIsNotAvailable);
            }
            IEditorFrame frame = null;
            // Only one adding window is kept: any open DeviceAddingWindow frame is activated
            // instead of opening another.
            foreach (IEditorFrame dlgFrame in framework.Editors) {
                DeviceAddingWindow ctlStdMain = dlgFrame.Control as DeviceAddingWindow;
                if (ctlStdMain != null) {
                    frame = dlgFrame;
                    break;
                }
            }
            if (frame == null) {
                DeviceAddingWindow ctlAddDevice = new DeviceAddingWindow();
                // The adding control receives its frame before EndInit, as the other editors
                // opened here do.
                frame = framework.OpenEditorWindow(Integration.IntegrationCommon.EnumEditorFrame.DeviceAddingEditor.ToString(), ctlAddDevice);
                ctlAddDevice.EditorFrame = frame;
                frame.EndInit();
            } else {
                frame.Activate();
            }
        }
        #endregion
    }
}
