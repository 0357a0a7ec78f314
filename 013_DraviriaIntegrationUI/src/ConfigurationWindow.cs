/*
 * Draws the configuration as a diagram of positioned icons and connector lines in two
 * ConfigurationListview panes, fills three toolbox lists from the device catalog, and turns drops,
 * in-pane drags, context-menu picks and command-interface calls into configuration operations.
 * Load wires configuration and framework events, rebuilds imageList1 with status-coloured variants
 * for each catalog key, and then draws. Every later rebuild repeats PropertyEventClear,
 * NetworkPassDisp, ConfigurationDisp and PropertyEventSet in that order. ConfigurationDisp stacks
 * the communications and hands each channel to the recursive DeviceDisp. selectDevice and
 * selectDeviceIndex are the shared selection that the menu and command handlers act on. Services
 * resolve through EditorFrame, which must be assigned before Load runs.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.IntegrationDomain;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// 通信端末設定画面に関連する構成コントロールです。
    /// </summary>
    public partial class ConfigurationWindow : UserControl, IToolboxCategoryProvider, IEditorControl, ITransactionProvider, IConfigurationCommand, IConfigurationConnectCommand, IConfigurationDisconnectCommand, IConfigurationScanCommand, IConfigurationDeleteCommand, IConfigurationSettingsCommand, IWizardCommand
    {

        #region コンストラクタ

        /// <summary>
        /// 構成コントロールを初期化します。
        /// </summary>
        public ConfigurationWindow()
        {
            // Only builds the designer controls. Services, the image keys and the diagram do not
            // exist until EditorFrame is assigned and the Load event has run, because every
            // service property resolves through the editor frame.
            InitializeComponent();
        }

        #endregion

        /// <summary>
        /// Toolbox list views created by CatalogDisp: slot 0 lists catalog communications, slot 1
        /// devices and slot 2 gateways. GetCategoryControl hands them out by the same index, and a
        /// slot stays null until CatalogDisp has run.
        /// </summary>
        private ListView[] mToolStrip = new ListView[3];

        #region メンバ変数

        // プロジェクトエディタ
        private IEditorFrame mEditorFrame;

        // フレームワークサービス
        private IUIFramework mUIFramework;

        // オブジェクトストア
        private IObjectStore mObjectStore;

        // トランザクション
        private ITransactionDomain mTransactionDomain;

        // コンフィグレーション
        private IConfiguration mConfiguration;

        // モニタマネージャ
        private IMonitorManager mMonitorManager;

        // デバイスコンテナカタログ
        private IDeviceContainerCatalog mDeviceContainerCatalog;

        // デバイスコンテナコンフィグレーション
        private IDeviceContainerConfiguration mDeviceContainerConfiguration;

        /// <summary>
        /// Toolbox categories built by CatalogDisp in the same order as mToolStrip, so category i
        /// is displayed by mToolStrip[i]. It is null until CatalogDisp runs during Load.
        /// </summary>
        private List<CategoryItem> mCategories;

        /// <summary>
        /// Device last selected in either pane. The menu handlers and the command interfaces act on
        /// it, and in partial mode both panes are drawn around it. CheckSelectItem replaces it with
        /// a surviving ancestor, or with null, once it is gone from the configuration.
        /// </summary>
        private IDevice selectDevice = null;
        /// <summary>
        /// Row of the selection in ConfigurationDisplay, or -1 when nothing is selected there. Rows
        /// 0 and 1 hold the host or a placeholder and a second placeholder, so scan and rename
        /// require a value above 0 and delete requires a value above 1.
        /// </summary>
        private int selectDeviceIndex;
        /// <summary>
        /// Bounds of the last device row hovered while an in-pane drag is in progress, written by
        /// ConfigurationDisplay_ItemMouseHover.
        /// </summary>
        private Rectangle selectDeviceBouns;

        /// <summary>
        /// Per-tick scroll steps in pixels for auto-scrolling during a drag.
        /// ConfigurationDisplay_MouseLeave sets them to -50, 0 or 50, they return to 0 when the
        /// timer stops, and scrollTimer_Tick applies them.
        /// </summary>
        private int scrllx;
        private int scrlly;
        #endregion

        /// <summary>
        /// Handler for the configuration's OnlineStatusChanged event. When the event is raised off
        /// the UI thread, the handler re-enters itself through Invoke on the control's thread and
        /// only then touches the list items.
        /// </summary>
        public void mConfiguration_OnlineStatusChanged(object sender, OnlineStatusChangedEventArgs e)
        {
            if (this.InvokeRequired)
            {
                MethodInvoker m = delegate()
                {
                    this.mConfiguration_OnlineStatusChanged(sender, e);
                };
                // Control.Invoke is synchronous, so the raising thread waits until the icon update
                // has finished on the UI thread.
                this.Invoke(m);
            }
            else
            {
                this.ItemStatusDisplay(e.Device);
            }
        }

        /// <summary>
        /// Same marshalling as the online-status handler, for DeviceStatusChanged. Both end in
        /// ItemStatusDisplay, which reads Status and IsConnected together, so either event leads to
        /// the same icon choice.
        /// </summary>
        public void mConfiguration_DeviceStatusChanged(object sender, OnlineStatusChangedEventArgs e)
        {
            if (this.InvokeRequired)
            {
                MethodInvoker m = delegate()
                {
                    this.mConfiguration_DeviceStatusChanged(sender, e);
                };
                this.Invoke(m);
            }
            else
            {
                this.ItemStatusDisplay(e.Device);
            }
        }

        /// <summary>
        /// ステータス表示を更新する。
        /// </summary>
        public void ItemStatusDisplay(IDevice device)
        {
            // A null device is ignored silently. Every other device must be found in one of the
            // two panes; otherwise an error message box is shown.
            if (device == null)
            {
                return;
            }
            try
            {
                // GetDeviceIndex looks up the row for this device in the main diagram. The range
                // test treats any value outside the item list, -1 included, as not found and falls
                // through to the path pane.
                int index = this.ConfigurationDisplay.GetDeviceIndex(device);
                if (0 <= index && index < this.ConfigurationDisplay.Items.Count)
                {
                    // Status takes precedence over the connection state here. Error picks the key
                    // DeviceKey + "Error", StatusError picks DeviceKey + "STATUSError", and only a
                    // device in neither state gets OFFLINE or ONLINE. These keys match the four
                    // variants that ImageLineupAdd registered for the catalog entry.
                    if (device.Status == DeviceStatusTypes.Error)
                    {
                        string orgimgkey = device.Information.DeviceKey + "Error";
                        // IndexOfKey returns -1 for a key that was never registered, and that -1
                        // is assigned as is, which leaves the row without an image.
                        int imgindex = this.imageList1.Images.IndexOfKey(orgimgkey);
                        this.ConfigurationDisplay.Items[index].ImageIndex = imgindex;
                    }
                    else if (device.Status == DeviceStatusTypes.StatusError)
                    {
                        string orgimgkey = device.Information.DeviceKey + "STATUSError";
                        int imgindex = this.imageList1.Images.IndexOfKey(orgimgkey);
                        this.ConfigurationDisplay.Items[index].ImageIndex = imgindex;
                    }
                    else
                    {
                        if (!device.IsConnected)
                        {
                            string orgimgkey = device.Information.DeviceKey + "OFFLINE";
                            int imgindex = this.imageList1.Images.IndexOfKey(orgimgkey);
                            this.ConfigurationDisplay.Items[index].ImageIndex = imgindex;
                        }
                        else
                        {
                            string orgimgkey = device.Information.DeviceKey + "ONLINE";
                            int imgindex = this.imageList1.Images.IndexOfKey(orgimgkey);
                            this.ConfigurationDisplay.Items[index].ImageIndex = imgindex;
                        }

                    }

                }
                else
                {
                    // In partial mode, communications and gateways on the selected path also
                    // appear in NetworkPassDisplay, so the same icon rules are applied there.
                    index = NetworkPassDisplay.GetDeviceIndex(device);

                    if (0 <= index && index < this.NetworkPassDisplay.Items.Count)
                    {
                        if (device.Status == DeviceStatusTypes.Error)
                        {
                            string orgimgkey = device.Information.DeviceKey + "Error";
                            int imgindex = this.imageList1.Images.IndexOfKey(orgimgkey);
                            this.NetworkPassDisplay.Items[index].ImageIndex = imgindex;
                        }
                        else if (device.Status == DeviceStatusTypes.StatusError)
                        {
                            string orgimgkey = device.Information.DeviceKey + "STATUSError";
                            int imgindex = this.imageList1.Images.IndexOfKey(orgimgkey);
                            this.NetworkPassDisplay.Items[index].ImageIndex = imgindex;
                        }
                        else
                        {
                            if (!device.IsConnected)
                            {
                                string orgimgkey = device.Information.DeviceKey + "OFFLINE";
                                int imgindex = this.imageList1.Images.IndexOfKey(orgimgkey);
                                this.NetworkPassDisplay.Items[index].ImageIndex = imgindex;
                            }
                            else
                            {
                                string orgimgkey = device.Information.DeviceKey + "ONLINE";
                                int imgindex = this.imageList1.Images.IndexOfKey(orgimgkey);
                                this.NetworkPassDisplay.Items[index].ImageIndex = imgindex;
                            }

                        }
                    }
                    else
                    {
                        // Reached when the device is listed in neither pane. The message box takes
                        // the application name from the service provider as its caption.
                        string mes = CommonResources.GetApplicationName(this.ServiceProvider);
                        MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.ErrorConfigurationItemDisplayUpdate,
                            mes, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            catch
            {
                // Any exception during the update, for example from a device whose Information is
                // null, ends in the same message box and is not passed back to the event source.
                string mes = CommonResources.GetApplicationName(this.ServiceProvider);
                MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.ErrorConfigurationItemDisplayUpdate,
                    mes, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Order matters here. The Configuration and DeviceContainerCatalog properties are read
        /// first so that mConfiguration and mDeviceContainerCatalog are filled, because
        /// CatalogDisp, connect and disconnect read those fields directly rather than the
        /// properties.
        /// </summary>
        private void ConfigurationWindow_Load(object sender, EventArgs e)
        {
            IConfiguration config = this.Configuration;
            // Reading the property is what fills mDeviceContainerCatalog, which CatalogDisp
            // dereferences without resolving the service itself.
            IDeviceContainerCatalog cat = this.DeviceContainerCatalog;

            scrllx = 0;
            scrlly = 0;
            // A 100 ms tick, so auto-scroll moves the diagram by at most 50 pixels per axis, ten
            // times a second.
            scrollTimer.Interval = 100;

            // イベントの登録.  
            config.ConfigurationChanged += new EventHandler(Configuration_ConfigurationChanged);
            // The status events are subscribed here and removed in ConfigurationWindow_Disposed.
            // Their handlers marshal to the UI thread themselves.
            config.OnlineStatusChanged += new EventHandler<OnlineStatusChangedEventArgs>(mConfiguration_OnlineStatusChanged);
            config.DeviceStatusChanged += new EventHandler<OnlineStatusChangedEventArgs>(mConfiguration_DeviceStatusChanged);
            this.UIFramework.SelectedObjectChanged += new EventHandler(UIFramework_SelectedObjectChanged);
            // ConfigurationWindow_Disposed undoes every subscription made in this method and
            // closes the transaction domain.
            this.Disposed += new EventHandler(ConfigurationWindow_Disposed);

            // AllowDrop lets toolbox rows be dropped on the panes. AutoArrange off keeps items at
            // the explicit positions passed to AddItem, which all the line coordinates depend on.
            this.NetworkPassDisplay.AllowDrop = true;
            this.ConfigurationDisplay.AllowDrop = true;
            this.NetworkPassDisplay.AutoArrange = false;
            this.ConfigurationDisplay.AutoArrange = false;

            // CatalogDisp must run before any drawing. It rebuilds imageList1 and registers the
            // dummy, host, fallback and status-variant keys that NetworkPassDisp,
            // ConfigurationDisp and GetImageListIndex look up.
            CatalogDisp();                              //ツールボックス表示

            // Setting Checked raises the CheckedChanged handlers wired in InitializeComponent
            // whenever the value actually changes, and those handlers run their own rebuild before
            // the explicit calls below.
            DisplayChangeAll.Checked = true;
            DisplayChangePart.Checked = false;
            ChannelDispFlag.Checked = true;
            // SizeChange reads DisplayChangeAll, so it runs only after the mode has been set.
            SizeChange();

            NetworkPassDisp();                                  //第１アイテム表示
            // A zero basePointX tells ConfigurationDisp to take a fresh anchor from the host row
            // instead of keeping the offset from a previous layout.
            this.ConfigurationDisplay.basePointX = 0;
            this.ConfigurationDisplay.basePointY = 0;
            ConfigurationDisp();                                //第２アイテム表示

            //プロパティ変更通知イベントの登録  
            PropertyEventSet();
        }

        /// <summary>
        /// プロパティ変更通知イベントの取り消し。
        /// </summary>
        private void PropertyEventClear()
        {
            // Walks the same two ItemInfo tables that PropertyEventSet walked, so it has to run
            // before the panes are rebuilt. Once NetworkPassDisp or ConfigurationDisp has replaced
            // the tables, the old devices can no longer be reached for unhooking.
            if (0 < this.NetworkPassDisplay.ItemInfo.Count)
            {
                for (int i = 0; i < this.NetworkPassDisplay.ItemInfo.Count; i++)
                {
                    if (this.NetworkPassDisplay.ItemInfo[i].Device != null)
                    {
                        // A device listed in both panes was subscribed once per listing, and it is
                        // unsubscribed once per listing as well.
                        this.NetworkPassDisplay.ItemInfo[i].Device.PropertyChanged -= new EventHandler<PropertyChangedEventArgs>(Device_PropertyChanged);
                        this.NetworkPassDisplay.ItemInfo[i].Device.ParameterChanged -= new EventHandler<ParameterChangedEventArgs>(Device_ParameterChanged);
                    }
                }
            }
            if (0 < this.ConfigurationDisplay.ItemInfo.Count)
            {
                for (int i = 0; i < this.ConfigurationDisplay.ItemInfo.Count; i++)
                {
                    if (this.ConfigurationDisplay.ItemInfo[i].Device != null)
                    {
                        this.ConfigurationDisplay.ItemInfo[i].Device.PropertyChanged -= new EventHandler<PropertyChangedEventArgs>(Device_PropertyChanged);
                        this.ConfigurationDisplay.ItemInfo[i].Device.ParameterChanged -= new EventHandler<ParameterChangedEventArgs>(Device_ParameterChanged);
                    }
                }
            }
        }

        /// <summary>
        /// プロパティ変更通知イベントの登録。
        /// </summary>
        private void PropertyEventSet()
        {
            // Subscribes every device currently listed in either pane; rows without a device are
            // skipped. Callers invoke it right after the panes have been redrawn, so the
            // subscriptions follow the new ItemInfo tables.
            if (0 < this.NetworkPassDisplay.ItemInfo.Count)
            {
                for (int i = 0; i < this.NetworkPassDisplay.ItemInfo.Count; i++)
                {
                    if (this.NetworkPassDisplay.ItemInfo[i].Device != null)
                    {

                        this.NetworkPassDisplay.ItemInfo[i].Device.PropertyChanged += new EventHandler<PropertyChangedEventArgs>(Device_PropertyChanged);
                        this.NetworkPassDisplay.ItemInfo[i].Device.ParameterChanged += new EventHandler<ParameterChangedEventArgs>(Device_ParameterChanged);
                    }
                }
            }
            if (0 < this.ConfigurationDisplay.ItemInfo.Count)
            {
                for (int i = 0; i < this.ConfigurationDisplay.ItemInfo.Count; i++)
                {
                    if (this.ConfigurationDisplay.ItemInfo[i].Device != null)
                    {

                        this.ConfigurationDisplay.ItemInfo[i].Device.PropertyChanged += new EventHandler<PropertyChangedEventArgs>(Device_PropertyChanged);
                        this.ConfigurationDisplay.ItemInfo[i].Device.ParameterChanged += new EventHandler<ParameterChangedEventArgs>(Device_ParameterChanged);
                    }
                }
            }
        }

        /// <summary>
        /// Reacts only when the changed device is drawn in the main diagram with a ShowingAddress
        /// that no longer equals its SlaveAddress. In that case the whole diagram is redrawn so
        /// that DeviceDisp prints the current address.
        /// </summary>
        private void Device_ParameterChanged(object sender, ParameterChangedEventArgs e)
        {
            // The sender must be an IDevice: its SlaveAddress is read without a null check.
            IDevice device = sender as IDevice;
            string addr = device.SlaveAddress;
            for (int i = 0; i < this.ConfigurationDisplay.ItemInfo.Count; i++)
            {
                if( null != this.ConfigurationDisplay.ItemInfo[i].Device
                    && this.ConfigurationDisplay.ItemInfo[i].Device == sender
                    && this.ConfigurationDisplay.ItemInfo[i].ShowingAddress != addr)
                {
                    ConfigurationDisp();
                }

            }
        }

        /// <summary>
        /// デバイス情報の変更時の処理。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Device_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only DisplayName changes are handled. The row text at the same index is replaced,
            // which requires Items and ItemInfo to stay in the same order, as AddItem keeps them.
            if (e.PropertyName == "DisplayName") //名称を変更された場合
            {
                if (0 < this.NetworkPassDisplay.ItemInfo.Count)
                {
                    for (int i = 0; i < this.NetworkPassDisplay.ItemInfo.Count; i++)
                    {
                        if (null != this.NetworkPassDisplay.ItemInfo[i].Device && this.NetworkPassDisplay.ItemInfo[i].Device == sender)
                        {
                            this.NetworkPassDisplay.Items[i].Text = this.NetworkPassDisplay.ItemInfo[i].Device.DisplayName;
                        }
                    }
                }
                if (0 < this.ConfigurationDisplay.ItemInfo.Count)
                {
                    for (int i = 0; i < this.ConfigurationDisplay.ItemInfo.Count; i++)
                    {
                        if (null != this.ConfigurationDisplay.ItemInfo[i].Device && this.ConfigurationDisplay.ItemInfo[i].Device == sender)
                        {
                            this.ConfigurationDisplay.Items[i].Text = this.ConfigurationDisplay.ItemInfo[i].Device.DisplayName;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// // 構成を監視する。
        ///  設定を監視するのはこのコントロールだけなので、ここでイベント削除。
        /// </summary>
        private void ConfigurationWindow_Disposed(object sender, EventArgs e)
        {
            // コンフィグレーションのイベントを削除
            Configuration.ConfigurationChanged -= new EventHandler(Configuration_ConfigurationChanged);
            // The handlers are removed with new delegate instances. Delegate equality compares
            // target and method, so these match the delegates added in Load.
            Configuration.OnlineStatusChanged -= new EventHandler<OnlineStatusChangedEventArgs>(mConfiguration_OnlineStatusChanged);
            Configuration.DeviceStatusChanged -= new EventHandler<OnlineStatusChangedEventArgs>(mConfiguration_DeviceStatusChanged);
            // IUIFrameworkのイベント削除
            UIFramework.SelectedObjectChanged -= new EventHandler(UIFramework_SelectedObjectChanged);

            // PropertyEventClear and the transaction cleanup share one guard. An exception here is
            // written to the trace and is not rethrown.
            try
            {
                //プロパティ変更通知イベントの取り消し  
                PropertyEventClear();
                
                // トランザクションは後始末しておかないとオブジェクトストアが壊れる可能性あり。
                if (this.mTransactionDomain != null)
                {
                    // The domain is closed first. The store's current domain is cleared only while
                    // it is still this editor's domain, so a domain that another editor has made
                    // current is left in place.
                    this.mTransactionDomain.Close();
                    IObjectStore store = this.ObjectStore;
                    if (store != null && store.CurrentTransactionDomain == this.mTransactionDomain)
                    {
                        // エディタのTransactionDomainが有効になっている場合は、ObjectStoreのTransactionDomainを無効にしておく。
                        store.CurrentTransactionDomain = null;
                    }
                    // With the field set to null, a later read of TransactionDomain creates a new
                    // domain instead of returning the closed one.
                    this.mTransactionDomain = null;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
            }
        }

        #region 制御用プロパティ

        #region IToolboxCategoryProvider

        /// <summary>
        /// ツールボックスに表示する、カテゴリのリストを取得します。
        /// </summary>
        public IList<CategoryItem> Categories
        {
            // Null until CatalogDisp has run during Load.
            get { return mCategories; }
        }

        #endregion

        // ヘッダーコントロール（if）
        public Control HeaderControl
        {
            // No header control is supplied to the toolbox.
            get { return null; }
        }

        // フッターコントロール（if）
        public Control FooterControl
        {
            // No footer control is supplied to the toolbox.
            get { return null; }
        }

        // 初期表示カテゴリのインデックス（if）
        public int InitialCategoryIndex
        {
            // The communications list in slot 0 is the category shown first.
            get { return 0; }
        }

        // カテゴリのコントロール取得（if）
        public Control GetCategoryControl(int index)
        {
            // Maps a category index to its toolbox list view. Any index outside 0 to 2 gives null,
            // and so does a slot that CatalogDisp has not filled yet.
            switch (index)
            {
                case 0:
                    return mToolStrip[0];
                case 1:
                    return mToolStrip[1];
                case 2:
                    return mToolStrip[2];
                default:
                    return null;
            }
        }

        #region ITransactionProvider

        /// <summary>
        /// このコントロールで使われるトランザクションドメインを取得します。
        /// </summary>
        public ITransactionDomain TransactionDomain
        {
            get
            {
                // Created on first use and then cached for the lifetime of the control. It stays
                // null while no object store service can be found, and callers that run commands
                // then receive null.
                if (mTransactionDomain == null)
                {
                    IObjectStore store = this.ObjectStore;
                    if (store != null)
                    {
                        mTransactionDomain = store.CreateTransactionDomain();
                    }
                }
                return mTransactionDomain;
            }
        }

        #endregion

        /// <summary>
        /// エディターのウィンドウを取得／設定します。
        /// </summary>
        /// <remarks>
        /// VCBFormsから呼ばれます。
        /// </remarks>
        public IEditorFrame EditorFrame
        {
            get { return mEditorFrame; }
            // Assigning the frame also sets its caption and clears its icon. The same frame serves
            // as the service provider for every lazily resolved service below.
            set { mEditorFrame = value; UpdateFrameTitle(); }
        }

        /// <summary>
        /// サービスプロバイダーを取得します。
        /// </summary>
        public IServiceProvider ServiceProvider
        {
            // The editor frame is the service provider, so every service property returns null
            // until EditorFrame has been set.
            get { return mEditorFrame; }
        }

        /// <summary>
        /// UI フレームワーク。
        /// </summary>
        protected IUIFramework UIFramework
        {
            get 
            {
                // Resolved once and cached. A read made while the frame is still null leaves the
                // field null, so the lookup is tried again on the next read; the other service
                // properties below follow the same pattern.
                IServiceProvider serviceProvider = this.ServiceProvider;
                if (mUIFramework == null && serviceProvider != null)
                {
                    mUIFramework = (IUIFramework)serviceProvider.GetService(typeof(IUIFramework));
                }
                return mUIFramework;
            }
        }

        /// <summary>
        /// オブジェクトストア。
        /// </summary>
        protected IObjectStore ObjectStore
        {
            get 
            {
                IServiceProvider serviceProvider = this.ServiceProvider;
                if (mObjectStore == null && serviceProvider != null)
                {
                    mObjectStore = (IObjectStore)serviceProvider.GetService(typeof(IObjectStore));
                }
                return mObjectStore;
            }
        }

        /// <summary>
        /// コンフィグレーション。
        /// </summary>
        protected IConfiguration Configuration
        {
            get 
            {
                IServiceProvider serviceProvider = this.ServiceProvider;
                if (mConfiguration == null && serviceProvider != null)
                {
                    // Load reads this property first. That fills mConfiguration, which connect and
                    // disconnect use directly.
                    mConfiguration = (IConfiguration)serviceProvider.GetService(typeof(IConfiguration));
                }
                return mConfiguration;
            }
        }

        /// <summary>
        /// モニタマネージャ。
        /// </summary>
        protected IMonitorManager MonitorManager
        {
            get
            {
                IServiceProvider serviceProvider = this.ServiceProvider;
                if (mMonitorManager == null && serviceProvider != null)
                {
                    mMonitorManager = (IMonitorManager)serviceProvider.GetService(typeof(IMonitorManager));
                }
                return mMonitorManager;
            }
        }

        /// <summary>
        /// デバイスコンテナカタログ。
        /// </summary>
        protected IDeviceContainerCatalog DeviceContainerCatalog
        {
            get 
            {
                IServiceProvider serviceProvider = this.ServiceProvider;
                if (mDeviceContainerCatalog == null && serviceProvider != null)
                {
                    // Filled by Load before CatalogDisp, which reads the field rather than this
                    // property.
                    mDeviceContainerCatalog = (IDeviceContainerCatalog)serviceProvider.GetService(typeof(IDeviceContainerCatalog));
                }
                return mDeviceContainerCatalog;
            }
        }

        /// <summary>
        /// デバイスコンテナコンフィグレーション。
        /// </summary>
        protected IDeviceContainerConfiguration DeviceContainerConfiguration
        {
            get
            {
                IServiceProvider serviceProvider = this.ServiceProvider;
                if (mDeviceContainerConfiguration == null && serviceProvider != null)
                {
                    // Needed by functionExecute, which throws InvalidOperationException when this
                    // service cannot be found.
                    mDeviceContainerConfiguration = (IDeviceContainerConfiguration)serviceProvider.GetService(typeof(IDeviceContainerConfiguration));
                }
                return mDeviceContainerConfiguration;
            }
        }

        #endregion

        #region イベント通知処理

        #region IEditorControl

        // カテゴリリスト変更イベントの取得・設定（if）
        public event EventHandler CategoriesChanged;

        // イベント通知メソッド
        protected void OnCategoriesChanged()
        {
            // The delegate is copied to a local first, so a handler removed between the null test
            // and the call cannot cause a call on null.
            EventHandler handler = this.CategoriesChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        #endregion

        /// <summary>
        /// コンフィグレーションの変更時の処理。
        /// </summary>
        /// <remarks>
        /// コンフィグレーションに登録されているデバイス一覧を表示します。
        /// </remarks>
        public void Configuration_ConfigurationChanged(object sender, EventArgs e)
        {
            // Full rebuild after any configuration change: unhook the old devices, make sure the
            // selection still exists, redraw both panes, then hook the new devices. basePointX is
            // not reset here, so the diagram keeps its anchor offset instead of re-anchoring.
            try
            {
                // An event that arrives after disposal is ignored, so nothing is rebuilt on a
                // disposed control.
                if( this.IsDisposed )
                {
                    // 既に後始末済みなら何もしない。
                    // （ＯＳスレッドからの呼び出しがなぜか後始末の後から来たりする）
                }
                else
                {
                    //プロパティ変更通知イベントの取り消し  
                    PropertyEventClear();

                    //選択デバイスの確認
                    CheckSelectItem();

                    // CheckSelectItem has already run at this point, so in partial mode the path
                    // and the diagram are built around a device that still exists, or around no
                    // device.
                    NetworkPassDisp();                                  //第１アイテム表示
                    ConfigurationDisp();                                //第２アイテム表示

                    //プロパティ変更通知イベントの登録  
                    PropertyEventSet();
                }
            }
            catch (Exception ex)
            {
                // Failures are traced and shown in a message box with the exception text. The
                // event source does not receive the exception.
                Tracing.TraceEventError(0, ex.Message);
                string mes = CommonResources.GetApplicationName(this.ServiceProvider);
                MessageBox.Show(ex.Message, mes,  MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Keeps selectDevice while it is still in AllDevices. Otherwise it climbs two levels, from
        /// device to its channel to the channel's device, and checks again, recursing until a
        /// surviving ancestor is found or a parent is missing. For example, a deleted device on a
        /// gateway's channel becomes that gateway if the gateway is still configured. A null or
        /// empty device list clears the selection.
        /// </summary>
        protected void CheckSelectItem()
        {
            IList<IDevice> devs = Configuration.AllDevices;
            if (selectDevice != null && devs != null && 0 < devs.Count)
            {
                for (int i = 0; i < devs.Count; i++)
                {
                    if (devs[i] == selectDevice)
                    {
                        return;
                    }
                }

                if (this.selectDevice.Parent != null && this.selectDevice.Parent.Parent != null)
                {
                    this.selectDevice = this.selectDevice.Parent.Parent;
                    CheckSelectItem();
                    return;
                }
                // No surviving ancestor was found: both the device and its row index are cleared.
                selectDeviceIndex = -1;
                this.selectDevice = null;
            }
            else
            {
                selectDeviceIndex = -1;
                this.selectDevice = null;
            }
        }


        #endregion

        #region コントロールイベント

        /// <summary>
        /// 全て表示選択
        /// </summary>
        private void DisplayChangeAll_CheckedChanged(object sender, EventArgs e)
        {
            // CheckedChanged fires for the button that turns off as well as for the one that turns
            // on. Only the newly checked button rebuilds, so one mode switch causes one rebuild.
            RadioButton rad = sender as RadioButton;
            if (rad == null || !rad.Checked)
            {
                return;
            }

            // プロパティ変更通知イベントの取り消し  
            PropertyEventClear();

            // SizeChange runs before drawing, because the pane sizes and the diagram's top edge
            // depend on the new mode.
            SizeChange();

            NetworkPassDisp();                                  // 第１アイテム表示
            // Resetting the anchor makes ConfigurationDisp measure it again from row 0 of the new
            // layout.
            this.ConfigurationDisplay.basePointX = 0;
            this.ConfigurationDisplay.basePointY = 0;
            ConfigurationDisp();                                // 第２アイテム表示

            //プロパティ変更通知イベントの登録  
            PropertyEventSet();

            // Switching modes drops the selection in both panes and publishes null as the
            // framework's selected object. Deselecting rows raises ItemSelectionChanged, which for
            // the main pane also sets selectDeviceIndex to -1.
            selectDevice = null;
            foreach (ListViewItem item in this.ConfigurationDisplay.Items)
            {
                item.Selected = false;
            }
            foreach (ListViewItem item in this.NetworkPassDisplay.Items)
            {
                item.Selected = false;
            }
            IUIFramework frame = UIFramework;
            if (null != frame){frame.SelectedObject = selectDevice;}
        }

        /// <summary>
        /// 部分表示選択
        /// </summary>
        private void DisplayChangePart_CheckedChanged(object sender, EventArgs e)
        {
            // Same sequence as DisplayChangeAll_CheckedChanged. NetworkPassDisp and
            // ConfigurationDisp read DisplayChangeAll.Checked to choose the partial layout.
            // Because selectDevice is cleared only after drawing, the partial layout is built
            // around the device that was selected before the switch.
            RadioButton rad = sender as RadioButton;
            if (rad == null || !rad.Checked)
            {
                return;
            }

            // プロパティ変更通知イベントの取り消し  
            PropertyEventClear();

            SizeChange();

            NetworkPassDisp();                                  // 第１アイテム表示
            this.ConfigurationDisplay.basePointX = 0;
            this.ConfigurationDisplay.basePointY = 0;
            ConfigurationDisp();                                // 第２アイテム表示

            //プロパティ変更通知イベントの登録  
            PropertyEventSet();

            selectDevice = null;
            foreach (ListViewItem item in this.ConfigurationDisplay.Items)
            {
                item.Selected = false;
            }
            foreach (ListViewItem item in this.NetworkPassDisplay.Items)
            {
                item.Selected = false;
            }
            IUIFramework frame = UIFramework;
            
            if (null != frame) { frame.SelectedObject = selectDevice; }
        }

        /// <summary>
        /// 階層情報表示選択
        /// </summary>
        private void ChannelDispFlag_CheckedChanged(object sender, EventArgs e)
        {
            // プロパティ変更通知イベントの取り消し  
            PropertyEventClear();

            // Toggling the label option only redraws. The anchor is not reset and the selection is
            // kept, because the flag gates only the text labels, not any position.
            NetworkPassDisp();                                  // 第１アイテム表示
            ConfigurationDisp();                                // 第２アイテム表示

            //プロパティ変更通知イベントの登録  
            PropertyEventSet();
        }

        #endregion

        /// <summary>
        /// エディターフレームのタイトルを更新します。
        /// </summary>
        private void UpdateFrameTitle()
        {
            // Does nothing until a frame is assigned; the EditorFrame setter calls it on every
            // assignment.
            if (mEditorFrame == null) { return; }
            mEditorFrame.Caption = Draviria.IntegrationUI.Properties.Strings.ConfigurationEditorCaption;
            mEditorFrame.Icon = null;
        }

        /// <summary>
        /// 第１アイテム表示。
        /// </summary>
        public void NetworkPassDisp()
        {
            // In full mode the path pane is only emptied and hidden. In partial mode it shows the
            // host followed by the chain of communication and gateway ancestors that leads to
            // selectDevice, left to right, one item every 100 pixels at y 16.
            if (DisplayChangeAll.Checked)
            {
                this.NetworkPassDisplay.Visible = false;
                // Clear, LinePrintClear, StringPrintClear and ItemClear together reset the items,
                // the drawn lines, the labels and the ItemInfo table. ItemInfo must be emptied
                // along with the items, because every lookup pairs Items[i] with ItemInfo[i].
                this.NetworkPassDisplay.Clear();
                this.NetworkPassDisplay.LinePrintClear();
                this.NetworkPassDisplay.StringPrintClear();

                this.NetworkPassDisplay.ItemClear();
            }
            else
            {
                this.NetworkPassDisplay.Visible = false;
                this.NetworkPassDisplay.Clear();
                this.NetworkPassDisplay.LinePrintClear();
                this.NetworkPassDisplay.StringPrintClear();

                this.NetworkPassDisplay.ItemClear();

                // The host row uses the "host" key registered by CatalogDisp and carries
                // Configuration.Communications as its payload instead of a single device.
                int index = (int)this.imageList1.Images.IndexOfKey("host");
                NetworkPassDisplay.AddItem(Draviria.IntegrationUI.Properties.Strings.HostName, Draviria.Integration.DeviceTypes.Host, index, 0, 0, Configuration.Communications);
                NetworkPassDisplay.Visible = true;
                // The host row's resulting bounds become this pane's anchor, and its Position.X is
                // where the path starts.
                this.NetworkPassDisplay.basePointX = this.NetworkPassDisplay.Items[0].Bounds.Left;
                this.NetworkPassDisplay.basePointY = this.NetworkPassDisplay.Items[0].Bounds.Top;

                int beforeitempoint;
                int x = NetworkPassDisplay.Items[0].Position.X;
                // Every path item sits at y 16, so the connecting lines run at y 32.
                int y = 16;

                List<IDevice> disps = new List<IDevice>();
                // Collects the selected device itself when it is a communication or gateway, then
                // walks upward through Parent (a channel) and that channel's Parent (a device),
                // keeping only communications and gateways; plain devices along the way are
                // skipped. The walk ends at a device that has no parent channel.
                if (this.selectDevice != null)
                {
                    IChannel ch = this.selectDevice.Parent;
                    disps.Clear();
                    if (this.selectDevice.Information.DeviceType == DeviceTypes.Communication || this.selectDevice.Information.DeviceType == DeviceTypes.Gateway)
                    {
                        disps.Add(this.selectDevice);
                    }
                    while (ch != null)
                    {
                        IDevice parent = ch.Parent;
                        if (parent == null)
                        {
                            break;
                        }
                        ch = parent.Parent;
                        if (parent.Information.DeviceType == DeviceTypes.Communication || parent.Information.DeviceType == DeviceTypes.Gateway)
                        {
                            disps.Add(parent);
                        }
                    }

                }
                if (0 < disps.Count)
                {
                    // The list is walked backwards, so the topmost ancestor is placed first.
                    // Example with the host at X 0: a communication goes to X 100 with a line from
                    // 36 to 100, and a gateway below it goes to X 200 with a line from 136 to 200,
                    // both at y 32.
                    for (int i = disps.Count - 1; 0 <= i; i--)
                    {
                        beforeitempoint = x;
                        x = x + 100;

                        index = this.GetImageListIndex(disps[i]);
                        NetworkPassDisplay.AddItem(disps[i].DisplayName, Draviria.Integration.DeviceTypes.Communication, index, x, y, disps[i]);
                        // The line starts 36 pixels (32 + 4) to the right of the previous item's x
                        // and ends at the new item's x.
                        NetworkPassDisplay.LinePrint(beforeitempoint + 32 + 4, y + 16, x, y + 16);
                        if (this.ChannelDispFlag.Checked)
                        {
                            if (disps[i].Parent != null)
                            {
                                // With labels on, the name of the channel that the device belongs
                                // to is printed 12 pixels above the item and 21 pixels to the
                                // right of its x.
                                NetworkPassDisplay.StringPrint(disps[i].Parent.DisplayName, x + 20 + 1, y - 12);
                            }
                        }

                    }
                }
            }
        }

        /// <summary>
        /// 第２アイテム表示。
        /// </summary>
        public void ConfigurationDisp()
        {
            // Redraws the main diagram from scratch. Row 0 is the host in full mode, or an
            // empty-text "dummy" placeholder in partial mode, and row 1 is a placeholder at x 420.
            // Real devices start at row 2, which is why right-click hit-testing, hover handling
            // and the delete command skip the first two rows.
            int d;
            int index;
            int x;
            int y;
            int itempoint;
            Point tmpp;
            Point beforeitempoint;

            // Full mode: the host, then every communication in a vertical column, each with the
            // devices of its channels laid out to the right by DeviceDisp.
            if (DisplayChangeAll.Checked)
            {
                this.ConfigurationDisplay.Visible = false;
                this.ConfigurationDisplay.Clear();
                this.ConfigurationDisplay.LinePrintClear();
                this.ConfigurationDisplay.StringPrintClear();

                this.ConfigurationDisplay.ItemClear();

                index = (int)this.imageList1.Images.IndexOfKey("host");
                this.ConfigurationDisplay.AddItem(Draviria.IntegrationUI.Properties.Strings.HostName, Draviria.Integration.DeviceTypes.Host, index, 0, 0, Configuration.Communications);
                this.ConfigurationDisplay.Visible = true;

                // basePointX is zero on the first draw and whenever a caller resets it; in that
                // case the host's current bounds become the anchor and no offset is applied.
                // Otherwise itempoint is the distance between the stored anchor and the host's new
                // left edge. That offset is added to every x passed to AddItem, while the line
                // coordinates are computed from the anchor without it.
                if (ConfigurationDisplay.basePointX == 0)
                {
                    this.ConfigurationDisplay.basePointX = this.ConfigurationDisplay.Items[0].Bounds.Left;
                    this.ConfigurationDisplay.basePointY = this.ConfigurationDisplay.Items[0].Bounds.Top;
                    itempoint = 0;
                }
                else
                {
                    itempoint = this.ConfigurationDisplay.basePointX - this.ConfigurationDisplay.Items[0].Bounds.Left;
                }

                // x lies 16 pixels to the left of the host row's horizontal centre, and the
                // vertical trunk is drawn at x + 16. Example: a host row 80 pixels wide at anchor
                // 0 gives x = 24, with the trunk at 40.
                x = this.ConfigurationDisplay.basePointX + this.ConfigurationDisplay.Items[0].Bounds.Width / 2 - 16;

                index = (int)this.imageList1.Images.IndexOfKey("dummy");
                // Row 1 is an empty placeholder at x 420. DeviceDisp moves it further right when a
                // device row grows past it.
                this.ConfigurationDisplay.AddItem("", Draviria.Integration.DeviceTypes.None, index, 420, 0, (IList<IDevice>)null);

                beforeitempoint = new Point();
                tmpp = new Point();
                y = 10;
                beforeitempoint.X = x;
                beforeitempoint.Y = y;
                // Rows are positioned from beforeitempoint, the last point used. Starting from y
                // 10, the first communication lands at y 70. A communication without devices adds
                // 80, so the next one lands at 150. After a communication with devices, the next
                // one goes 60 below the point that DeviceDisp returned for the last channel.
                if (0 < Configuration.Communications.Count)
                {
                    for (int i = 0; i < Configuration.Communications.Count; i++)
                    {
                        y = beforeitempoint.Y + 60;
                        index = this.GetImageListIndex(Configuration.Communications[i], true);
                        // The communication icon sits 50 pixels to the right of the trunk column
                        // and is joined to the trunk by a short line at y + 16.
                        this.ConfigurationDisplay.AddItem(Configuration.Communications[i].DisplayName, Draviria.Integration.DeviceTypes.Communication, index, x + 50 + itempoint, y, Configuration.Communications[i]);
                        this.ConfigurationDisplay.LinePrint(x + 16, y + 16, x + 50, y + 16);
                        if (this.ChannelDispFlag.Checked)
                        {
                            if (Configuration.Communications[i].Parent != null)
                            {
                                // The label printed beside a communication is the display name of
                                // its parent, when it has one.
                                this.ConfigurationDisplay.StringPrint(Configuration.Communications[i].Parent.DisplayName, x + 20 + 1, y - 10);
                            }
                        }

                        if (Configuration.Communications[i].Channels != null && 0 < Configuration.Communications[i].Channels.Count)
                        {
                            // Channel rows start at x + 150. The first channel with devices shares
                            // the communication's row and is joined from the communication icon.
                            // Each later channel starts 60 below where the previous channel ended
                            // and is joined from a vertical bus at x + 132. Channels without
                            // devices are skipped entirely.
                            tmpp.X = x + 150;
                            bool commchkf = false;
                            for (d = 0; d < Configuration.Communications[i].Channels.Count; d++)
                            {
                                if (Configuration.Communications[i].Channels[d].Devices != null
                                    && Configuration.Communications[i].Channels[d].Devices.Count != 0)
                                {
                                    if (commchkf == false)
                                    {
                                        tmpp.Y = y;
                                        this.ConfigurationDisplay.LinePrint(x + 50 + 36, tmpp.Y + 16, x + 150 + 32, tmpp.Y + 16);
                                    }
                                    else
                                    {
                                        tmpp.Y = beforeitempoint.Y + 60;
                                        this.ConfigurationDisplay.LinePrint(x + 100 + 32, tmpp.Y + 16, x + 150 + 32, tmpp.Y + 16);
                                    }
                                    if (this.ChannelDispFlag.Checked)
                                    {
                                        this.ConfigurationDisplay.StringPrint(Configuration.Communications[i].Channels[d].DisplayName, x + 110 + 32, tmpp.Y + 20);
                                    }
                                    commchkf = true;
                                    // DeviceDisp draws the channel's devices and any nested
                                    // gateways and returns the y of the bottom row it used. That y
                                    // positions the next channel or the next communication.
                                    beforeitempoint = DeviceDisp(Configuration.Communications[i].Channels[d].Devices, tmpp, 0, itempoint);
                                }
                            }
                            if (commchkf)
                            {
                                // The bus joins the communication's row to the last channel row.
                                // It is drawn only when at least one channel had devices.
                                this.ConfigurationDisplay.LinePrint(x + 100 + 32, y + 16, x + 100 + 32, tmpp.Y + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                            }
                            else
                            {
                                // No channel had devices, so the next communication lands 80
                                // pixels below this one.
                                beforeitempoint.Y = beforeitempoint.Y + 80;
                            }
                        }
                        else
                        {
                            beforeitempoint.Y = beforeitempoint.Y + 80;
                        }
                    }
                    // The trunk runs from just below the host, at y 60, down to the middle of the
                    // last communication's icon.
                    ConfigurationDisplay.LinePrint(x + 16, 10 + 50, x + 16, y + 16);
                }
            }
            else
            {
                // Partial mode. There is no host; row 0 is a placeholder that re-anchors the
                // diagram on every redraw, so the offset is always 0. The diagram shows either the
                // channels of the selected communication or gateway or, when there is no usable
                // selection, every communication as in full mode, starting at y 10.
                Point sp = new Point();

                beforeitempoint = new Point();
                this.ConfigurationDisplay.Visible = false;
                this.ConfigurationDisplay.Clear();
                this.ConfigurationDisplay.LinePrintClear();
                this.ConfigurationDisplay.StringPrintClear();

                this.ConfigurationDisplay.ItemClear();
                index = (int)this.imageList1.Images.IndexOfKey("dummy");
                this.ConfigurationDisplay.Visible = true;
                this.ConfigurationDisplay.AddItem("", Draviria.Integration.DeviceTypes.None, index, 0, 0, (IList<IDevice>)null);
                this.ConfigurationDisplay.basePointX = this.ConfigurationDisplay.Items[0].Bounds.Left;
                this.ConfigurationDisplay.basePointY = this.ConfigurationDisplay.Items[0].Bounds.Top;
                x = this.ConfigurationDisplay.basePointX + this.ConfigurationDisplay.Items[0].Bounds.Width / 2 - 16;
                itempoint = 0;

                index = (int)this.imageList1.Images.IndexOfKey("dummy");
                this.ConfigurationDisplay.AddItem("", Draviria.Integration.DeviceTypes.None, index, 420, 0, (IList<IDevice>)null);

                y = 10;
                beforeitempoint.X = x;
                beforeitempoint.Y = y;
                IDevice ti;
                // ti is the device whose channels are shown: the selection itself when it is a
                // communication or gateway, otherwise the owner of the selection's channel. No
                // selection, or a selected device without a Parent, leads to the overview of all
                // communications.
                if (this.selectDevice != null)
                {
                    if (this.selectDevice.Information.DeviceType == DeviceTypes.Communication || this.selectDevice.Information.DeviceType == DeviceTypes.Gateway)
                    {
                        ti = this.selectDevice;
                    }
                    else if (this.selectDevice.Parent != null)
                    {
                        ti = this.selectDevice.Parent.Parent;
                    }
                    else
                    {
                        ti = null;
                    }
                }
                else
                {
                    ti = null;
                }
                if (ti != null)
                {
                    // ti's channels are drawn from row y 10 with the same first-channel and
                    // later-channel connector rules as in full mode. Here the channel labels go at
                    // x + 26, and each channel row also gets a line back to the trunk at x + 16.
                    if (ti.Channels != null && 0 < ti.Channels.Count)
                    {
                        sp.X = x + 35;
                        sp.Y = y;
                        beforeitempoint.X = x;
                        beforeitempoint.Y = y;
                        bool commchkf = false;
                        for (d = 0; d < ti.Channels.Count; d++)
                        {
                            if (ti.Channels[d].Devices != null && 0 < ti.Channels[d].Devices.Count)
                            {
                                if (commchkf == false)
                                {
                                    sp.Y = y;
                                    this.ConfigurationDisplay.LinePrint(x + 50 + 32, sp.Y + 16, x + 150 + 32, sp.Y + 16);
                                }
                                else
                                {
                                    sp.Y = beforeitempoint.Y + 60;
                                    this.ConfigurationDisplay.LinePrint(x + 100 + 32, sp.Y + 16, x + 150 + 32, sp.Y + 16);
                                }
                                if (this.ChannelDispFlag.Checked)
                                {
                                    this.ConfigurationDisplay.StringPrint(ti.Channels[d].DisplayName, x + 10 + 16, sp.Y + 20);
                                }
                                commchkf = true;
                                this.ConfigurationDisplay.LinePrint(x + 16, sp.Y + 16, sp.X + 32, sp.Y + 16);
                                // In this branch each channel's devices start at sp, whose X is x
                                // + 35.
                                beforeitempoint = DeviceDisp(ti.Channels[d].Devices, sp, 0, itempoint);
                            }

                        }
                        if (commchkf)
                        {
                            // The trunk runs from the top of the pane down to the last channel
                            // row.
                            this.ConfigurationDisplay.LinePrint(x + 16, 0, x + 16, sp.Y + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                        }
                        else
                        {
                            beforeitempoint.Y = beforeitempoint.Y + 60;
                        }
                    }
                }
                else
                {
                    //通信線表示
                    y = y - 60;
                    // y was lowered by 60, so the first communication, which is placed 60 below
                    // beforeitempoint, lands at y 10 instead of 70, since there is no host row
                    // above it.
                    beforeitempoint.X = x;
                    beforeitempoint.Y = y;
                    if (0 < Configuration.Communications.Count)
                    {
                        for (int i = 0; i < Configuration.Communications.Count; i++)
                        {
                            y = beforeitempoint.Y + 60;
                            index = this.GetImageListIndex(Configuration.Communications[i], true);
                            this.ConfigurationDisplay.AddItem(Configuration.Communications[i].DisplayName, Draviria.Integration.DeviceTypes.Communication, index, x + 50 + itempoint, y, Configuration.Communications[i]);
                            this.ConfigurationDisplay.LinePrint(x + 16, y + 16, x + 50, y + 16);
                            if (this.ChannelDispFlag.Checked)
                            {
                                if (Configuration.Communications[i].Parent != null)
                                {
                                    this.ConfigurationDisplay.StringPrint(Configuration.Communications[i].Parent.DisplayName, x + 20 + 1, y - 10);
                                }
                            }

                            if (Configuration.Communications[i].Channels != null && 0 < Configuration.Communications[i].Channels.Count)
                            {
                                sp.X = x + 150;
                                bool commchkf = false;
                                for (d = 0; d < Configuration.Communications[i].Channels.Count; d++)
                                {
                                    if (Configuration.Communications[i].Channels[d].Devices != null && Configuration.Communications[i].Channels[d].Devices.Count != 0)
                                    {
                                        if (commchkf == false)
                                        {
                                            sp.Y = y;
                                            this.ConfigurationDisplay.LinePrint(x + 50 + 36, sp.Y + 16, x + 150 + 32, sp.Y + 16);
                                        }
                                        else
                                        {
                                            sp.Y = beforeitempoint.Y + 60;
                                            this.ConfigurationDisplay.LinePrint(x + 100 + 32, sp.Y + 16, x + 150 + 32, sp.Y + 16);
                                        }
                                        if (this.ChannelDispFlag.Checked)
                                        {
                                            this.ConfigurationDisplay.StringPrint(Configuration.Communications[i].Channels[d].DisplayName, x + 110 + 32, sp.Y + 20);
                                        }
                                        commchkf = true;
                                        beforeitempoint = DeviceDisp(Configuration.Communications[i].Channels[d].Devices, sp, 0, itempoint);
                                    }
                                }
                                if (commchkf)
                                {
                                    this.ConfigurationDisplay.LinePrint(x + 100 + 32, y + 16, x + 100 + 32, sp.Y + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                                }
                                else
                                {
                                    // In this overview, a communication without devices moves the
                                    // next one down by 60 rather than the 80 used in full mode.
                                    beforeitempoint.Y = beforeitempoint.Y + 60;
                                }
                            }
                            else
                            {
                                beforeitempoint.Y = beforeitempoint.Y + 60;
                            }
                        }
                        // The trunk starts at y 0 because partial mode has no host row above it.
                        this.ConfigurationDisplay.LinePrint(x + 16, 0, x + 16, y + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                    }
                }
                
            }
        }

        /// <summary>
        /// デバイスの種別を返す。
        /// </summary>
        /// <param name="devInfo"></param>
        /// <returns></returns>
        public static DeviceTypes GetDeviceType(IDeviceInformation devInfo)
        {
            // Normalises a device type for layout. Communication, Device and Gateway pass through
            // unchanged; a null information object or any other type becomes None, which
            // DeviceDisp lays out like a plain device.
            DeviceTypes retDevType = DeviceTypes.None;

            if (devInfo == null)
            {
                retDevType = DeviceTypes.None;
            }
            else
            {
                switch (devInfo.DeviceType)
                {
                    case DeviceTypes.Communication:
                    case DeviceTypes.Device:
                    case DeviceTypes.Gateway:
                        retDevType = devInfo.DeviceType;
                        break;
                    default:
                        retDevType = DeviceTypes.None;
                        break;
                }
            }
            return retDevType;

        }

        /// <summary>
        /// デバイスの種別イメージを返す。
        /// </summary>
        public int GetImageListIndex(IDevice device)
        {
            // Uses the "noneDevice" fallback image when no status image exists for the device.
            return GetImageListIndex(device, false);
        }

        /// <summary>
        /// デバイスの種別イメージを返す。
        /// </summary>
        public int GetImageListIndex(IDevice device, bool communicationFlag)
        {
            string chk;
            int index = -1;

            // Connection state is checked before status here. A disconnected device gets the
            // OFFLINE variant even when its status is Error, while ItemStatusDisplay checks Error
            // and StatusError first. As a result, a full redraw and a later status update can
            // choose different images for the same device.
            if (!device.IsConnected)
            {
                chk = device.Information.DeviceKey + "OFFLINE";
                index = (int)this.imageList1.Images.IndexOfKey(chk);
            }
            else if (device.Status == DeviceStatusTypes.Error)
            {
                chk = device.Information.DeviceKey + "Error";
                index = (int)this.imageList1.Images.IndexOfKey(chk);
            }
            else
            {
                if (device.Status == DeviceStatusTypes.StatusError)
                {
                    chk = device.Information.DeviceKey + "STATUSError";
                }
                else
                {
                    chk = device.Information.DeviceKey + "ONLINE";
                }

                index = (int)this.imageList1.Images.IndexOfKey(chk);
            }

            // When the key is not registered, IndexOfKey gives -1 and a fallback image is used
            // instead: "noneCommunication" when the caller sets communicationFlag, "noneDevice"
            // otherwise.
            if (index < 0 || index > this.imageList1.Images.Count)
            {
                if (communicationFlag)
                {
                    index = (int)this.imageList1.Images.IndexOfKey("noneCommunication");
                }
                else
                {
                    index = (int)this.imageList1.Images.IndexOfKey("noneDevice");
                }
            }
            return index;
        }

        /// <summary>
        /// デバイスを表示する。
        /// </summary>
        public Point DeviceDisp(IList<IDevice> devices, Point pnt, int startFlag, int itemOffsetX)
        {
            // Recursive layout of one channel's devices, starting at pnt. Plain devices (type
            // Device or None) are placed in serpentine rows of five, 100 pixels apart, hanging
            // from a line at pnt.Y + 16. Gateways are then stacked at pnt.X + 108 below those
            // rows, and each gateway's channels are laid out by a recursive call. startFlag
            // selects the entry geometry: 0 for a first channel, 2 for a later channel, 1 for an
            // entry 16 pixels to the left of pnt.
            int cw = 100;       //背景表示描画用デバイス間仮想幅
            int ch = 100;       //背景表示描画用デバイス間仮想高さ

            Point bkDevicePnt = new Point();
            Point bkDevicePnt2 = new Point();
            Point retPnt = new Point();

            DeviceTypes devtype;
            int index;
            int tx;
            int ty;
            int x2;
            int y2;
            int x4;

            //背景表示描画用デバイス番号
            bool yokonichasenflag = false;

            retPnt.X = pnt.X;
            retPnt.Y = pnt.Y;

            // An empty list returns pnt unchanged. The list itself must not be null; every caller
            // checks that before calling.
            if (0 < devices.Count)
            {
                bool deverr = false;
                // x2 and y2 track where the current row's line starts; tx and ty track the last
                // placed item. Example for startFlag 0 at pnt (P, Y): the line starts at P, and
                // the first device goes to (P + 160, Y + 36), because it adds cw + 50 to tx = P +
                // 10.
                if (startFlag == 1)
                {
                    x2 = pnt.X - 16;
                    y2 = pnt.Y;
                    tx = pnt.X + 10 - 16;
                    ty = pnt.Y + 36;
                }
                else if (startFlag == 2)
                {
                    x2 = pnt.X + 32;
                    y2 = pnt.Y;
                    tx = pnt.X + 10;
                    ty = pnt.Y + 36;
                }
                else
                {
                    x2 = pnt.X;
                    y2 = pnt.Y;
                    tx = pnt.X + 10;
                    ty = pnt.Y + 36;
                }
                x4 = 0;
                deverr = false;

                bool usefiled = false;
                for (int j = 0; j < devices.Count; j++)
                {
                    devtype = GetDeviceType(devices[j].Information);

                    if (devtype == DeviceTypes.Device || devtype == DeviceTypes.None)
                    {
                        deverr = true;

                        // x4 counts the plain devices placed so far. Device 1 jumps 150 pixels.
                        // Devices 6, 11, 16 and so on start a new row 100 pixels lower. Every
                        // other device steps 100 pixels in the current row's direction.
                        x4++;
                        if (x4 == 1)
                        {
                            tx = tx + cw + 50;
                        }
                        else if ((x4 - 1) / 5 * 5 == x4 - 1)
                        {
                            // Rows alternate direction: the flag is false while a row grows to the
                            // right and true while it grows to the left. Wrapping from a
                            // right-going row draws the row line out to tx + cw and drops ch
                            // pixels to the next row. Wrapping from a left-going row turns at tx -
                            // 64 instead.
                            if (yokonichasenflag == false)
                            {
                                yokonichasenflag = true;
                                // The first wrap draws the row line from the right edge of the
                                // entry point, x2 + 32. Example with pnt.X = P and startFlag 0:
                                // device 5 sits at P + 560, so the line runs from P + 32 to P +
                                // 660 and turns down there.
                                if (x4 - 1 == 5)
                                {
                                    this.ConfigurationDisplay.LinePrint(x2 + 32, y2 + 16, tx + cw, y2 + 16);
                                    this.ConfigurationDisplay.LinePrint(tx + cw, y2 + 16, tx + cw, y2 + ch + 16);
                                    // When the turn point passes the placeholder in row 1, the
                                    // placeholder is moved to the turn point, so row 1 stays at or
                                    // beyond the right end of the widest device row.
                                    if (this.ConfigurationDisplay.Items[1].Bounds.X < (tx + cw - 16))
                                    {
                                        ConfigurationDisplay.SetItemPoint(1, tx + cw - 16, 0);
                                    }
                                }
                                else
                                {
                                    this.ConfigurationDisplay.LinePrint(x2, y2 + 16, tx + cw, y2 + 16);
                                    this.ConfigurationDisplay.LinePrint(tx + cw, y2 + 16, tx + cw, y2 + ch + 16);
                                }
                                // x2 becomes the turn point, and the next row's line starts there.
                                x2 = tx + cw;
                            }
                            else
                            {
                                yokonichasenflag = false;
                                this.ConfigurationDisplay.LinePrint(x2, y2 + 16, tx - 64, y2 + 16);
                                this.ConfigurationDisplay.LinePrint(tx - 64, y2 + 16, tx - 64, y2 + ch + 16);
                                x2 = tx - 64;
                            }
                            // A wrap leaves tx unchanged, so the first device of the new row sits
                            // directly below the last device of the previous row.
                            y2 = y2 + ch;
                            ty = ty + ch;
                        }
                        else
                        {
                            if (yokonichasenflag == false)
                            {
                                tx = tx + cw;
                            }
                            else
                            {
                                tx = tx - cw;
                            }
                        }

                        if (devtype == DeviceTypes.Device)
                        {
                            index = this.GetImageListIndex(devices[j]);
                            this.ConfigurationDisplay.AddItem(devices[j].DisplayName, devtype, index, tx + itemOffsetX, ty, devices[j]);
                        }
                        else
                        {
                            index = this.GetImageListIndex(devices[j]);
                            this.ConfigurationDisplay.AddItem(devices[j].DisplayName, devtype, index, tx + itemOffsetX, ty, devices[j]);
                        }
                        // Each device hangs from the row line by a vertical line at tx + 16,
                        // running from the row line down to the item's top.
                        this.ConfigurationDisplay.LinePrint(tx + 16, y2 + 16, tx + 16, ty);           //描画時は表示位置に対して描画開始-16/終了+36されているので、+16で調整。
                        // With labels on, the slave address is printed just above the item, only
                        // for devices that have an address specified.
                        if (this.ChannelDispFlag.Checked && devices[j].SlaveAddressSpecified)
                        {
                            string adrStr = devices[j].SlaveAddress;
                            this.ConfigurationDisplay.StringPrint(adrStr, tx + 20 + 1, ty - 12);
                        }

                    }
                    else if (devtype == DeviceTypes.Gateway)
                    {
                        // Gateways are not placed in this pass; the second pass below lays them
                        // out underneath the device rows.
                        usefiled = true;
                    }
                }

                // Closes the row line back toward its start. With startFlag 1, a single row (at
                // most five devices) returns to pnt.X + 16, and a vertical line is drawn from y 0
                // down to pnt's row. Otherwise the line ends at x2, the last turn point, or at x2
                // + 32 when fewer than five devices were passed in.
                if (deverr)
                {
                    if (startFlag == 1)
                    {
                        if ((x4 - 1) < 5)
                        {
                            this.ConfigurationDisplay.LinePrint(tx + 16, y2 + 16, pnt.X + 16, y2 + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                            this.ConfigurationDisplay.LinePrint(pnt.X + 16, 0, pnt.X + 16, pnt.Y + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                        }
                        else
                        {
                            this.ConfigurationDisplay.LinePrint(tx + 16, y2 + 16, x2, y2 + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                            this.ConfigurationDisplay.LinePrint(pnt.X + 16, 0, pnt.X + 16, pnt.Y + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                        }
                    }
                    else
                    {
                        if (devices.Count < 5)
                        {
                            this.ConfigurationDisplay.LinePrint(tx + 16, y2 + 16, x2 + 32, y2 + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                        }
                        else
                        {
                            this.ConfigurationDisplay.LinePrint(tx + 16, y2 + 16, x2, y2 + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                        }

                    }
                    // The returned y becomes the last row's item y, so a following channel starts
                    // 60 pixels below it.
                    retPnt.Y = ty;
                }

                int bkParentchkX;
                int bkParentchkY;
                int bkParentchkX2;
                int bkParentchkY2;
                int bkParentchkSecOn;
                DeviceTypes fdtt;
                bool fdtcommchkf;

                // Second pass, for gateways. When there were no plain devices, the first gateway
                // shares the channel's row; otherwise gateways start 80 below the last device
                // row's item y. Each gateway sits at pnt.X + 108, and its channels start 4 pixels
                // to its right: the first with startFlag 0, later ones with startFlag 2, each 80
                // pixels below where the previous one ended.
                if (usefiled)
                {
                    bkParentchkX = pnt.X;
                    bkParentchkY = pnt.Y;
                    bkParentchkX2 = pnt.X + 60;
                    bkParentchkY2 = ty + 80;
                    bkParentchkSecOn = bkParentchkY2;
                    bkDevicePnt.X = pnt.X;
                    bkDevicePnt.Y = pnt.Y;
                    x4 = 0;
                    for (int j = 0; j < devices.Count; j++)
                    {
                        fdtt = GetDeviceType(devices[j].Information);
                        if (fdtt == DeviceTypes.Gateway)
                        {
                            x4++;
                            // The first gateway, when there are no device rows, is placed on the
                            // channel's own row and joined by a horizontal line from the entry
                            // point. The line starts 16 pixels further left with startFlag 1.
                            if (deverr == false && x4 == 1)
                            {
                                index = this.GetImageListIndex(devices[j]);
                                this.ConfigurationDisplay.AddItem(devices[j].DisplayName, fdtt, index, bkParentchkX2 + 48 + itemOffsetX, bkParentchkY, devices[j]);
                                if (startFlag == 1)
                                {
                                    this.ConfigurationDisplay.LinePrint(bkParentchkX + 16, bkParentchkY + 16, bkParentchkX2 + 48, bkParentchkY + 16);           //描画時は表示位置に対して描画開始-16/終了+36されているので、+16で調整。
                                }
                                else
                                {
                                    this.ConfigurationDisplay.LinePrint(bkParentchkX + 32, bkParentchkY + 16, bkParentchkX2 + 48, bkParentchkY + 16);
                                }
                                bkDevicePnt.X = bkParentchkX2 + 48 + 4;
                                bkDevicePnt.Y = bkParentchkY;
                                retPnt.Y = bkDevicePnt.Y;
                            }
                            else
                            {
                                index = this.GetImageListIndex(devices[j]);
                                // Every other gateway goes to bkParentchkY2 and is joined by a
                                // short stub from the gateway column's bus at bkParentchkX2 + 16.
                                this.ConfigurationDisplay.AddItem(devices[j].DisplayName, fdtt, index, bkParentchkX2 + 48 + itemOffsetX, bkParentchkY2, devices[j]);
                                this.ConfigurationDisplay.LinePrint(bkParentchkX2 + 16, bkParentchkY2 + 16, bkParentchkX2 + 48, bkParentchkY2 + 16);           //描画時は表示位置に対して描画開始-16/終了+36されているので、+16で調整。
                                bkDevicePnt.X = bkParentchkX2 + 48 + 4;
                                bkDevicePnt.Y = bkParentchkY2;
                                retPnt.Y = bkDevicePnt.Y;
                            }
                            if (devices[j].Channels != null)
                            {
                                IList<IChannel> bkch = null;
                                x2 = bkDevicePnt.X;
                                y2 = bkDevicePnt.Y;
                                fdtcommchkf = false;
                                for (int c = 0; c < devices[j].Channels.Count; c++)
                                {
                                    if (devices[j].Channels[c].Devices != null && devices[j].Channels[c].Devices.Count != 0)
                                    {
                                        tx = bkDevicePnt.X;
                                        ty = bkDevicePnt.Y;
                                        bkch = devices[j].Channels;
                                        if (bkch[c].Devices != null)
                                        {
                                            if (this.ChannelDispFlag.Checked)
                                            {
                                                this.ConfigurationDisplay.StringPrint(bkch[c].DisplayName, bkDevicePnt.X + 80, bkDevicePnt.Y + 20);
                                            }
                                            if (fdtcommchkf == false)
                                            {
                                                // The recursive call lays out the gateway's channel
                                                // exactly like a communication's channel, with the
                                                // same item offset. bkDevicePnt then moves to 80
                                                // pixels below the point it returned.
                                                bkDevicePnt2 = DeviceDisp(bkch[c].Devices, bkDevicePnt, 0, itemOffsetX);
                                                fdtcommchkf = true;
                                            }
                                            else
                                            {
                                                bkDevicePnt2 = DeviceDisp(bkch[c].Devices, bkDevicePnt, 2, itemOffsetX);
                                            }
                                            bkDevicePnt.Y = bkDevicePnt2.Y + 80;
                                            retPnt.Y = bkDevicePnt2.Y;
                                        }
                                    }
                                }
                                // A gateway with more than one channel gets a vertical bus at x2 +
                                // 64, running from its own row to the start row of its last
                                // channel with devices.
                                if (bkch != null && 1 < bkch.Count)
                                {
                                    this.ConfigurationDisplay.LinePrint(x2 + 64, y2 + 16, x2 + 64, ty + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                                }
                            }
                            bkParentchkSecOn = bkParentchkY2;
                            // The next gateway goes 100 pixels (ch) below the bottom that this
                            // gateway reached. bkParentchkSecOn keeps this gateway's row for the
                            // bus drawn at the end.
                            bkParentchkY2 = retPnt.Y + ch;
                        }
                    }
                    // The returned y gets a margin: 36 when the last gateway laid out no channel
                    // rows, so that retPnt still equals its own row, and 18 otherwise.
                    if( retPnt.Y == bkDevicePnt.Y )
                    {
                        retPnt.Y = retPnt.Y + 36;
                    }
                    else
                    {
                        retPnt.Y = retPnt.Y + 18;
                    }

                    // Connecting line for the gateway column. A lone gateway on a startFlag 1
                    // entry connects straight up to y 0. When there were device rows or several
                    // gateways, a vertical bus at pnt.X + 76 runs from the channel's row down to
                    // the last gateway.
                    if ((deverr == false && startFlag == 1 && x4 == 1))
                    {
                        this.ConfigurationDisplay.LinePrint(pnt.X + 16, 0, pnt.X + 16, bkParentchkY + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                    }
                    else if( deverr == true || 1 < x4 )
                    {
                        this.ConfigurationDisplay.LinePrint(bkParentchkX2 + 16, bkParentchkY + 16, bkParentchkX2 + 16, bkParentchkSecOn + 16);           //描画時は表示位置に対して描画開始-16/終了+16されているので、+16で調整。
                    }
                }
            }
            return retPnt;
        }

        /// <summary>
        /// Rebuilds imageList1 and the three toolbox lists from the device catalog, then raises
        /// CategoriesChanged. The body of the for loop ends with break, so it runs once and fills
        /// all three slots itself.
        /// </summary>
        public void CatalogDisp()
        {
            mCategories = new List<CategoryItem>();

            for (int i = 0; i < mToolStrip.Length; i++)
            {
                // ツールストリームの生成。
                int index;
                string orgimgkey;
                // The first four designer images are kept and re-keyed as dummy, host,
                // noneCommunication and noneDevice, and everything else is dropped, because the
                // rest of the list is rebuilt from the catalog below. These positional reads need
                // at least four images in the list.
                System.Drawing.Image dmyimg = this.imageList1.Images[0];
                System.Drawing.Image hostimg = this.imageList1.Images[1];
                System.Drawing.Image no1img = this.imageList1.Images[2];
                System.Drawing.Image no2img = this.imageList1.Images[3];
                this.imageList1.Images.Clear();
                this.imageList1.Images.Add("dummy", dmyimg);
                this.imageList1.Images.Add("host", hostimg);
                this.imageList1.Images.Add("noneCommunication", no1img);
                this.imageList1.Images.Add("noneDevice", no2img);

                // カテゴリアイテムを生成して、登録する。
                CategoryItem item = new CategoryItem();
                item.Name = Draviria.IntegrationUI.Properties.Strings.ProtocolTitle;
                mCategories.Add(item);

                // Slot 0 lists the catalog communications.
                mToolStrip[0] = new ListView();
                mToolStrip[0].AllowDrop = true;
                mToolStrip[0].MultiSelect = false;
                // Dragging a toolbox row starts a drag whose data is the ListViewItem itself. Its
                // Tag, the catalog entry, is what ConfigurationDisplay_DragOver and
                // ConfigurationDisplay_DragDrop read as IDeviceInformation.
                mToolStrip[0].ItemDrag += new ItemDragEventHandler(this.ConfigurationDisplay_ItemDrag);

                ColumnHeader hder = new ColumnHeader();
                mToolStrip[0].Columns.Add(hder);

                mToolStrip[0].View = View.Details;
                mToolStrip[0].HeaderStyle = ColumnHeaderStyle.None;

                // Each toolbox list gets its own small image list, filled with exactly one image
                // per row so that row j uses image j.
                mToolStrip[0].SmallImageList = new ImageList();

                mToolStrip[0].AutoSize = true;
                mToolStrip[0].Dock = System.Windows.Forms.DockStyle.Fill;
                mToolStrip[0].BackColor = SystemColors.ButtonFace;

                for (int j = 0; j < mDeviceContainerCatalog.Catalog.Communications.Count; j++)
                {
                    orgimgkey = mDeviceContainerCatalog.Catalog.Communications[j].DeviceKey;

                    if (null != mDeviceContainerCatalog.Catalog.Communications[j].DeviceIcon)
                    {
                        // Each catalog key gets a base image in imageList1, either the catalog
                        // icon or the fallback, before its four status variants are added.
                        this.imageList1.Images.Add(orgimgkey, mDeviceContainerCatalog.Catalog.Communications[j].DeviceIcon.ToBitmap());
                    }
                    else
                    {
                        this.imageList1.Images.Add(orgimgkey, this.imageList1.Images["noneCommunication"]);
                    }

                    ListViewItem Itm = new ListViewItem();
                    // The row is added to the list view first, because ListViewItem.ImageList
                    // comes from the owning list view and is null for a row that has not been
                    // added.
                    mToolStrip[0].Items.Add(Itm);
                    Itm.Text = mDeviceContainerCatalog.Catalog.Communications[j].DisplayName;
                    Itm.Tag = mDeviceContainerCatalog.Catalog.Communications[j];

                    // image追加
                    Itm.ImageList.Images.Add(this.imageList1.Images[orgimgkey]);
                    // Row j shows image j. This holds because one image was added to this list for
                    // each earlier row.
                    Itm.ImageIndex = j;

                    if (null != mDeviceContainerCatalog.Catalog.Communications[j].DeviceIcon)
                    {
                        // Registers the OFFLINE, ONLINE, Error and STATUSError variants for this
                        // key, which GetImageListIndex and ItemStatusDisplay select from the
                        // device state. Icons and plain images go through different overloads.
                        ImageLineupAdd(mDeviceContainerCatalog.Catalog.Communications[j].DeviceIcon, orgimgkey);
                    }
                    else
                    {
                        ImageLineupAdd(this.imageList1.Images["noneCommunication"], orgimgkey);
                    }

                }
                // Sizes the single headerless column to fit the longest display name.
                hder.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);


                // カテゴリアイテムを生成して、登録する。
                CategoryItem item1 = new CategoryItem();
                item1.Name = Draviria.IntegrationUI.Properties.Strings.DeviceTitle;
                mCategories.Add(item1);

                // Slot 1 lists the catalog devices and is built the same way as slot 0.
                mToolStrip[1] = new ListView();
                mToolStrip[1].AllowDrop = true;
                mToolStrip[1].MultiSelect = false;
                mToolStrip[1].ItemDrag += new ItemDragEventHandler(this.ConfigurationDisplay_ItemDrag);

                ColumnHeader hder1 = new ColumnHeader();
                mToolStrip[1].Columns.Add(hder1);

                mToolStrip[1].View = View.Details;
                mToolStrip[1].HeaderStyle = ColumnHeaderStyle.None;

                mToolStrip[1].SmallImageList = new ImageList();

                mToolStrip[1].Dock = System.Windows.Forms.DockStyle.Fill;
                mToolStrip[1].BackColor = SystemColors.ButtonFace;
                
                for (int j = 0; j < mDeviceContainerCatalog.Catalog.Devices.Count; j++)
                {
                    orgimgkey = mDeviceContainerCatalog.Catalog.Devices[j].DeviceKey;

                    if (null != mDeviceContainerCatalog.Catalog.Devices[j].DeviceIcon)
                    {
                        this.imageList1.Images.Add(orgimgkey, mDeviceContainerCatalog.Catalog.Devices[j].DeviceIcon.ToBitmap());
                    }
                    else
                    {
                        // Devices without an icon fall back to the noneDevice image.
                        this.imageList1.Images.Add(orgimgkey, this.imageList1.Images["noneDevice"]);
                    }

                    ListViewItem Itm = new ListViewItem();
                    mToolStrip[1].Items.Add(Itm);
                    Itm.Text = mDeviceContainerCatalog.Catalog.Devices[j].DisplayName;
                    Itm.Tag = mDeviceContainerCatalog.Catalog.Devices[j];

                    // image追加
                    Itm.ImageList.Images.Add(this.imageList1.Images[orgimgkey]);
                    Itm.ImageIndex = j;

                    if (null != mDeviceContainerCatalog.Catalog.Devices[j].DeviceIcon)
                    {
                        ImageLineupAdd(mDeviceContainerCatalog.Catalog.Devices[j].DeviceIcon, orgimgkey);
                    }
                    else
                    {
                        ImageLineupAdd(this.imageList1.Images["noneDevice"], orgimgkey);
                    }
                }

                hder1.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);




                // カテゴリアイテムを生成して、登録する。
                CategoryItem item2 = new CategoryItem();
                item2.Name = Draviria.IntegrationUI.Properties.Strings.GatwayTitle;
                mCategories.Add(item2);

                // Slot 2 lists the catalog gateways.
                mToolStrip[2] = new ListView();
                mToolStrip[2].AllowDrop = true;
                mToolStrip[2].MultiSelect = false;
                mToolStrip[2].ItemDrag += new ItemDragEventHandler(this.ConfigurationDisplay_ItemDrag);

                ColumnHeader hder2 = new ColumnHeader();
                mToolStrip[2].Columns.Add(hder2);

                mToolStrip[2].View = View.Details;
                mToolStrip[2].HeaderStyle = ColumnHeaderStyle.None;

                mToolStrip[2].SmallImageList = new ImageList();

                mToolStrip[2].Dock = System.Windows.Forms.DockStyle.Fill;
                mToolStrip[2].BackColor = SystemColors.ButtonFace;
                
                for (int j = 0; j < this.mDeviceContainerCatalog.Catalog.Gateways.Count; j++)
                {
                    orgimgkey = mDeviceContainerCatalog.Catalog.Gateways[j].DeviceKey;

                    if (null != mDeviceContainerCatalog.Catalog.Gateways[j].DeviceIcon)
                    {
                        this.imageList1.Images.Add(orgimgkey, mDeviceContainerCatalog.Catalog.Gateways[j].DeviceIcon.ToBitmap());
                    }
                    else
                    {
                        // Gateways without an icon also fall back to the noneDevice image.
                        this.imageList1.Images.Add(orgimgkey, this.imageList1.Images["noneDevice"]);
                    }

                    ListViewItem Itm = new ListViewItem();
                    mToolStrip[2].Items.Add(Itm);
                    Itm.Text = mDeviceContainerCatalog.Catalog.Gateways[j].DisplayName;
                    Itm.Tag = mDeviceContainerCatalog.Catalog.Gateways[j];

                    // image追加
                    Itm.ImageList.Images.Add(this.imageList1.Images[orgimgkey]);
                    Itm.ImageIndex = j;

                    if (null != mDeviceContainerCatalog.Catalog.Gateways[j].DeviceIcon)
                    {
                        ImageLineupAdd(mDeviceContainerCatalog.Catalog.Gateways[j].DeviceIcon, orgimgkey);
                    }
                    else
                    {
                        ImageLineupAdd(this.imageList1.Images["noneDevice"], orgimgkey);
                    }


                }
                hder2.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
                // Leaves the loop after its single pass; all three slots are already filled.
                break;
            }
            // Raised only after all three categories exist, so handlers see the complete category
            // list.
            OnCategoriesChanged();
        }

        /// <summary>
        /// Marks the toolbox row whose catalog entry is the framework's selected object as checked
        /// and unchecks every other row in all three lists. The comparison uses reference equality,
        /// so only the same catalog object matches.
        /// </summary>
        private void UIFramework_SelectedObjectChanged(object sender, EventArgs e)
        {
            IUIFramework frame = this.UIFramework;

            for (int i = 0; i < mToolStrip.Length; i++)
            {
                if (mToolStrip[i] != null && 0 < mToolStrip[i].Items.Count)
                {
                    for (int j = 0; j < mToolStrip[i].Items.Count; j++)
                    {
                        if (null != frame && frame.SelectedObject == mToolStrip[i].Items[j].Tag)
                        {
                            mToolStrip[i].Items[j].Checked = true;
                            frame.SelectedObject = mToolStrip[i].Items[j].Tag;
                        }
                        else
                        {
                            mToolStrip[i].Items[j].Checked = false;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Builds four 36 by 36 status images for one catalog key: the icon drawn 32 by 32 at
        /// offset (2, 2) over a gray, green-yellow, red or yellow fill, added under key + OFFLINE,
        /// ONLINE, Error and STATUSError. The same bitmap is refilled completely and redrawn for
        /// each variant.
        /// </summary>
        private void ImageLineupAdd(Icon orgicon, string orgimgkey)
        {
            string chkkey;
            Bitmap dstimg = new Bitmap(36, 36);
            Icon tmpimg;
            tmpimg = (Icon)orgicon.Clone();
            
            Graphics desktop = Graphics.FromImage(dstimg);
            System.Drawing.Imaging.ImageAttributes imgAttrs;
            imgAttrs = new System.Drawing.Imaging.ImageAttributes();
            Rectangle dsttangle = new Rectangle(2, 2, 32, 32);

            // 白灰色
            chkkey = orgimgkey + "OFFLINE";
            desktop.FillRectangle(System.Drawing.Brushes.Gray, 0, 0, 36, 36);
            // For icons the source rectangle starts at (0, 0), while the Image overload below
            // reads from (2, 2).
            desktop.DrawImage((Image)(tmpimg.ToBitmap()), dsttangle, 0, 0, 32, 32, System.Drawing.GraphicsUnit.Pixel, imgAttrs);
            this.imageList1.Images.Add(chkkey, dstimg);

            // 緑
            chkkey = orgimgkey + "ONLINE";
            desktop.FillRectangle(System.Drawing.Brushes.GreenYellow, 0, 0, 36, 36);
            desktop.DrawImage((Image)(tmpimg.ToBitmap()), dsttangle, 0, 0, 32, 32, System.Drawing.GraphicsUnit.Pixel, imgAttrs);
            this.imageList1.Images.Add(chkkey, dstimg);

            // 赤
            chkkey = orgimgkey + "Error";
            desktop.FillRectangle(System.Drawing.Brushes.Red, 0, 0, 36, 36);
            desktop.DrawImage((Image)(tmpimg.ToBitmap()), dsttangle, 0, 0, 32, 32, System.Drawing.GraphicsUnit.Pixel, imgAttrs);
            this.imageList1.Images.Add(chkkey, dstimg);

            // 黄色
            chkkey = orgimgkey + "STATUSError";
            desktop.FillRectangle(System.Drawing.Brushes.Yellow, 0, 0, 36, 36);
            desktop.DrawImage((Image)(tmpimg.ToBitmap()), dsttangle, 0, 0, 32, 32, System.Drawing.GraphicsUnit.Pixel, imgAttrs);
            this.imageList1.Images.Add(chkkey, dstimg);

            desktop.Dispose();
            dstimg.Dispose();
        }

        /// <summary>
        /// The same four variants for a plain image. It is used when the catalog entry has no icon
        /// and a fallback image is passed in.
        /// </summary>
        private void ImageLineupAdd(Image orgimage, string orgimgkey)
        {
            string chkkey;
            Bitmap dstimg = new Bitmap(36, 36);
            Image tmpimg;
            tmpimg = (Image)orgimage.Clone();
            
            Graphics desktop = Graphics.FromImage(dstimg);
            System.Drawing.Imaging.ImageAttributes imgAttrs;
            imgAttrs = new System.Drawing.Imaging.ImageAttributes();
            Rectangle dsttangle = new Rectangle(2, 2, 32, 32);

            // 白灰色
            chkkey = orgimgkey + "OFFLINE";
            desktop.FillRectangle(System.Drawing.Brushes.Gray, 0, 0, 36, 36);
            // Here the 32 by 32 source rectangle starts at (2, 2) of the passed image.
            desktop.DrawImage(tmpimg, dsttangle, 2, 2, 32, 32, System.Drawing.GraphicsUnit.Pixel, imgAttrs);
            this.imageList1.Images.Add(chkkey, dstimg);

            // 緑
            chkkey = orgimgkey + "ONLINE";
            desktop.FillRectangle(System.Drawing.Brushes.GreenYellow, 0, 0, 36, 36);
            desktop.DrawImage(tmpimg, dsttangle, 2, 2, 32, 32, System.Drawing.GraphicsUnit.Pixel, imgAttrs);
            this.imageList1.Images.Add(chkkey, dstimg);

            // 赤
            chkkey = orgimgkey + "Error";
            desktop.FillRectangle(System.Drawing.Brushes.Red, 0, 0, 36, 36);
            desktop.DrawImage(tmpimg, dsttangle, 2, 2, 32, 32, System.Drawing.GraphicsUnit.Pixel, imgAttrs);
            this.imageList1.Images.Add(chkkey, dstimg);

            // 黄色
            chkkey = orgimgkey + "STATUSError";
            desktop.FillRectangle(System.Drawing.Brushes.Yellow, 0, 0, 36, 36);
            desktop.DrawImage(tmpimg, dsttangle, 2, 2, 32, 32, System.Drawing.GraphicsUnit.Pixel, imgAttrs);
            this.imageList1.Images.Add(chkkey, dstimg);

            desktop.Dispose();
            dstimg.Dispose();
        }


        /// <summary>
        /// デバイスをコンフィグレーションに追加できるか確認。
        /// </summary>
        public bool CheckAddDtm(IDeviceInformation deviceInfo, int addIndex)
        {
            // Asks the configuration whether the entry may be added. Communications need no
            // parent, so addIndex is ignored for them. Other types need addIndex to point at a row
            // of the main diagram, whose device becomes the proposed parent. An out-of-range index
            // gives false, and any exception is reported and also gives false.
            try
            {
                if (deviceInfo.DeviceType == Draviria.Integration.DeviceTypes.Communication)
                {
                    return Configuration.IsAllowToAddCommunication(deviceInfo);
                }
                else
                {
                    IList<ConfigurationListview.ItemInfoTbl> ch = ConfigurationDisplay.ItemInfo;
                    if (ch != null && 0 < ch.Count && 0 <= addIndex && addIndex < ch.Count)
                    {
                        return Configuration.IsAllowToAddDevice(deviceInfo, this.ConfigurationDisplay.ItemInfo[addIndex].Device, null);
                    }
                    return false;
                }
            }
            catch (System.Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
                return false;
            }
        }

        /// <summary>
        /// デバイスをコンフィグレーションに追加。
        /// </summary>
        public void AddDtm(IDeviceInformation deviceInfo, int addIndex)
        {
            try
            {
                // A communication is added at the configuration level with no parent. The command
                // runs in this editor's transaction domain, followed by ClearTransactions on that
                // domain.
                if (deviceInfo.DeviceType == Draviria.Integration.DeviceTypes.Communication)
                {
                    AddCommunicationCommand cCmd = new AddCommunicationCommand(this.ObjectStore, this.Configuration);
                    cCmd.DeviceInformation = deviceInfo;
                    ITransactionDomain ts = this.TransactionDomain;
                    ((CommandBase)cCmd).Execute(ts);
                    ts.ClearTransactions();
                }
                else
                {
                    IList<ConfigurationListview.ItemInfoTbl> ch = ConfigurationDisplay.ItemInfo;
                    if (ch != null && 0 < ch.Count && 0 <= addIndex && addIndex < ch.Count)
                    {
                        AddDeviceCommand dCmd = new AddDeviceCommand(this.ObjectStore, this.Configuration);
                        dCmd.DeviceInformation = deviceInfo;
                        // The row under the drop point supplies the parent device. ParentChannel
                        // is left null, so this control passes no channel to the command.
                        dCmd.ParentDevice = this.ConfigurationDisplay.ItemInfo[addIndex].Device;
                        dCmd.ParentChannel = null;
                        ITransactionDomain ts = this.TransactionDomain;
                        ((CommandBase)dCmd).Execute(ts);
                        ts.ClearTransactions();
                    }
                }
            }
            catch (System.Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// Handles only drags that carry a ListViewItem, which is what the toolbox lists start; its
        /// Tag is cast to IDeviceInformation. Communications are added without a target. Devices
        /// and gateways need a target row found by CheckItemOver, and every refusal shows the same
        /// "cannot add" message.
        /// </summary>
        private void ConfigurationDisplay_DragDrop(object sender, DragEventArgs e)
        {
            int index;
            Point plist = new Point();

            if (e.Data.GetDataPresent(typeof(System.Windows.Forms.ListViewItem)))
            {
                IDeviceInformation dtmInfo = (IDeviceInformation)((System.Windows.Forms.ListViewItem)e.Data.GetData(typeof(System.Windows.Forms.ListViewItem))).Tag;

                switch (dtmInfo.DeviceType)
                {
                    case Draviria.Integration.DeviceTypes.Communication:
                        index = -1;
                        // -1 is passed as the index because CheckAddDtm and AddDtm ignore it for
                        // communications.
                        if (CheckAddDtm(dtmInfo, index))
                        {
                            AddDtm(dtmInfo, index);
                        }
                        else
                        {
                            string mes = CommonResources.GetApplicationName(this.ServiceProvider);
                            MessageBox.Show(dtmInfo.DisplayName + Draviria.IntegrationUI.Properties.Strings.Msg_Add_NO, mes);
                        }
                        break;

                    case Draviria.Integration.DeviceTypes.Device:
                        plist.X = e.X;
                        plist.Y = e.Y;
                        // DragEventArgs coordinates are in screen space, so they are converted to
                        // the pane's client coordinates before hit-testing.
                        index = this.ConfigurationDisplay.CheckItemOver(this.ConfigurationDisplay.PointToClient(plist), dtmInfo.DeviceType);

                        if (index != -1)
                        {
                            if (CheckAddDtm(dtmInfo, index))
                            {
                                AddDtm(dtmInfo, index);
                            }
                            else
                            {
                                string mes = CommonResources.GetApplicationName(this.ServiceProvider);
                                MessageBox.Show(dtmInfo.DisplayName + Draviria.IntegrationUI.Properties.Strings.Msg_Add_NO, mes);
                            }
                        }
                        else
                        {
                            string mes = CommonResources.GetApplicationName(this.ServiceProvider);
                            MessageBox.Show(dtmInfo.DisplayName + Draviria.IntegrationUI.Properties.Strings.Msg_Add_NO, mes);
                        }
                        break;
                    // Gateways follow the same path as devices: a target row is required and
                    // checked.
                    case Draviria.Integration.DeviceTypes.Gateway:
                        plist.X = e.X;
                        plist.Y = e.Y;
                        index = this.ConfigurationDisplay.CheckItemOver(this.ConfigurationDisplay.PointToClient(plist), dtmInfo.DeviceType);

                        if (index != -1)
                        {
                            if (CheckAddDtm(dtmInfo, index))
                            {
                                AddDtm(dtmInfo, index);
                            }
                            else
                            {
                                string mes = CommonResources.GetApplicationName(this.ServiceProvider);
                                MessageBox.Show(dtmInfo.DisplayName + Draviria.IntegrationUI.Properties.Strings.Msg_Add_NO, mes);
                            }
                        }
                        else
                        {
                            string mes = CommonResources.GetApplicationName(this.ServiceProvider);
                            MessageBox.Show(dtmInfo.DisplayName + Draviria.IntegrationUI.Properties.Strings.Msg_Add_NO, mes);
                        }
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// DtmView_DragEnter : ドラッグしているオブジェクトがコントロール領域に入ったとき。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ConfigurationDisplay_DragEnter(object sender, DragEventArgs e)
        {

        }

        /// <summary>
        /// DtmView_DragLeave : ドラッグしているオブジェクトがコントロール領域から離れた時。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ConfigurationDisplay_DragLeave(object sender, EventArgs e)
        {
            // Shows the not-allowed cursor once a drag leaves the pane.
            Cursor.Current = Cursors.No;
        }

        /// <summary>
        /// DtmView_DragOver : ドラッグしているオブジェクトがコントロール領域の上にある時。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ConfigurationDisplay_DragOver(object sender, DragEventArgs e)
        {
            // Chooses the drop effect while dragging. A communication may go onto empty space or
            // onto rows 0 and 1 and is checked at the configuration level. A device or gateway
            // needs a target row that the configuration accepts as its parent. Every other case
            // shows the not-allowed cursor and no effect.
            if (e.Data.GetDataPresent(typeof(System.Windows.Forms.ListViewItem)))
            {
                IDeviceInformation dtmInfo = (IDeviceInformation)((System.Windows.Forms.ListViewItem)e.Data.GetData(typeof(System.Windows.Forms.ListViewItem))).Tag;

                Point plist = new Point(e.X, e.Y);
                int index = this.ConfigurationDisplay.CheckItemOver(this.ConfigurationDisplay.PointToClient(plist), dtmInfo.DeviceType);

                switch (dtmInfo.DeviceType)
                {
                    case Draviria.Integration.DeviceTypes.Communication:
                        if ((index == -1) || (index == 0) || (index == 1))
                        {
                            if (CheckAddDtm(dtmInfo, -1))
                            {
                                Cursor.Current = Cursors.Default;
                                e.Effect = DragDropEffects.Copy;
                            }
                            else
                            {
                                Cursor.Current = Cursors.No;
                                e.Effect = DragDropEffects.None;
                            }
                        }
                        else
                        {
                            Cursor.Current = Cursors.No;
                            e.Effect = DragDropEffects.None;
                        }
                        break;
                    case Draviria.Integration.DeviceTypes.Gateway:
                    case Draviria.Integration.DeviceTypes.Device:
                        if (index != -1)
                        {
                            if (CheckAddDtm(dtmInfo, index))
                            {
                                Cursor.Current = Cursors.Default;
                                e.Effect = DragDropEffects.Copy;
                            }
                            else
                            {
                                Cursor.Current = Cursors.No;
                                e.Effect = DragDropEffects.None;
                            }
                        }
                        else
                        {
                            Cursor.Current = Cursors.No;
                            e.Effect = DragDropEffects.None;
                        }
                        break;
                    default:
                        break;
                }
            }
        }


        /// <summary>
        /// Shared by the three toolbox lists and the main pane. It starts a drag that carries the
        /// ListViewItem itself and allows copy or move.
        /// </summary>
        private void ConfigurationDisplay_ItemDrag(object sender, ItemDragEventArgs e)
        {
            ((ListView)sender).DoDragDrop((ListViewItem)e.Item, DragDropEffects.Copy | DragDropEffects.Move);
        }


        /// <summary>
        /// While the pane reports a drag in progress, pointer moves go to the pane's MouseMoveFunc;
        /// otherwise the cursor is reset.
        /// </summary>
        private void ConfigurationDisplay_MouseMove(object sender, MouseEventArgs e)
        {
            // クリック中のマウス移動、主にドラッグ処理
            if (this.ConfigurationDisplay.DragStatus)
            {
                this.ConfigurationDisplay.MouseMoveFunc(e.X, e.Y);
            }
            else
            {
                this.ConfigurationDisplay.Cursor = Cursors.Default;
            }
        }

        private void ConfigurationDisplay_MouseUp(object sender, MouseEventArgs e)
        {
            // Releasing the button stops any auto-scroll and resets both steps.
            if (this.scrollTimer.Enabled)
            {
                scrllx = 0;
                scrlly = 0;
                this.scrollTimer.Stop();
            }
            // 左クリック、主にドラッグの終了処理
            if (this.ConfigurationDisplay.DragStatus)
            {
                // When MouseUpFunc returns true, the device under the release point gives the new
                // order index, and the dragged device is selectDevice, so a selection must exist.
                // Communications are reordered within Configuration.Communications; devices and
                // gateways are reordered within the device list of the channel that holds the
                // target device.
                if (this.ConfigurationDisplay.MouseUpFunc(e.X, e.Y))
                {
                    ITransactionDomain trans = this.TransactionDomain;
                    IDevice dev = ConfigurationDisplay.GetDeviceToPoint(e.X, e.Y);
                    switch (this.selectDevice.Information.DeviceType)
                    {
                        case Draviria.Integration.DeviceTypes.Communication:
                            ChangeCommunicationOrderCommand cmd = new ChangeCommunicationOrderCommand(this.ObjectStore, this.Configuration);
                            cmd.Communication = this.selectDevice;
                            // IndexOf gives -1 when the device under the pointer is not in the
                            // communication list.
                            cmd.Index = this.Configuration.Communications.IndexOf(dev);
                            ((CommandBase)cmd).Execute(trans);
                            trans.ClearTransactions();
                            break;
                        case Draviria.Integration.DeviceTypes.Device:
                        case Draviria.Integration.DeviceTypes.Gateway:
                            ChangeDeviceOrderCommand cmd1 = new ChangeDeviceOrderCommand(this.ObjectStore, this.Configuration);
                            cmd1.Device = this.selectDevice;
                            cmd1.Index = dev.Parent.Devices.IndexOf(dev);
                            ((CommandBase)cmd1).Execute(trans);
                            trans.ClearTransactions();
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Selecting a row stores its index and device and publishes the device to the framework.
        /// Deselecting clears both, and nothing is published in that case.
        /// </summary>
        private void ConfigurationDisplay_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            if (e.IsSelected)
            {
                IList<ConfigurationListview.ItemInfoTbl> items = ConfigurationDisplay.ItemInfo;
                selectDeviceIndex = e.ItemIndex;
                this.selectDevice = items[e.ItemIndex].Device;
                IUIFramework frame = this.UIFramework;
                if (null != frame) { frame.SelectedObject = this.selectDevice; }
            }
            else
            {
                selectDeviceIndex = -1;
                this.selectDevice = null;
            }
        }
        /// <summary>
        /// Selection in the path pane changes only selectDevice; selectDeviceIndex keeps its last
        /// value. Deselection in this pane leaves the selection untouched.
        /// </summary>
        private void NetworkPassDisplay_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            if (e.IsSelected)
            {
                IList<ConfigurationListview.ItemInfoTbl> items = NetworkPassDisplay.ItemInfo;
                this.selectDevice = items[e.ItemIndex].Device;
                IUIFramework frame = this.UIFramework;
                if (null != frame) { frame.SelectedObject = this.selectDevice; }
            }
        }

        /// <summary>
        /// A right-click on a device row opens the context menu for that row. Rows 0 and 1 are
        /// skipped, and the first row whose bounds contain the point is used.
        /// </summary>
        private void ConfigurationDisplay_MouseClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                Point curp = new Point();
                curp.X = e.X;
                curp.Y = e.Y;

                if (this.ConfigurationDisplay.Items != null && 2 <= this.ConfigurationDisplay.Items.Count)
                {
                    for (int i = 2; i < this.ConfigurationDisplay.Items.Count; i++)
                    {
                        if (this.ConfigurationDisplay.Items[i].Bounds.Contains(curp))
                        {
                            IList<ConfigurationListview.ItemInfoTbl> items = this.ConfigurationDisplay.ItemInfo;
                            // The right-clicked device becomes the selection even if its row is
                            // not selected in the list view; selectDeviceIndex is not changed
                            // here.
                            selectDevice = items[i].Device;
                            IUIFramework frame = this.UIFramework;
                            if (null != frame) { frame.SelectedObject = this.selectDevice; }

                            // Parameter
                            toolStripMenuItemParameterOpen.Enabled = false;
                            IDeviceData vd = this.selectDevice.DeviceData as IDeviceData;
                            // For a device locked against user operation, every fixed entry is
                            // disabled, and no function entries are added below.
                            if (this.selectDevice.UserOperationLock)
                            {
                                toolStripMenuItemProgramOpen.Enabled = false;
                                toolStripMenuItemProgramOpen.Enabled = false;
                                connectToolStripMenuItem.Enabled = false;
                                disconnectToolStripMenuItem.Enabled = false;
                                scanToolStripMenuItem.Enabled = false;
                                deleteToolStripMenuItem.Enabled = false;
                                nameChangeToolStripMenuItem.Enabled = false;
                            }
                            else
                            {


                                // Open parameters is enabled only when the device data lists at
                                // least one parameter list.
                                if (vd != null && 0 < vd.ParameterLists.Count)
                                {
                                    toolStripMenuItemParameterOpen.Enabled = true;
                                }

                                //Program
                                toolStripMenuItemProgramOpen.Enabled = false;
                                if (this.selectDevice.Programable)
                                {
                                    toolStripMenuItemProgramOpen.Enabled = true;
                                }

                                // Connect and disconnect are mutually exclusive, chosen by
                                // IsConnecting.
                                if (items[i].Device.IsConnecting == false)
                                {
                                    connectToolStripMenuItem.Enabled = true;
                                    disconnectToolStripMenuItem.Enabled = false;
                                }
                                else
                                {
                                    connectToolStripMenuItem.Enabled = false;
                                    disconnectToolStripMenuItem.Enabled = true;
                                }

                                // Scan is offered only for communications and gateways, matching
                                // scan() and the scan command state.
                                if (items[i].Device.Information.DeviceType == DeviceTypes.Communication ||
                                    items[i].Device.Information.DeviceType == DeviceTypes.Gateway)
                                {
                                    scanToolStripMenuItem.Enabled = true;
                                }
                                else
                                {
                                    scanToolStripMenuItem.Enabled = false;
                                }

                                deleteToolStripMenuItem.Enabled = true;

                                nameChangeToolStripMenuItem.Enabled = true;
                            }

                            // The entries after toolStripSeparator1 are rebuilt on every
                            // right-click. The loop removes the entry just after the separator
                            // once for each trailing entry, which empties the tail. IndexOfKey
                            // finds the separator by the Name set in the designer.
                            int funcstart = this.configurationContextMenuStrip.Items.IndexOfKey("toolStripSeparator1");
                            int funcend = this.configurationContextMenuStrip.Items.Count;
                            for (int funcindx = funcstart + 1; funcindx < funcend; funcindx++)
                            {
                                this.configurationContextMenuStrip.Items.RemoveAt(funcstart + 1);
                            }
                            if (this.selectDevice != null && !this.selectDevice.UserOperationLock)
                            {
                                // A standard function is added as a top-level entry only when
                                // DecisionCommFunction accepts it. Each entry keeps its function
                                // in Tag for functionSetToolStripMenuItem_Click.
                                IFunction[] funcarry = this.selectDevice.StandardFunctions;
                                for (int funcindx = 0; funcindx < funcarry.Length; funcindx++)
                                {
                                    if (this.selectDevice.DecisionCommFunction(funcarry[funcindx]))
                                    {
                                        ToolStripMenuItem itm = new ToolStripMenuItem();
                                        funcarry[funcindx].SetFunctionMenu(itm);
                                        itm.Tag = funcarry[funcindx];
                                        itm.Click += new EventHandler(functionSetToolStripMenuItem_Click);
                                        this.configurationContextMenuStrip.Items.Add(itm);
                                    }
                                }

                                IFunction fun = this.selectDevice.Function;
                                ToolStripMenuItem itmsub = new ToolStripMenuItem();
                                // The device's Function fills a submenu and returns its child
                                // items. Only children whose Tag is a Connection, Monitor or
                                // Diagnosis function get this control's click handler.
                                IList<ToolStripMenuItem> itms = fun.SetFunctionMenu(itmsub);
                                foreach (ToolStripMenuItem itmchild in itms)
                                {
                                    IFunction func = itmchild.Tag as IFunction;
                                    if (null != func)
                                    {
                                        switch (func.Type)
                                        {
                                            case Draviria.Integration.FunctionTypes.Connection:
                                            case Draviria.Integration.FunctionTypes.Monitor:
                                            case Draviria.Integration.FunctionTypes.Diagnosis:
                                                itmchild.Click += new EventHandler(functionSetToolStripMenuItem_Click);
                                                break;
                                            default:
                                                break;
                                        }
                                    }
                                }
                                this.configurationContextMenuStrip.Items.Add(itmsub);
                            }

                            // The menu opens at the click point, relative to the pane, and break
                            // stops the search after the first matching row.
                            this.configurationContextMenuStrip.Show((Control)this.ConfigurationDisplay, e.X, e.Y);
                            break;
                        }
                    }
                }
            }
        }

        private void ConfigurationDisplay_ItemMouseHover(object sender, ListViewItemMouseHoverEventArgs e)
        {
            // クリック中のマウス移動、主にドラッグ処理
            if (this.ConfigurationDisplay.DragStatus)
            {
                // Rows 0 and 1 are the host or placeholder and the second placeholder, so only
                // real device rows have their bounds recorded.
                if (1 < e.Item.Index)
                {
                    selectDeviceBouns = e.Item.Bounds;
                }
                else
                {
                    Cursor.Current = Cursors.Default;
                }
            }
        }

        private void ConfigurationWindow_SizeChanged(object sender, EventArgs e)
        {
            SizeChange();
        }

        /// <summary>
        /// Lays out the panes for the current size and mode, with a floor of 500 by 250 pixels.
        /// Example: an 800 by 600 control in partial mode gives both panes a width of 798, makes
        /// the path pane 100 high and the diagram 435 high below it, and puts the group box at x
        /// 380. In full mode the diagram takes the path pane's top and is 535 high.
        /// </summary>
        public void SizeChange()
        {
            int lmtheight = 250;        //第１項目の最低高さ + 150 + 350
            int lmtwidth = 500;

            if (this.Width > lmtwidth)
            {
                if (DisplayChangeAll.Checked)
                {
                    ConfigurationDisplay.Width = this.Width - 2;
                }
                else
                {
                    NetworkPassDisplay.Width = this.Width - 2;
                    ConfigurationDisplay.Width = this.Width - 2;
                }
                // The group box keeps its left edge 420 pixels in from the control's right edge.
                DisplayChangeGrpBx.Left = this.Width - 420;
            }
            else
            {
                if (DisplayChangeAll.Checked)
                {
                    ConfigurationDisplay.Width = lmtwidth - 2;
                }
                else
                {
                    NetworkPassDisplay.Width = lmtwidth - 2;
                    ConfigurationDisplay.Width = lmtwidth - 2;
                }
                // Below the floor, the group box is placed as if the control were 500 wide,
                // measured from the diagram's left edge.
                DisplayChangeGrpBx.Left = ConfigurationDisplay.Left + lmtwidth - 420;
            }

            if (this.Height > lmtheight)
            {
                if (DisplayChangeAll.Checked)
                {
                    ConfigurationDisplay.Top = NetworkPassDisplay.Top;
                    ConfigurationDisplay.Height = this.Height - 65;
                }
                else
                {
                    // In partial mode the path pane always has a fixed height of 100, and the
                    // diagram starts right below it.
                    NetworkPassDisplay.Height = 100;
                    ConfigurationDisplay.Top = NetworkPassDisplay.Top + NetworkPassDisplay.Height;
                    ConfigurationDisplay.Height = this.Height - 165;
                }
            }
            else
            {
                if (DisplayChangeAll.Checked)
                {
                    ConfigurationDisplay.Top = NetworkPassDisplay.Top;
                    ConfigurationDisplay.Height = lmtheight - 65;
                }
                else
                {
                    NetworkPassDisplay.Height = 100;
                    ConfigurationDisplay.Top = NetworkPassDisplay.Top + NetworkPassDisplay.Height;
                    ConfigurationDisplay.Height = lmtheight - 165;
                }
            }
        }

        /// <summary>
        /// Uses the mConfiguration field, which Load filled through the Configuration property.
        /// Failures are shown through CommonFunc.errorDispMessage instead of propagating.
        /// </summary>
        private void connect(IDevice dev)
        {
            try
            {
                this.mConfiguration.Connect(dev);
            }
            catch (System.Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        private void disconnect(IDevice dev)
        {
            try
            {
                this.mConfiguration.Disconnect(dev);
            }
            catch (System.Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        /// <summary>
        /// Only communications and gateways are scanned. The scan dialog is modal; after it closes,
        /// both panes are rebuilt with the usual clear, draw, set sequence and a fresh anchor.
        /// </summary>
        private void scan(IDevice dev, int index)
        {
            try
            {
                if (dev.Information.DeviceType == Draviria.Integration.DeviceTypes.Communication || dev.Information.DeviceType == Draviria.Integration.DeviceTypes.Gateway)
                {
                    DeviceScan frm = new DeviceScan(this.ServiceProvider, dev, this.Configuration);
                    frm.ShowDialog();
                    // プロパティ変更通知イベントの取り消し  
                    PropertyEventClear();

                    SizeChange();

                    NetworkPassDisp();                                  // 第１アイテムを表示
                    this.ConfigurationDisplay.basePointX = 0;
                    this.ConfigurationDisplay.basePointY = 0;
                    ConfigurationDisp();                                // 第２アイテムを表示

                    //プロパティ変更通知イベントの登録  
                    PropertyEventSet();
                }

            }
            catch (System.Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }

        }

        private void delete(IDevice device)
        {
            try
            {
                // Deletion goes through ConfigurationHelper, using this editor's frame and
                // transaction domain.
                ConfigurationHelper ch = new ConfigurationHelper(this.mEditorFrame);
                ch.DeleteDevice(device, this.TransactionDomain);
            }
            catch (System.Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
            }
        }

        private void nameChange(IDevice dev, int index)
        {
            // Turns on label editing for the pane and opens the editor on the row.
            // ConfigurationDisplay_AfterLabelEdit turns label editing off again.
            if (dev != null && 0 <= index && index < this.ConfigurationDisplay.Items.Count)
            {
                this.ConfigurationDisplay.Items[index].ListView.LabelEdit = true;
                this.ConfigurationDisplay.Items[index].BeginEdit();
            }
        }

        /// <summary>
        /// Runs a function through the device-container configuration, identifying the device by
        /// its SystemTag and naming it by its display name. A null device is ignored; a missing
        /// service throws InvalidOperationException to the caller.
        /// </summary>
        private void functionExecute(IDevice device, IFunction function)
        {
            if (device == null)
            {
                return;
            }
            //コンフィグレーションドメインに繋がっているか確認
            IDeviceContainerConfiguration devConfig = DeviceContainerConfiguration;
            if (devConfig == null)
            {
                throw new InvalidOperationException(Draviria.IntegrationUI.Properties.Messages.ConfigurationIsNotAvailable);
            }

            devConfig.ExecuteFunction(device.SystemTag, function, device.DisplayName);
        }


        private void connectToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (this.selectDevice != null)
            {
                this.connect(this.selectDevice);
            }
        }

        private void disconnectToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (this.selectDevice != null)
            {
                this.disconnect(this.selectDevice);
            }
        }

        private void scanToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Needs both a selected device and a row index above 0 from the main pane.
            if (this.selectDevice != null && 0 < this.selectDeviceIndex)
            {
                this.scan(this.selectDevice, this.selectDeviceIndex);
            }
        }

        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (this.selectDevice != null)
            {
                this.delete(this.selectDevice);
            }
        }

        private void nameChangeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Renaming edits the row at selectDeviceIndex, so it also needs an index above 0.
            if (this.selectDevice != null && 0 < this.selectDeviceIndex)
            {
                this.nameChange(this.selectDevice, this.selectDeviceIndex);
            }
        }

        private void functionSetToolStripMenuItem_Click(object sender, EventArgs e)
        {
            IFunction func;
            // Dynamic menu entries carry their IFunction in Tag. An entry without one, or a sender
            // that is not a menu item, does nothing.
            ToolStripMenuItem menu = sender as ToolStripMenuItem;
            if (menu == null)
            {
                func = null;
            }
            else
            {
                func = menu.Tag as IFunction;
            }

            if (this.selectDevice != null && func != null)
            {
                this.functionExecute(this.selectDevice, func);
            }
        }


        /// <summary>
        /// Ends label editing. A null Label means the text was left unchanged, so nothing is
        /// written. An empty label is refused with a message and the edit is cancelled. Any other
        /// text becomes selectDevice.DisplayName.
        /// </summary>
        private void ConfigurationDisplay_AfterLabelEdit(object sender, LabelEditEventArgs e)
        {
            try
            {
                // ラベル編集モードオフ
                ConfigurationDisplay.Items[selectDeviceIndex].ListView.LabelEdit = false;
                if (e.Label != null && e.Label == "")
                {
                    MessageBox.Show(Draviria.IntegrationUI.Properties.Messages.DeviceNameNothing);
                    e.CancelEdit = true;
                    return;
                }
                if (e.Label != null && this.selectDevice != null)
                {
                    this.selectDevice.DisplayName = e.Label;
                    IUIFramework frame = this.UIFramework;
                    if (frame != null)
                    {
                        // Setting SelectedObject to null and then back to the device makes the
                        // framework see an assignment of a new value for the renamed device.
                        frame.SelectedObject = null;
                        frame.SelectedObject = this.selectDevice;
                    }
                }
            }
            catch (System.Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);
                // Any failure also cancels the edit, so the row keeps its old text.
                e.CancelEdit = true;
            }
        }

        /// <summary>
        /// Connect is available when a device is selected, not already connecting, and not locked
        /// for user operation. Disconnect below is the mirror case, requiring IsConnecting.
        /// </summary>
        CommandStates IConfigurationConnectCommand.GetCommandState()
        {
            if (this.selectDevice != null 
                && this.selectDevice.IsConnecting == false
                && this.selectDevice.UserOperationLock == false)
            {
                return CommandStates.Enabled;
            }
            return CommandStates.Disabled;
        }


        void IConfigurationConnectCommand.Execute()
        {
            if (this.selectDevice != null)
            {
                this.connect(this.selectDevice);
            }
        }

        CommandStates IConfigurationDisconnectCommand.GetCommandState()
        {
            if (this.selectDevice != null 
                && this.selectDevice.IsConnecting == true
                && this.selectDevice.UserOperationLock == false)
            {
                return CommandStates.Enabled;
            }
            return CommandStates.Disabled;
        }

        void IConfigurationDisconnectCommand.Execute()
        {
            if (this.selectDevice != null)
            {
                this.disconnect(this.selectDevice);
            }
        }

        /// <summary>
        /// Scan is enabled only for unlocked communications and gateways whose Information is
        /// present.
        /// </summary>
        CommandStates IConfigurationScanCommand.GetCommandState()
        {
            if (this.selectDevice != null 
                && this.selectDevice.Information != null
                && this.selectDevice.UserOperationLock == false)
            {
                if (this.selectDevice.Information.DeviceType == Draviria.Integration.DeviceTypes.Communication ||
                    this.selectDevice.Information.DeviceType == Draviria.Integration.DeviceTypes.Gateway)
                {
                    return CommandStates.Enabled;
                }
                else
                {
                    return CommandStates.Disabled;
                }
            }
            return CommandStates.Disabled;
        }

        void IConfigurationScanCommand.Execute()
        {
            if (this.selectDevice != null)
            {
                this.scan(this.selectDevice, this.selectDeviceIndex);
            }
        }

        /// <summary>
        /// Delete needs a device row, meaning an index above 1, which excludes the host and both
        /// placeholders.
        /// </summary>
        CommandStates IConfigurationDeleteCommand.GetCommandState()
        {
            if (this.selectDevice != null 
                && 1 < this.selectDeviceIndex
                && this.selectDevice.UserOperationLock == false)
            {
                return CommandStates.Enabled;
            }
            return CommandStates.Disabled;
        }

        void IConfigurationDeleteCommand.Execute()
        {
            if (this.selectDevice != null)
            {
                this.delete(this.selectDevice);
            }
        }

        /// <summary>
        /// Settings is always disabled, and its Execute does nothing.
        /// </summary>
        CommandStates IConfigurationSettingsCommand.GetCommandState()
        {
            CommandStates ret = CommandStates.Disabled;
            return ret;
        }

        void IConfigurationSettingsCommand.Execute()
        {
        }

        /// <summary>
        /// Returns the selected device's sub-functions in enumeration order, or an empty array when
        /// nothing is selected or the device is locked.
        /// </summary>
        IFunction[] IWizardCommand.GetCommands()
        {
            IList<IFunction> builtInFunctions;
            if (this.selectDevice == null 
                || (this.selectDevice != null && this.selectDevice.UserOperationLock == true))
            {
                builtInFunctions = new List<IFunction>();
            }
            else
            {
                builtInFunctions = this.selectDevice.Function.AllSubFunctions;
            }

            IFunction[] functions = new Function[builtInFunctions.Count];
            int i = 0;
            foreach (IFunction function in builtInFunctions)
            {
                functions[i++] = function;
            }
            return functions;
        }

        /// <summary>
        /// Every wizard function reports Enabled; selection and lock are checked only when the list
        /// is built in GetCommands.
        /// </summary>
        CommandStates IWizardCommand.GetCommandState(IFunction func)
        {
            return CommandStates.Enabled;
        }

        void IWizardCommand.Execute(IFunction func)
        {
            if (this.selectDevice != null && func != null)
            {
                this.functionExecute(this.selectDevice, func);
            }
        }

        /// <summary>
        /// Entering the main pane deselects the path pane and republishes the current selection.
        /// The path pane's handler ignores deselection, so selectDevice survives this step.
        /// </summary>
        private void ConfigurationDisplay_Enter(object sender, EventArgs e)
        {
            foreach (ListViewItem item in this.NetworkPassDisplay.Items)
            {
                item.Selected = false;
            }
            IUIFramework frame = UIFramework;
            if (null != frame) { frame.SelectedObject = this.selectDevice; }
        }

        /// <summary>
        /// Entering the path pane deselects the main pane. That raises
        /// ConfigurationDisplay_ItemSelectionChanged, which clears selectDevice and its index, so
        /// the value published here is null whenever a main-pane row had been selected.
        /// </summary>
        private void NetworkPassDisplay_Enter(object sender, EventArgs e)
        {
            foreach (ListViewItem item in this.ConfigurationDisplay.Items)
            {
                item.Selected = false;
            }
            IUIFramework frame = this.UIFramework;
            if (null != frame) { frame.SelectedObject = this.selectDevice; }
        }


        /// <summary>
        /// During an in-pane drag, leaving the pane starts auto-scroll toward the edge that was
        /// crossed, 50 pixels per tick. At a corner both axes scroll, and an axis whose edge was
        /// not crossed gets 0.
        /// </summary>
        private void ConfigurationDisplay_MouseLeave(object sender, EventArgs e)
        {
            // クリック中のマウス移動、主にドラッグ処理
            if ((sender as ConfigurationListview).DragStatus)
            {
                // Cursor.Position is in screen coordinates, so it is converted to the pane's
                // client space before comparing it with the client rectangle.
                Point temp = this.ConfigurationDisplay.PointToClient(System.Windows.Forms.Cursor.Position);
                if (temp.Y <= this.ConfigurationDisplay.ClientRectangle.Y)
                {
                    this.scrlly = -50;
                    if (false == this.scrollTimer.Enabled)
                    {
                        this.scrollTimer.Start();
                    }
                }
                else if (this.ConfigurationDisplay.ClientRectangle.Y + this.ConfigurationDisplay.ClientRectangle.Height <= temp.Y)
                {
                    this.scrlly = 50;
                    if (false == this.scrollTimer.Enabled)
                    {
                        this.scrollTimer.Start();
                    }
                }
                else
                {
                    this.scrlly = 0;
                }

                if (temp.X <= this.ConfigurationDisplay.ClientRectangle.X)
                {
                    this.scrllx = -50;
                    if (false == this.scrollTimer.Enabled)
                    {
                        this.scrollTimer.Start();
                    }
                }
                else if (this.ConfigurationDisplay.ClientRectangle.X + this.ConfigurationDisplay.ClientRectangle.Width <= temp.X)
                {
                    this.scrllx = 50;
                    if (false == this.scrollTimer.Enabled)
                    {
                        this.scrollTimer.Start();
                    }
                }
                else
                {
                    this.scrllx = 0;
                }

            }
        }

        private void ConfigurationDisplay_MouseEnter(object sender, EventArgs e)
        {
            // Re-entering the pane stops the auto-scroll and resets both steps.
            if (this.scrollTimer.Enabled)
            {
                scrllx = 0;
                scrlly = 0;
                this.scrollTimer.Stop();
            }
        }

        private void scrollTimer_Tick(object sender, EventArgs e)
        {
            // Each tick scrolls by the current steps and repaints the pane. Example: leaving past
            // the right edge gives steps (50, 0), that is 500 pixels per second at the 100 ms
            // interval set in Load.
            if (this.ConfigurationDisplay.Enabled)
            {
                ConfigurationDisplay.Scroll(scrllx, scrlly);
                this.ConfigurationDisplay.Invalidate();
            }
        }

        /// <summary>
        /// パラメータ設定画面を開く処理
        /// </summary>
        /// <remarks>
        /// 選択されている機器を元に、パラメータ設定コントロールを構築し、
        /// エディターとして開く
        /// </remarks>
        private void toolStripMenuItemParameterOpen_Click(object sender, EventArgs e)
        {
            // Reuses an open editor whose control is a ParameterSet for the same device and brings
            // it forward; otherwise a new one is created. The frame is assigned to the control
            // after OpenEditorWindow returns, and EndInit is called last. Errors are traced and
            // shown, not rethrown.
            try
            {
                IDevice device = this.selectDevice;
                if (device == null)
                {
                    return;
                }

                IUIFramework frame = this.UIFramework;
                if (frame == null)
                {
                    throw new InvalidOperationException(Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable);
                }

                IEditorFrame editor = null;
                foreach (IEditorFrame editor_ in frame.Editors)
                {
                    ParameterSet set = editor_.Control as ParameterSet;
                    if (set != null && set.Device == device)
                    {
                        editor = editor_;
                        break;
                    }
                }
                if (editor == null)
                {
                    // パラメータ設定コントロールを生成して登録する
                    ParameterSet paramset = new ParameterSet(device);
                    // The editor name is the enum member name "Parameter", then '#', then the
                    // device's display name.
                    String name = Draviria.Integration.IntegrationCommon.EnumEditorFrame.Parameter.ToString() + '#' + device.DisplayName;
                    editor = frame.OpenEditorWindow(name, paramset);
                    paramset.EditorFrame = editor;
                    editor.EndInit();
                }
                else
                {
                    editor.Activate();
                }
            }
            catch (System.Exception exc)
            {
                Tracing.TraceEventError(0, exc.Message);
                string mes = CommonResources.GetApplicationName(this.Site);
                MessageBox.Show(exc.Message, mes, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
            }
        }


        /// <summary>
        /// プログラム画面を開く処理
        /// </summary>
        /// <remarks>
        /// 選択されている機器を元に、プログラム編集コントロールを構築し、
        /// エディターとして開く
        /// </remarks>
        private void toolStripMenuItemProgramOpen_Click(object sender, EventArgs e)
        {
            // Opens the editor for the selected device's first program; when there are several,
            // only the first is used and the count is noted in the trace. An existing editor is
            // matched by the ProgramData it holds. This handler has no catch, so exceptions reach
            // the caller.
            IDevice device = this.selectDevice;
            if (device == null)
            {
                return;
            }

            IUIFramework frame = this.UIFramework;
            if (frame == null)
            {
                throw new InvalidOperationException(Draviria.IntegrationUI.Properties.Messages.UIFrameworkIsNotAvailable);
            }
            IProgramData prg = null;
            // A device without IDeviceData leaves prg null, and an open editor whose ProgramData
            // is null then counts as a match.
            IDeviceData dina = device.DeviceData as IDeviceData;
            if (dina != null)
            {
                IList<IProgramData> list = dina.Program;
                if (list == null || list.Count == 0)
                {
                    return;
                }
                if (1 < list.Count)
                {
                    Tracing.TraceEventInformation(0, "[ConfigurationWindow]The device has several profram. " + device.DisplayName);
                }
                prg = list[0];
            }

            IEditorFrame editor = null;
            foreach (IEditorFrame editor_ in frame.Editors)
            {
                IProgramEditorControl set = editor_.Control as IProgramEditorControl;
                if (set != null && set.ProgramData == prg)
                {
                    editor = editor_;
                    break;
                }
            }
            if (editor == null)
            {
                //コンフィグレーションより、デバイスのプログラム表示WinFormを選定する。

                ISyritiaConfigurationService config = (ISyritiaConfigurationService)this.ServiceProvider.GetService(typeof(ISyritiaConfigurationService));
                // The editor control type comes from configuration: the entry for this device's
                // information names an assembly and a type, which are loaded by name and created
                // by reflection. When there is no entry, nothing opens.
                ProgramConfigurationListItem item = ProgramConfigurationListItem.GetProgramConfiguration(config, device.Information);
                if (item == null)
                {
                    return;
                }

                System.Reflection.AssemblyName n = new System.Reflection.AssemblyName();
                n.Name = item.ControlAssemblyName;
                System.Reflection.Assembly a = System.Reflection.Assembly.Load(n);
                Control prgEditCtrl;
                if (a == null)
                {
                    prgEditCtrl = null;
                }
                else
                {
                    prgEditCtrl = a.CreateInstance(item.ControlType) as Control;
                }
                if (prgEditCtrl != null)
                {
                    if (prgEditCtrl is IProgramEditorControl)
                    {
                        IProgramEditorControl con = (IProgramEditorControl)prgEditCtrl;
                        // Device is set before CheckSupport is read, and an unsupported device
                        // stops with a message before any editor window is opened.
                        con.Device = device;
                        if (con.CheckSupport == false)
                        {
                            System.Windows.Forms.MessageBox.Show(Draviria.IntegrationUI.Properties.Strings.ProgramNotSupported, Draviria.IntegrationUI.Properties.Strings.DataTitle);
                            return;
                        }
                    }

                    // プログラム編集コントロールを登録する
                    String name = Draviria.Integration.IntegrationCommon.EnumEditorFrame.Program.ToString() + '#' + device.DisplayName;
                    // The name follows the parameter editor's format: "Program", then '#', then
                    // the display name.
                    editor = frame.OpenEditorWindow(name, prgEditCtrl);

                    if (prgEditCtrl is IProgramEditorControl)
                    {
                        IProgramEditorControl con = (IProgramEditorControl)prgEditCtrl;
                        // ProgramData and EditorFrame are set only after the window exists, and
                        // EndInit then completes the editor.
                        con.ProgramData = prg;
                        con.EditorFrame = editor;

                    }

                    editor.EndInit();
                }
            }
            else
            {
                editor.Activate();
            }
        }

    }
}
