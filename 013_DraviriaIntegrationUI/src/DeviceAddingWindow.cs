/*
 * Lets the user pick a communication device and an industrial device from catalog drop-downs and
 * adds them to the configuration as undoable transactions in this control's own transaction
 * domain. The Offline button then confirms them, while the Online buttons first connect them and
 * can upload parameters and a program before confirming. Each selection change undoes earlier
 * additions and re-adds the chosen devices, so mCommDevice and mIndustrialDevice hold the devices
 * from the latest additions. Choosing "AUTO" leads to a bus scan whose results arrive through the
 * ScanFinished event into mFoundDevices while mScanning is set. Services come from the editor
 * frame, so EditorFrame must be assigned before Load runs.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Syritia.ObjectStore;
using Syritia.UIFramework;

using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationDomain;
using Draviria.IntegrationUI.Properties;
using Draviria.IntegrationViews;
using Draviria.MotorProgrammingInfo;
using System.Threading;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// DeviceAddingWindowは、通信機器と産業機器を選択して追加するエディタコントロール
    /// </summary>
    public partial class DeviceAddingWindow : UserControl, IEditorControl, ITransactionProvider
    {
        #region ITransactionProvider メンバ

        /// <summary>
        /// Backing field created lazily by the TransactionDomain property; the Disposed handler
        /// reads this field directly, so disposal does not create a domain only to close it.
        /// </summary>
        private ITransactionDomain mTransactionDomain;

        /// <summary>
        /// 現在有効なITransactionDomainを取得します。
        /// </summary>
        public ITransactionDomain TransactionDomain
        {
            get
            {
                // Created on first access from the object store and then cached; while no object
                // store is available the getter returns null and tries again on the next access.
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

        #region IEditorControl メンバ

        /// <summary>
        /// The frame also serves as the IServiceProvider for every service lookup in this control,
        /// through the ServiceProvider property and in function_Click.
        /// </summary>
        private IEditorFrame mEditorFrame;

        /// <summary>
        /// エディタフレーム
        /// </summary>
        public IEditorFrame EditorFrame
        {
            get
            {
                return mEditorFrame;
            }
            set
            {
                // The setter dereferences the new value to set its caption, so the frame assigned
                // here must not be null.
                mEditorFrame = value;
                mEditorFrame.Caption = Strings.AddDevice;
            }
        }

        /// <summary>エディタサービスを取得します</summary>
        public IServiceProvider ServiceProvider
        {
            // Returns the frame itself, so until EditorFrame is set every service property below
            // yields null.
            get { return mEditorFrame; }
        }

        private IUIFramework mUIFramework;

        /// <summary>
        /// IUIFrameworkを取得
        /// </summary>
        protected IUIFramework UIFramework
        {
            get
            {
                IServiceProvider sp = ServiceProvider;
                // Cached on the first successful lookup; a null result is not cached, so a later
                // call asks the provider again.
                if (mUIFramework == null)
                {
                    if (sp != null)
                    {
                        mUIFramework = (IUIFramework)sp.GetService(typeof(IUIFramework));
                    }
                }
                return mUIFramework;
            }
        }

        private IObjectStore mObjectStore;

        /// <summary>
        /// IObjectStoreを取得
        /// </summary>
        protected IObjectStore ObjectStore
        {
            get
            {
                IServiceProvider sp = ServiceProvider;
                // Same lazy lookup as UIFramework; AddCommDevice and AddIndustrialDevice pass this
                // store to their commands, and the TransactionDomain property creates its domain
                // from it.
                if (mObjectStore == null)
                {
                    if (sp != null)
                    {
                        mObjectStore = (IObjectStore)sp.GetService(typeof(IObjectStore));
                    }
                }
                return mObjectStore;
            }
        }

        private IConfiguration mConfiguration;

        /// <summary>
        /// 構成データを取得
        /// </summary>
        protected IConfiguration Configuration
        {
            get
            {
                IServiceProvider sp = ServiceProvider;
                // Same lazy lookup; the connect, disconnect and scan code in the Online handlers
                // and ScanIndustrialDevice uses the mConfiguration field directly, which is filled
                // by the Configuration access in Load when ScanFinished is subscribed.
                if (mConfiguration == null)
                {
                    if (sp != null)
                    {
                        mConfiguration = (IConfiguration)sp.GetService(typeof(IConfiguration));
                    }
                }
                return mConfiguration;
            }
        }
        #endregion

        /// <summary>
        /// Resolved once in Load and read by the drop-down builders, the compatibility check in
        /// comboBox1_SelectionChangeCommitted and ScanControl.
        /// </summary>
        private IDeviceContainerCatalog mDeviceCatalog;

        /// <summary>使用するコミュニケーションデバイス</summary>
        private IDevice mCommDevice;

        /// <summary>使用する産業機器デバイス</summary>
        private IDevice mIndustrialDevice;

        /// <summary>デバイス検索結果</summary>
        private IList<ScanedDevice> mFoundDevices = new List<ScanedDevice>();

        /// <summary>コミュニケーションデバイスの機能変更を受け取るハンドラ</summary>
        private EventHandler<EventArgs> mCommFuncChangedHandler;

        /// <summary>検索中フラグ</summary>
        private bool mScanning = false;

        /// <summary>コンストラクタ</summary>
        public DeviceAddingWindow()
        {
            InitializeComponent();
            // The delegate is stored once so that every FunctionChanged subscribe and unsubscribe
            // in this control uses the same instance.
            mCommFuncChangedHandler = commDevice_FunctionChanged;
        }

        /// <summary>Disposedイベント</summary>
        private void DeviceAddingWindow_Disposed(object sender, EventArgs e)
        {
            // Registered in Load; any exception is only traced, so disposal of the control
            // continues.
            try
            {
                if (mTransactionDomain != null)
                {
                    // Closes this control's domain and, if the object store still names it as the
                    // current domain, clears that reference; nulling the field means a later
                    // TransactionDomain access would create a fresh domain.
                    mTransactionDomain.Close();
                    IObjectStore objectStore = ObjectStore;
                    if (objectStore != null && objectStore.CurrentTransactionDomain == mTransactionDomain)
                    {
                        objectStore.CurrentTransactionDomain = null;
                    }
                    mTransactionDomain = null;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0,
                    ex.Message + "\n" + ex.StackTrace);
            }
        }

        /// <summary>Loadイベント</summary>
        private void DeviceAddingWindow_Load(object sender, EventArgs e)
        {
            // Load requires EditorFrame to be set and the catalog service to be available, because
            // mDeviceCatalog is dereferenced right after this lookup.
            IServiceProvider sp = this.ServiceProvider;
            if (mDeviceCatalog == null)
            {
                if (sp != null)
                {
                    mDeviceCatalog = (IDeviceContainerCatalog)sp
                        .GetService(typeof(IDeviceContainerCatalog));
                }
            }

            // 通信機器のドロップダウンを作成
            if (mDeviceCatalog.Catalog.Communications.Count > 0)
            {
                // "AUTO" is put at index 0 of a non-empty list; the handlers and
                // ShowOnlineOtherButtonsState compare the combo text or selected item with this
                // literal to decide whether a scan is needed.
                comboBox1.Items.Add("AUTO");
                foreach (DeviceInformation di in mDeviceCatalog.Catalog.Communications)
                {
                    comboBox1.Items.Add(di);
                }
                comboBox1.SelectedIndex = 0;
            }

            // With an empty communication catalog neither AUTO nor any entry is added, so an item
            // count of zero is how an empty catalog is detected here and in
            // ShowOnlineOtherButtonsState.
            if (comboBox1.Items.Count == 0)
            {
                // 通信デバイスのカタログの件数が0以下の場合
                //「DTM を追加してください。」
                labelCommAttention.Text = Messages.NoCommunicationDTMs;
                pictureBoxWarn1.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
            }

            // 産業機器のドロップダウンを作成
            if (mDeviceCatalog.Catalog.Devices.Count > 0)
            {
                //コンボボックスの先頭に自動選択で渡される文字列"AUTO"を追加
                comboBox2.Items.Add("AUTO");
                foreach (DeviceInformation di in mDeviceCatalog.Catalog.Devices)
                {
                    comboBox2.Items.Add(di);
                }
                //コンボボックスの表示を「AUTO」に設定
                comboBox2.SelectedIndex = 0;
            }

            if (comboBox2.Items.Count == 0)
            {
                // DTMを追加してください。
                labelDevAttention.Text = Messages.NoDeviceDTMs;
                pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
            }

            // 通信デバイス、産業機器の選択状態によって各ボタンの表示状態を変更
            ShowOnlineOtherButtonsState();

            // イベント登録
            Configuration.ScanFinished += mConfiguration_ScanFinished;
            // The UndoneTransaction handler is what deletes devices from the configuration when
            // AddCommunication or AddDevice transactions undone by AddCommDevice,
            // AddIndustrialDevice or the Closing handler are reported.
            TransactionDomain.UndoneTransaction += TransactionDomain_UndoneTransaction;
            this.Disposed += DeviceAddingWindow_Disposed;
            // The Closing handler undoes whatever additions are still on the undo stack when the
            // frame closes.
            mEditorFrame.Closing += mEditorFrame_Closing;
        }

        /// <summary>Closingイベント</summary>
        private void mEditorFrame_Closing(object sender, CancelEventArgs e)
        {
            // 参照を解除
            if (mCommDevice != null)
            {
                // The locks taken when the devices were added are released first, even if the undo
                // below fails.
                mCommDevice.UserOperationLock = false;
            }
            if (mIndustrialDevice != null)
            {
                mIndustrialDevice.UserOperationLock = false;
            }

            // デバイスの取消し（Undo）で追加したデバイスを削除して終了する。
            try
            {
                // Undoes every transaction still on the undo stack, from the last index down to 0;
                // any exception is swallowed so the two references below are still cleared.
                for (int i = TransactionDomain.UndoStack.Count - 1; i >= 0; i--)
                {
                    TransactionDomain.Undo(TransactionDomain.UndoStack[i]);
                }
            }
            catch (Exception)
            {
                // 想定外
            }
            mCommDevice = null;
            mIndustrialDevice = null;
        }

        /// <summary>Undone</summary>
        private void TransactionDomain_UndoneTransaction(object sender, UndoRedoEventArgs e)
        {
            //"AddCommunication"で追加した通信機器を削除
            ITransaction t = e.Transaction;
            // The command names match the one searched for in AddIndustrialDevice. For an undone
            // AddCommunication, this control's FunctionChanged handler is removed before the
            // device is deleted, so the deleted device no longer updates buttons in groupBox1;
            // mCommDevice must still reference that device here.
            if (t != null && t.Command.CommandName == "AddCommunication")
            {
                mCommDevice.FunctionChanged -= mCommFuncChangedHandler;

                Configuration.DeleteDevice(mCommDevice);
                mCommDevice = null;
            }

            // "AddDevice"で追加した産業機器を削除
            if (t != null && t.Command.CommandName == "AddDevice")
            {
                // Deletes the undone industrial device; AddIndustrialDevice nulls the field again
                // after its own undo loop.
                Configuration.DeleteDevice(mIndustrialDevice);
                mIndustrialDevice = null;
            }
        }

        /// <summary>
        /// 産業機器プルダウンに選択されたデバイスが追加可能な通信機器をプルダウンへ設定
        /// </summary>
        private void UpdateDeviceDropDownList()
        {
            // Both selections are read before comboBox1 is cleared, because clearing drops the
            // communication selection that is restored afterwards.
            DeviceInformation diCom = comboBox1.SelectedItem as DeviceInformation;
            DeviceInformation diInd = comboBox2.SelectedItem as DeviceInformation;

            // With a concrete device selected, comboBox1 is rebuilt with AUTO plus only the
            // communication entries compatible with it; with AUTO or nothing selected, every
            // catalog communication entry is listed again.
            if (diInd != null)
            {
                comboBox1.Items.Clear();
                comboBox1.Items.Add("AUTO");
                comboBox1.Text = string.Empty;

                // 産業機器とバスカテゴリが一致する通信機器のみ出力
                string[] indCategories = diInd.BusCategoryIds;
                // Compatible means at least one bus category id is shared: a device listing two
                // ids matches an entry sharing either one, while an entry with an empty id array
                // never matches.
                foreach (DeviceInformation dev in mDeviceCatalog.Catalog.Communications)
                {
                    bool match = false;
                    string[] comCategories = dev.BusCategoryIds;
                    for (int i = 0; i < indCategories.Length; i++)
                    {
                        for (int j = 0; j < comCategories.Length; j++)
                        {
                            match |= indCategories[i] == comCategories[j];
                        }
                    }
                    if (match)
                    {
                        comboBox1.Items.Add(dev);
                    }
                }

                // 選択中だった通信機器を選択し直す
                if (diCom != null)
                {
                    // The previous selection is looked up by comparing each item with
                    // diCom.DisplayName; when nothing matches, index stays 0 and AUTO is selected.
                    int index = 0;
                    for (int i = 0; i < comboBox1.Items.Count; i++)
                    {
                        if (comboBox1.Items[i].Equals(diCom.DisplayName))
                        {
                            index = i;
                            break;
                        }
                    }
                    comboBox1.SelectedIndex = index;
                }

                // Three or more items mean AUTO plus at least two compatible entries: the protocol
                // warning is shown and both devices are removed until the user picks one.
                if (comboBox1.Items.Count >= 3)
                {
                    // 通信機器が複数ある場合はプロトコルの選択を促す
                    comboBox1.SelectedItem = diCom;
                    labelCommAttention.Text = Messages.ProtocolSelect;
                    pictureBoxWarn1.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                    // AddCommDevice(null) undoes every transaction and clears both device fields;
                    // AddIndustrialDevice(null) then clears mIndustrialDevice again and returns 0.
                    AddCommDevice(null);
                    AddIndustrialDevice(null);
                    return;
                }
                // Exactly two items mean one compatible entry besides AUTO, which is selected
                // here; setting SelectedIndex in code does not raise SelectionChangeCommitted, so
                // the caller adds the devices itself. When only AUTO remains, the method ends with
                // whatever selection the lookup above made, possibly none.
                if (comboBox1.Items.Count == 2)
                {
                    // 通信機器が1つだけの場合はそれを選択
                    comboBox1.SelectedIndex = 1;
                    return;
                }
            }
            else
            {
                // 両ドロップダウンの初期化
                comboBox1.Items.Clear();
                comboBox1.Text = string.Empty;

                comboBox1.Items.Add("AUTO");

                //全通信機器カタログ分出力
                foreach (DeviceInformation dev in mDeviceCatalog.Catalog.Communications)
                {
                    comboBox1.Items.Add(dev);
                }
                // Restores the previous communication item by reference; when diCom is null,
                // nothing is selected and comboBox2_SelectionChangeCommitted then selects index 0.
                comboBox1.SelectedItem = diCom;

                // The device warning is cleared in this branch since no concrete device is chosen.
                labelDevAttention.Text = string.Empty;
                pictureBoxWarn2.Image = null;
            }
        }

        /// <summary>
        /// ドロップダウンで選択された通信機器と産業機器を追加
        /// </summary>
        private void SetDeviceDTM()
        {
            // 追加結果
            int rei = 0;

            // ドロップダウン内で選択された通信機器をDeviceInformation型の変数に格納
            DeviceInformation diCom = comboBox1.SelectedItem as DeviceInformation;

            //ドロップダウン内で選択された産業機器をDeviceInformation型の変数に格納
            DeviceInformation diInd = comboBox2.SelectedItem as DeviceInformation;

            // The communication device is re-added only when the selection is not yet represented:
            // no selection, no current device, or a current device whose Uuid or DeviceTypeId
            // differs from the selected entry. Re-adding undoes all earlier transactions,
            // including the industrial device.
            if (diCom == null ||
              mCommDevice == null ||
              mCommDevice.Information.Uuid != diCom.Uuid ||
              mCommDevice.Information.DeviceTypeId != diCom.DeviceTypeId)
            {
                if (rei == 0)
                {
                    // 通信機器の追加
                    rei = AddCommDevice(diCom);
                    // Codes from AddCommDevice: 0 clears the warning, 1 means the configuration
                    // refused the addition, 2 means an exception occurred; any other value leaves
                    // the label untouched.
                    switch (rei)
                    {
                        case 0:
                            labelCommAttention.Text = string.Empty;
                            pictureBoxWarn1.Image = null;
                            break;
                        case 1:
                            labelCommAttention.Text = Messages.AddingCommunicationNotAllowed;
                            pictureBoxWarn1.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                            break;
                        case 2:
                            labelCommAttention.Text = Messages.AddingCommunicationFailed;
                            pictureBoxWarn1.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                            break;
                        default:
                            break;
                    }
                }
            }

            // The industrial device is added when the communication step succeeded or was skipped;
            // AddIndustrialDevice undoes the earlier AddDevice transaction first, so the device is
            // replaced even when the communication device is kept.
            if (rei == 0)
            {
                // 産業機器の追加
                rei = AddIndustrialDevice(diInd);

                // Codes from AddIndustrialDevice: 1 means no communication device, 2 means the
                // configuration refused it, 3 means an exception occurred.
                switch (rei)
                {
                    case 0:
                        labelDevAttention.Text = string.Empty;
                        pictureBoxWarn2.Image = null;
                        break;
                    case 1:
                        labelDevAttention.Text = Messages.NoCommunicationsForDevice;
                        pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                        break;
                    case 2:
                        labelDevAttention.Text = Messages.AddingDeviceNotAllowed;
                        pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                        break;
                    case 3:
                        labelDevAttention.Text = Messages.AddingDeviceFailed;
                        pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                        break;
                    default:
                        break;
                }
            }

            // 通信機器の機能のボタン表示状態を切り替え
            ShowCommFunctionButtonsState(mCommDevice);

            // 産業機器の情報を表示
            ShowDeviceDescription(mIndustrialDevice);

            //最終的なボタンの状態を切り替え
            ShowOnlineOtherButtonsState();
        }

        /// <summary>産業機器切り替え時の処理</summary>
        private void comboBox2_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // プログレスバー表示
            this.UseWaitCursor = true;
            // The marquee, the wait cursor and the disabled control cover the whole synchronous
            // update and are reset at the end of the handler.
            progressBarOnline.Style = ProgressBarStyle.Marquee;
            progressBarOnline.MarqueeAnimationSpeed = 100;

            // このフォーム上の操作を不可にする。
            this.Enabled = false;

            // 選択した産業機器を反映して通信機器プルダウンを更新
            UpdateDeviceDropDownList();

            // SelectedIndex is -1 only when the rebuilt list kept no selection; selecting AUTO
            // here in code does not raise SelectionChangeCommitted, so no device is added on this
            // path.
            if (comboBox1.SelectedIndex == -1)
            {
                comboBox1.SelectedIndex = 0;
            }
            else
            {
                // 産業機器プルダウンと通信機器の情報から、
                // 追加する通信機器及び産業機器を定義して追加
                SetDeviceDTM();
            }

            // フォームを操作可能化
            this.Enabled = true;
            // プログレスバー非表示
            progressBarOnline.MarqueeAnimationSpeed = 0;
            progressBarOnline.Style = ProgressBarStyle.Blocks;
            progressBarOnline.Value = 0;
            this.UseWaitCursor = false;
        }

        /// <summary>通信機器プルダウン切り替え時の処理</summary>
        private void comboBox1_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // プログレスバー表示
            this.UseWaitCursor = true;
            // Same busy display as in the industrial device drop-down handler, reset at the end of
            // this handler.
            progressBarOnline.Style = ProgressBarStyle.Marquee;
            progressBarOnline.MarqueeAnimationSpeed = 100;

            // このフォーム上の操作を不可にする。
            this.Enabled = false;

            // 通信機器プルダウンで選択した通信機器をDeviceInformation型の変数に格納
            DeviceInformation diCom = comboBox1.SelectedItem as DeviceInformation;

            // 通信機器プルダウンから取得した通信機器情報を元に通信機器を再生成する
            int rei = AddCommDevice(diCom);
            // AddCommDevice first undoes all earlier additions, so the industrial device is gone
            // after this call and is re-added below only when a concrete one is selected.
            switch (rei)
            {
                case 0:
                    labelCommAttention.Text = string.Empty;
                    pictureBoxWarn1.Image = null;

                    break;
                case 1:
                    labelCommAttention.Text = Messages.AddingCommunicationNotAllowed;
                    pictureBoxWarn1.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();

                    break;
                case 2:
                    labelCommAttention.Text = Messages.AddingCommunicationFailed;
                    pictureBoxWarn1.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();

                    break;
            }

            // 通信機器の機能のボタン表示状態を切り替え。
            ShowCommFunctionButtonsState(mCommDevice);

            // flag records whether the device side is usable; when it ends false, the device
            // warning icon is shown below.
            bool flag = false;

            // With the device drop-down on AUTO nothing is added; flag only tells whether any
            // catalog device shares a bus category with the chosen communication entry, so a later
            // scan could find something.
            if (mCommDevice != null && comboBox2.Text == "AUTO")
            {
                labelDevAttention.Text = string.Empty;

                // 通信機器とバスカテゴリが一致する産業機器があるか調べる
                string[] comCategories = diCom.BusCategoryIds;
                // mCommDevice is non-null here only if diCom was non-null, because
                // AddCommDevice(null) returns with the field cleared.
                foreach (DeviceInformation diInd in mDeviceCatalog.Catalog.Devices)
                {
                    string[] indCategories = diInd.BusCategoryIds;
                    for (int i = 0; i < comCategories.Length; i++)
                    {
                        for (int j = 0; j < indCategories.Length; j++)
                        {
                            flag |= comCategories[i] == indCategories[j];
                        }
                    }
                }
            }
            else if (mCommDevice != null && comboBox2.Text != "AUTO")
            {
                // 産業機器プルダウンから取得した産業機器情報を元に産業機器を再生成
                DeviceInformation diInd = comboBox2.SelectedItem as DeviceInformation;

                // The industrial device is re-added only if the communication addition returned 0;
                // on success the nested block refreshes the display, re-enables the control early
                // and sets flag, and the shared tail below repeats the same reset.
                if (rei == 0)
                {
                    // 産業機器の追加
                    rei = AddIndustrialDevice(diInd);

                    switch (rei)
                    {
                        case 0:
                            labelDevAttention.Text = string.Empty;
                            pictureBoxWarn2.Image = null;
                            break;
                        case 1:
                            labelDevAttention.Text = Messages.NoCommunicationsForDevice;
                            pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                            break;
                        case 2:
                            labelDevAttention.Text = Messages.AddingDeviceNotAllowed;
                            pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                            break;
                        case 3:
                            labelDevAttention.Text = Messages.AddingDeviceFailed;
                            pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                            break;
                    }

                    if (rei == 0)
                    {
                        // 通信機器の機能のボタン表示状態を切り替え
                        ShowCommFunctionButtonsState(mCommDevice);

                        // 産業機器の情報を表示
                        ShowDeviceDescription(mIndustrialDevice);

                        // 最終的なボタンの状態を切り替え
                        ShowOnlineOtherButtonsState();

                        // フォームを操作可能化
                        this.Enabled = true;

                        // プログレスバー非表示
                        progressBarOnline.MarqueeAnimationSpeed = 0;
                        progressBarOnline.Style = ProgressBarStyle.Blocks;
                        progressBarOnline.Value = 0;
                        this.UseWaitCursor = false;
                        flag = true;
                    }
                }
            }
            else
            {
                // Without a communication device flag is set, so no device warning is added on top
                // of the communication warning already shown.
                flag = true;
            }

            if (flag == false)
            {
                // A message already written by a failed addition above is kept; only an empty
                // label gets the generic no-compatible-device message, for example AUTO with no
                // catalog device sharing a bus category.
                if (labelDevAttention.Text == string.Empty)
                {
                    // 「追加可能な産業機器（モータ）が存在しないため、追加できません。」
                    labelDevAttention.Text = Messages.NoDevicesForCommunication;
                }
                pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
            }
            else
            {
                labelDevAttention.Text = string.Empty;
                pictureBoxWarn2.Image = null;
            }

            // 産業機器と通信の選択状態でボタンの状態を切り替え
            ShowOnlineOtherButtonsState();

            // An empty device catalog overrides whatever was written above with the add-DTM
            // message.
            if (comboBox2.Items.Count == 0)
            {
                // 「DTM を追加してください。」
                labelDevAttention.Text = Messages.NoDeviceDTMs;
                pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
            }

            // フォームを操作可能化
            this.Enabled = true;

            // プログレスバー非表示
            progressBarOnline.MarqueeAnimationSpeed = 0;
            progressBarOnline.Style = ProgressBarStyle.Blocks;
            progressBarOnline.Value = 0;
            this.UseWaitCursor = false;
        }

        /// <summary>コミュニケーションデバイスの機能変更時の処理</summary>
        private void commDevice_FunctionChanged(Object sender, EventArgs e)
        {
            System.Collections.Generic.IList<IFunction> functions;

            // 機能とボタンの状態を更新する
            IDevice dev = sender as IDevice;
            // Buttons created by ShowCommFunctionButtonsState are named after their function, so
            // the key lookup finds the button for each function and copies its Enabled state;
            // functions without a button are skipped.
            functions = dev.Function.AllSubFunctions;
            foreach (IFunction f in functions)
            {
                if (groupBox1.Controls.ContainsKey(f.Name))
                {
                    //有効、無効を切り替え
                    groupBox1.Controls[f.Name].Enabled = f.Enabled;
                }
            }
        }

        /// <summary>ボタンに対応する機能を実行する</summary>
        private void function_Click(object sender, EventArgs e)
        {
            // The button's Tag holds the IFunction it was created for; the function runs against
            // the current communication device through the device container configuration service,
            // and nothing happens if that service is missing.
            Button btn = sender as Button;
            IFunction function = btn.Tag as IFunction;
            IDeviceContainerConfiguration deviceContainerConfiguration = null;
            IServiceProvider sp = this.EditorFrame;
            if (sp != null)
            {
                deviceContainerConfiguration = (IDeviceContainerConfiguration)sp.GetService(typeof(IDeviceContainerConfiguration));
            }

            if (deviceContainerConfiguration != null)
            {
                deviceContainerConfiguration.ExecuteFunction(mCommDevice.SystemTag, function, mCommDevice.DisplayName);
            }
        }
        /// <summary>キャンセルボタン</summary>
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            // Cancelling confirms nothing: unlike the Offline and Online handlers,
            // ClearTransactions is not called before closing.
            mEditorFrame.Close();
        }
        /// <summary>OFFLINEボタン押下時の処理</summary>
        private void buttonOffline_Click(object sender, EventArgs e)
        {
            // 追加されたデバイスを確定する。
            TransactionDomain.ClearTransactions();

            // アンロック
            if (mCommDevice != null)
            {
                // Unlocking follows ClearTransactions, and the device view is opened only when an
                // industrial device was added; with only a communication device the frame just
                // closes.
                mCommDevice.UserOperationLock = false;
            }
            if (mIndustrialDevice != null)
            {
                mIndustrialDevice.UserOperationLock = false;
                ShowDeviceViewWindow(mIndustrialDevice);
            }


            // 終わり
            mEditorFrame.Close();
        }
        /// <summary>ONLINEボタン押下時の処理</summary>
        private void buttonOnline_Click(object sender, EventArgs e)
        {
            // プログレスバー表示
            this.UseWaitCursor = true;
            progressBarOnline.Style = ProgressBarStyle.Marquee;
            progressBarOnline.MarqueeAnimationSpeed = 100;

            // このフォーム上の操作を不可にする
            this.Enabled = false;

            // The outer try only makes sure the busy display is reset; the inner try turns every
            // failure, including those thrown on purpose below, into a disconnect without a
            // message box.
            try
            {
                ScanedDevice device;
                int rei;
                Stopwatch sw;

                // When either drop-down shows AUTO, ScanControl runs with the current devices; it
                // scans only if one of them is missing and returns null when both exist or nothing
                // new is found.
                try
                {
                    // AUTOを選択した場合は検索処理を行う。
                    if (comboBox1.Text == "AUTO" || comboBox2.Text == "AUTO")
                    {
                        // デバイス検索
                        device = ScanControl(mCommDevice, mIndustrialDevice);

                        // デバイスが見つかった時は、産業機器を追加する。
                        if (device != null)
                        {
                            // Codes 1 to 3 set the device warning and throw, so the catch block
                            // disconnects whatever was connected.
                            rei = AddIndustrialDevice(device.DeviceInformation);
                            switch (rei)
                            {
                                case 0:
                                    labelDevAttention.Text = string.Empty;
                                    pictureBoxWarn2.Image = null;
                                    break;
                                case 1:
                                    labelDevAttention.Text = Messages.NoCommunicationsForDevice;
                                    pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                                    throw new ApplicationException("NoCommunicationsForDevice");
                                case 2:
                                    labelDevAttention.Text = Messages.AddingDeviceNotAllowed;
                                    pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                                    throw new ApplicationException("AddingDeviceNotAllowed");
                                case 3:
                                    labelDevAttention.Text = Messages.AddingDeviceFailed;
                                    pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                                    throw new ApplicationException("AddingDeviceFailed");
                                default:
                                    break;
                            }

                            // The scan result's bus information is copied onto the newly added
                            // industrial device.
                            mIndustrialDevice.BusInformationXml = device.BusInformation;
                        }
                    }
                    // Without both devices, for example after an AUTO scan that found nothing, the
                    // handler ends without connecting.
                    if (mCommDevice != null && mIndustrialDevice != null)
                    {
                        mConfiguration.Connect(mCommDevice);
                        mConfiguration.Connect(mIndustrialDevice);

                        // Polls every 200 ms for up to 3000 ms on the UI thread: if both report
                        // connected after 500 ms, the loop exits at the check after the third
                        // sleep, around 600 ms; otherwise it gives up after about 15 sleeps.
                        sw = new Stopwatch();
                        sw.Start();
                        // 接続処理。接続が終わるまでに3秒待つ
                        while ((!mCommDevice.IsConnected || !mIndustrialDevice.IsConnected)
                            && sw.ElapsedMilliseconds < 3000)
                        {
                            Thread.Sleep(200);
                        }
                        sw.Stop();

                        // Only when both devices are connected are the additions confirmed with
                        // ClearTransactions, the locks released and the device view opened before
                        // the frame closes.
                        if (mCommDevice.IsConnected && mIndustrialDevice.IsConnected)
                        {
                            // 接続に成功

                            // 追加したデバイスを確定する
                            TransactionDomain.ClearTransactions();

                            // ユーザロックを解除
                            mCommDevice.UserOperationLock = false;
                            mIndustrialDevice.UserOperationLock = false;

                            ShowDeviceViewWindow(mIndustrialDevice);
                            mEditorFrame.Close();
                        }
                        else
                        {
                            // 接続に失敗
                            throw new ApplicationException("connecting failed.");
                        }
                    }
                }
                catch (Exception)
                {
                    // 失敗したら、接続解除

                    // 産業機器
                    if (mIndustrialDevice != null && mIndustrialDevice.IsConnected)
                    {
                        // Cleanup disconnects the industrial device, then the communication device
                        // only when none of its children is still connected, so a communication
                        // device with other connected devices stays online.
                        mConfiguration.Disconnect(mIndustrialDevice);
                    }

                    // 通信機器
                    if (mCommDevice != null && mCommDevice.IsConnected)
                    {
                        // f becomes true as soon as any child reports IsConnected; with no
                        // children it stays false and the device is disconnected.
                        bool f = false;
                        foreach (IDevice c in mCommDevice.Children)
                        {
                            f = f || c.IsConnected;
                        }

                        if (f == false)
                        {
                            mConfiguration.Disconnect(mCommDevice);
                        }
                    }
                }
            }
            finally
            {
                // プログレスバー非表示
                this.Enabled = true;
                progressBarOnline.MarqueeAnimationSpeed = 0;
                progressBarOnline.Style = ProgressBarStyle.Blocks;
                progressBarOnline.Value = 0;
                this.UseWaitCursor = false;
            }
        }

        /// <summary>ONLINE（読込）ボタン押下時の処理</summary>
        private void buttonOnlineRead_Click(object sender, EventArgs e)
        {
            // プログレスバー表示
            this.UseWaitCursor = true;
            progressBarOnline.Style = ProgressBarStyle.Marquee;
            progressBarOnline.MarqueeAnimationSpeed = 100;

            // このフォーム上の操作を不可にする
            this.Enabled = false;

            // Same flow as buttonOnline_Click, with the uploads chosen by the check boxes
            // performed after a successful connection.
            try
            {
                ScanedDevice device;
                int rei;
                Stopwatch sw;

                try
                {
                    // AUTOを選択した場合は検索処理を行う。
                    if (comboBox1.Text == "AUTO" || comboBox2.Text == "AUTO")
                    {
                        // デバイス検索
                        device = ScanControl(mCommDevice, mIndustrialDevice);

                        // デバイスが見つかった時は、産業機器を追加する。
                        if (device != null)
                        {
                            rei = AddIndustrialDevice(device.DeviceInformation);
                            switch (rei)
                            {
                                case 0:
                                    labelDevAttention.Text = string.Empty;
                                    pictureBoxWarn2.Image = null;
                                    break;
                                case 1:
                                    labelDevAttention.Text = Messages.NoCommunicationsForDevice;
                                    pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                                    throw new ApplicationException("NoCommunicationsForDevice");
                                case 2:
                                    labelDevAttention.Text = Messages.AddingDeviceNotAllowed;
                                    pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                                    throw new ApplicationException("AddingDeviceNotAllowed");
                                case 3:
                                    labelDevAttention.Text = Messages.AddingDeviceFailed;
                                    pictureBoxWarn2.Image = CommonResources.GetWarningIcon(ServiceProvider).ToBitmap();
                                    throw new ApplicationException("AddingDeviceFailed");
                                default:
                                    break;
                            }

                            mIndustrialDevice.BusInformationXml = device.BusInformation;
                        }
                    }

                    if (mCommDevice != null && mIndustrialDevice != null)
                    {
                        mConfiguration.Connect(mCommDevice);
                        mConfiguration.Connect(mIndustrialDevice);

                        sw = new Stopwatch();
                        sw.Start();
                        // 接続処理。接続が終わるまでに3秒待つ
                        while ((!mCommDevice.IsConnected || !mIndustrialDevice.IsConnected)
                            && sw.ElapsedMilliseconds < 3000)
                        {
                            Thread.Sleep(200);
                        }
                        sw.Stop();

                        if (mCommDevice.IsConnected && mIndustrialDevice.IsConnected)
                        {
                            // 接続に成功

                            // 追加したデバイスを確定する
                            TransactionDomain.ClearTransactions();

                            // The uploads run after ClearTransactions, so if one of them throws,
                            // the catch block disconnects the devices although their additions
                            // have already been confirmed.
                            if (checkBox1.Checked)
                            {
                                // 全パラメータアップロード
                                UploadAllParameters();
                            }
                            // When both boxes are checked, parameters are uploaded before the
                            // program.
                            if (checkBox2.Checked)
                            {
                                // プログラムアップロード
                                UploadPrograms();
                            }

                            // ユーザロックを解除
                            mCommDevice.UserOperationLock = false;
                            mIndustrialDevice.UserOperationLock = false;

                            ShowDeviceViewWindow(mIndustrialDevice);
                            mEditorFrame.Close();
                        }
                        else
                        {
                            // 接続に失敗
                            throw new ApplicationException("connecting failed.");
                        }
                    }
                }
                catch (Exception)
                {
                    // 失敗したら、接続解除

                    // 産業機器
                    if (mIndustrialDevice != null && mIndustrialDevice.IsConnected)
                    {
                        mConfiguration.Disconnect(mIndustrialDevice);
                    }

                    // 通信機器
                    if (mCommDevice != null && mCommDevice.IsConnected)
                    {
                        bool f = false;
                        foreach (IDevice c in mCommDevice.Children)
                        {
                            f = f || c.IsConnected;
                        }

                        if (f == false)
                        {
                            mConfiguration.Disconnect(mCommDevice);
                        }
                    }
                }
            }
            finally
            {
                // プログレスバー非表示
                this.Enabled = true;
                progressBarOnline.MarqueeAnimationSpeed = 0;
                progressBarOnline.Style = ProgressBarStyle.Blocks;
                progressBarOnline.Value = 0;
                this.UseWaitCursor = false;
            }
        }

        /// <summary>デバイススキャン時の処理</summary>
        private void mConfiguration_ScanFinished(object sender, ScanFinishedEventArgs e)
        {
            // 不要イベントを排除（デバイス設定の削除のトランザクション時にも発生する。）
            if (!mScanning)
            {
                // mScanning is set only by ScanIndustrialDevice, so results are taken only while
                // this control has a scan pending.
                return;
            }

            // The earlier results are replaced by a copy of the event's list, and clearing
            // mScanning marks the scan as delivered; ScanControl reads mFoundDevices after the
            // progress dialog closes.
            mFoundDevices.Clear();
            for (int i = 0; i < e.ScanedDevice.Count; i++)
            {
                mFoundDevices.Add(e.ScanedDevice[i]);
            }
            mScanning = false;
        }

        /// <summary>「パラメータ」チェック変更時</summary>
        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            // buttonOnlineRead is enabled exactly when at least one upload is chosen; this runs
            // whatever the button state, so checking a box enables it even in state 3 of
            // ShowOnlineOtherButtonsState.
            if (checkBox1.Checked || checkBox2.Checked)
            {
                buttonOnlineRead.Enabled = true;
            }
            else
            {
                buttonOnlineRead.Enabled = false;
            }
        }

        /// <summary>「プログラム」チェック変更時</summary>
        private void checkBox2_CheckedChanged(object sender, EventArgs e)
        {
            // Same rule as checkBox1_CheckedChanged, so either box toggles the button the same
            // way.
            if (checkBox1.Checked || checkBox2.Checked)
            {
                buttonOnlineRead.Enabled = true;
            }
            else
            {
                buttonOnlineRead.Enabled = false;
            }
        }

        /// <summary>ONLINEボタンエリア表示切り替え</summary>
        private void ShowOnlineOtherButtonsState()
        {
            // ボタンの表示状態
            int state = 0;

            //プルダウンの選択確定のため
            if (comboBox1.SelectedItem == null && comboBox1.Items.Count != 0)
            {
                // An empty selection in a non-empty list is replaced by index 0, so the ToString
                // calls below have an item to work on.
                comboBox1.SelectedIndex = 0;
            }

            if (comboBox2.SelectedItem == null && comboBox2.Items.Count != 0)
            {
                comboBox2.SelectedIndex = 0;
            }

            // States: 0 hides the three buttons when either list is empty; 1 means concrete
            // entries on both sides with both devices added; 2 means the device side on AUTO with
            // the communication side on AUTO or added; 3 covers everything else.
            if (comboBox1.Items.Count == 0 || comboBox2.Items.Count == 0)
            {
                // 通信機器、産業機器のDTMが存在しない場合
                state = 0;
            }
            else if (comboBox1.SelectedItem.ToString() != "AUTO" && mCommDevice != null
                && comboBox2.SelectedItem.ToString() != "AUTO" && mIndustrialDevice != null)
            {
                // 通信／産業機器 両方選択
                state = 1;
            }
            else if ((comboBox1.SelectedItem.ToString() == "AUTO" || mCommDevice != null)
                && comboBox2.SelectedItem.ToString() == "AUTO")
            {
                // 産業機器をAUTOで検索
                state = 2;
            }
            else
            {
                // Example: communication on AUTO with a concrete device fails both earlier tests
                // and lands here, as does a concrete selection whose addition failed; all buttons
                // are then shown but disabled.
                state = 3;
            }

            switch (state)
            {
                case 0:
                    buttonOnlineRead.Visible = false;
                    buttonOnline.Visible = false;
                    buttonOffline.Visible = false;
                    break;
                case 1:
                    buttonOnlineRead.Visible = true;
                    buttonOnline.Visible = true;
                    buttonOffline.Visible = true;
                    // The reading Online button also needs at least one upload check box.
                    if (checkBox1.Checked || checkBox2.Checked)
                    {
                        buttonOnlineRead.Enabled = true;
                    }
                    else
                    {
                        buttonOnlineRead.Enabled = false;
                    }
                    buttonOnline.Enabled = true;
                    buttonOffline.Enabled = true;
                    break;
                case 2:
                    buttonOnlineRead.Visible = true;
                    buttonOnline.Visible = true;
                    buttonOffline.Visible = true;
                    if (checkBox1.Checked || checkBox2.Checked)
                    {
                        buttonOnlineRead.Enabled = true;
                    }
                    else
                    {
                        buttonOnlineRead.Enabled = false;
                    }
                    buttonOnline.Enabled = true;
                    // Offline stays disabled in state 2 because no industrial device has been
                    // added, while the Online buttons can scan for one.
                    buttonOffline.Enabled = false;
                    break;
                default:
                    buttonOnlineRead.Visible = true;
                    buttonOnline.Visible = true;
                    buttonOffline.Visible = true;
                    buttonOnlineRead.Enabled = false;
                    buttonOnline.Enabled = false;
                    buttonOffline.Enabled = false;
                    break;
            }
        }

        /// <summary>通信機器の機能用ボタン表示切り替え</summary>
        private void ShowCommFunctionButtonsState(IDevice commDevice)
        {
            // 通信機器の範囲の機能ボタンを削除
            int Max = groupBox1.Controls.Count;

            // Walks backwards so RemoveAt does not shift controls still to visit; the exact-type
            // test removes only plain Button instances, which in groupBox1 are the function
            // buttons added below, since the designer puts none there.
            for (int i = Max - 1; i >= 0; i--)
            {
                if (groupBox1.Controls[i].GetType() == typeof(Button))  //ボタンなら
                {
                    groupBox1.Controls.RemoveAt(i); //ボタンを消します
                }
            }

            // With a null device only the removal happens; in both cases groupBox1 may change size
            // and panelDeviceOther is then moved to its bottom edge.
            if (commDevice != null)
            {
                // 機能をリストアップ
                IList<IFunction> functions = commDevice.Function.AllSubFunctions;

                // 通信機器の範囲を拡張
                groupBox1.AutoSize = true;

                // 機能ボタン表示座標用の変数
                int a = comboBox1.Top;
                // a and b are the next y positions of the two button columns, both starting at the
                // top of comboBox1 and advancing 40 px per button.
                int b = comboBox1.Top;

                foreach (IFunction f in functions)
                {
                    if (!f.Hidden)
                    {
                        if (f.Type == FunctionTypes.ActionButtonNormal)
                        {
                            // Normal action buttons are shown only for functions the device
                            // accepts through DecisionCommFunction.
                            if (commDevice.DecisionCommFunction(f) == false)
                            {
                                continue;
                            }

                            Button btn = new Button();

                            btn.Name = f.Name;
                            btn.Text = f.Label;
                            btn.Tag = f;

                            btn.Click -= function_Click;
                            btn.Click += function_Click;

                            btn.AutoSize = false;
                            btn.Width = 190;
                            btn.AutoEllipsis = true;
                            // Example: with comboBox1.Right at 200, normal buttons sit at x 220
                            // with width 190 and end at 410, while plain action buttons sit at x
                            // 420, leaving a 10 px gap.
                            btn.Location = new Point(comboBox1.Right + 20, a);
                            btn.Enabled = f.Enabled;

                            a = a + 40;

                            groupBox1.Controls.Add(btn);
                        }
                        else if (f.Type == FunctionTypes.ActionButton)
                        {
                            Button btn = new Button();

                            btn.Name = f.Name;
                            btn.Text = f.Label;
                            btn.Tag = f;

                            btn.Click -= function_Click;
                            btn.Click += function_Click;

                            btn.AutoSize = false;
                            btn.Width = 75;
                            btn.AutoEllipsis = true;
                            btn.Location = new Point(comboBox1.Right + 220, b);
                            btn.Enabled = f.Enabled;

                            b = b + 40;

                            groupBox1.Controls.Add(btn);
                        }

                        // 機能更新イベントを受けれるようにする。
                        commDevice.FunctionChanged -= mCommFuncChangedHandler;
                        // Re-subscribing for each visible function still leaves one subscription,
                        // because the stored delegate is removed before it is added; a visible
                        // function of another type gets no button but still reaches this step.
                        commDevice.FunctionChanged += mCommFuncChangedHandler;
                    }
                }
            }

            // 産業機器の範囲を通信機器の範囲の下に移動
            panelDeviceOther.Location = new Point(panelDeviceOther.Left, groupBox1.Bottom);
        }

        /// <summary>産業機器の情報表示制御</summary>
        private void ShowDeviceDescription(IDevice industrialDevice)
        {
            if (industrialDevice != null)
            {
                String descriptionString =
                    Strings.DeviceAttributeName + industrialDevice.DisplayName + "\n" +
                    industrialDevice.DeviceTypeInformation;

                // The semicolon-separated DeviceTypeInformation is split onto separate lines in
                // the read-only text box.
                richTextBox1.Text = descriptionString.Replace(';', '\n');

                pictureBox1.Image = industrialDevice.Information.DeviceIcon.ToBitmap();

                // 産業機器がプログラム可能かどうか
                if (industrialDevice.Programable)
                {
                    // The program upload box is usable only for programmable devices; with a null
                    // device its enabled state is left as it was.
                    checkBox2.Enabled = true;
                }
                else
                {
                    checkBox2.Enabled = false;
                }
            }
            else
            {
                richTextBox1.Text = string.Empty;
                pictureBox1.Image = null;
            }
        }

        /// <summary>通信機器新規追加</summary>
        /// <param name="di">追加するデバイス情報</param>
        /// <returns>成功した場合0、追加できない場合1、エラーの場合2 を返す</returns>
        private int AddCommDevice(IDeviceInformation di)
        {
            // Every call, even with null, starts by undoing the whole undo stack and dropping both
            // device references, so choosing a communication entry also removes the industrial
            // device.
            int rst = 0;
            try
            {
                // 追加済みの通信機器を削除
                for (int i = TransactionDomain.UndoStack.Count - 1; i >= 0; i--)
                {
                    TransactionDomain.Undo(TransactionDomain.UndoStack[i]);
                }

                // ユーザロックを解除して参照を解放
                if (mCommDevice != null)
                {
                    mCommDevice.UserOperationLock = false;
                }
                // Both fields are nulled even when the undo handler already did so, because a
                // reused device from the branch below is not on the undo stack and would otherwise
                // stay referenced.
                mCommDevice = null;
                mIndustrialDevice = null;

                // 引数に通信機器がない場合は、成功を返して終了
                if (di == null)
                {
                    return rst;
                }

                // 仮想デバイスコンテナの場合は登録済みの通信機器を使用する
                if (di.Uuid.CompareTo("{f3cdb5b2-9791-4f31-96a9-c81fc478252d}") == 0)
                {
                    // For the fixed Uuid compared here, the catalog entry is not added; an
                    // existing communication device with the same DeviceTypeId is reused and
                    // locked instead, without a transaction. If none matches, the normal add path
                    // below is tried.
                    foreach (IDevice dev in Configuration.Communications)
                    {
                        if (di.DeviceTypeId.CompareTo(dev.Information.DeviceTypeId) == 0)
                        {
                            mCommDevice = dev;
                            mCommDevice.UserOperationLock = true;
                            break;
                        }
                    }
                }

                if (mCommDevice == null)
                {
                    // 引数の通信機器を追加できるかどうかを調べます。
                    if (Configuration.IsAllowToAddCommunication(di))
                    {
                        //通信機器追加コマンドを用意
                        AddCommunicationCommand addDev = new AddCommunicationCommand(ObjectStore, Configuration);
                        // The command runs inside a started transaction that is committed only
                        // after the new device has been taken from Configuration.LastDevice and
                        // locked, so a failure in between is rolled back in the catch block.
                        addDev.DeviceInformation = di;

                        //トランザクションを開始
                        TransactionDomain.StartTransaction(addDev);

                        //指定された通信機器を追加
                        addDev.Execute(TransactionDomain);

                        //通信機器を取得
                        mCommDevice = Configuration.LastDevice;
                        mCommDevice.UserOperationLock = true;

                        //トランザクションを確定
                        TransactionDomain.CommitTransaction();
                    }
                    else
                    {
                        // Code 1 when the configuration refuses this entry; mCommDevice stays
                        // null.
                        rst = 1;
                    }
                }
            }
            catch (Exception)
            {
                // Any exception, including one from the undo loop, ends here: an open transaction
                // is rolled back and code 2 is returned.
                if (TransactionDomain.IsTransactionActive)
                {
                    TransactionDomain.RollbackTransaction();
                }
                rst = 2;
            }
            return rst;
        }

        /// <summary>産業機器新規追加</summary>
        /// <param name="di">追加するデバイス情報</param>
        /// <returns>成功した場合0、通信機器がない場合1、追加できない場合2、エラーの場合3 を返す</returns>
        private int AddIndustrialDevice(IDeviceInformation di)
        {
            int rst = 0;
            try
            {
                // Only AddDevice transactions are undone, so the communication device added by
                // AddCommunication survives and the new industrial device replaces the old one.
                for (int i = TransactionDomain.UndoStack.Count - 1; i >= 0; i--)
                {
                    //アンドゥスタックから"AddDevice"が見つかったら
                    if (TransactionDomain.UndoStack[i].Command.CommandName == "AddDevice")
                    {
                        //直前に追加した産業機器（モータ）のアンドゥ
                        TransactionDomain.Undo(TransactionDomain.UndoStack[i]);
                    }
                }

                mIndustrialDevice = null;

                // 引数にデバイス情報がない場合は、成功を返して終了する。
                if (di == null)
                {
                    return rst;
                }

                // 通信機器のチェック
                if (mCommDevice == null)
                {
                    // 通信機器がなければ何もしないでエラーを返して終了する。
                    rst = 1;
                    // Code 1 when no communication device exists, for example after its addition
                    // was refused.
                    return rst;
                }

                // 追加可能な場合
                if (Configuration.IsAllowToAddDevice(di, mCommDevice, mCommDevice.Channels[0]))
                {
                    // デバイス情報をAddDeviceCommand(コマンド)に渡す
                    AddDeviceCommand addDev = new AddDeviceCommand(ObjectStore, Configuration);
                    // The permission check above uses the first channel of the communication
                    // device, so that device needs at least one channel; the command gets the
                    // parent device and leaves ParentChannel null.
                    addDev.DeviceInformation = di;
                    addDev.ParentDevice = mCommDevice;
                    addDev.ParentChannel = null;

                    // 産業機器（モータ）の追加を開始を宣言する。
                    TransactionDomain.StartTransaction(addDev);

                    // 追加（構成データのAddDeviceの実行）処理を実施。
                    addDev.Execute(TransactionDomain);

                    // 追加した結果から産業機器を取得
                    mIndustrialDevice = Configuration.LastDevice;

                    // ユーザロックを実施
                    mIndustrialDevice.UserOperationLock = true;

                    // 追加トランザクションの終了を宣言する。
                    TransactionDomain.CommitTransaction();
                }
                else
                {
                    // Code 2 when the configuration refuses this device for the current
                    // communication device.
                    rst = 2;
                }
            }
            catch (Exception)
            {
                // 異常終了時はトランザクションを取消し
                if (TransactionDomain.IsTransactionActive)
                {
                    // An open transaction is rolled back and code 3 returned.
                    TransactionDomain.RollbackTransaction();
                }
                rst = 3;
            }
            return rst;
        }

        /// <summary>デバイス検索</summary>
        private ScanedDevice ScanControl(IDevice commDevice, IDevice industrialDevice)
        {
            //検索デバイスの結果を格納する変数を生成
            ScanedDevice result = null;

            // Three cases: with no communication device every catalog communication entry is tried
            // in turn; with a communication device but no industrial device only that device is
            // scanned; with both present null is returned without scanning.
            if (commDevice == null)
            {
                int rei;
                foreach (DeviceInformation di in mDeviceCatalog.Catalog.Communications)
                {
                    //通信機器の追加
                    rei = AddCommDevice(di);
                    // Entries whose addition fails are skipped; a successful one is connected, and
                    // a connection error is shown but the scan is still attempted.
                    if (rei == 0)
                    {
                        commDevice = mCommDevice;

                        // コントローラに接続
                        try
                        {
                            Configuration.Connect(commDevice);
                        }
                        catch (Exception ex)
                        {
                            CommonFunc.errorDispMessage(this, ex);
                        }

                        foreach (IChannel ch in commDevice.Channels)
                        {
                            // 検索
                            ScanIndustrialDevice(commDevice, ch);
                            // Channels are scanned in order, and the loop stops at the first
                            // channel that produced results.
                            if ((mFoundDevices != null) && (mFoundDevices.Count > 0))
                            {
                                break;
                            }
                        }

                        // 見つからなかった場合、通信機器を削除する。
                        if ((mFoundDevices == null) || (mFoundDevices.Count == 0))
                        {
                            // 子機器が接続されていなければ、通信機器を切断
                            bool f = false;
                            foreach (IDevice c in commDevice.Children)
                            {
                                f = f || c.IsConnected;
                            }
                            if (f == false)
                            {
                                // Nothing found: the communication device is disconnected unless a
                                // child is still connected, then removed through
                                // AddCommDevice(null), and the next catalog entry is tried.
                                Configuration.Disconnect(commDevice);
                            }

                            // 通信機器の削除
                            rei = AddCommDevice(null);
                        }
                        else
                        {
                            // 既に登録されている場合はメッセージを出す。
                            if (mFoundDevices[0].Registered)
                            {
                                // 子機器が接続されていなければ、通信機器を切断
                                bool f = false;
                                // Only the first found device is examined: if it is already
                                // registered, the same cleanup runs, the user is told, and the
                                // search ends with null.
                                foreach (IDevice c in commDevice.Children)
                                {
                                    f = f || c.IsConnected;
                                }
                                if (f == false)
                                {
                                    Configuration.Disconnect(commDevice);
                                }

                                //　通信機器の削除
                                rei = AddCommDevice(null);

                                // 指定されたデバイスは既に登録済みであることを表示
                                MessageBox.Show(String.Format(Messages.DeviceAlreadyAdded,
                                    mFoundDevices[0].DeviceInformation.DisplayName));

                                break;
                            }

                            // Otherwise the first found device is returned, and the communication
                            // device added for it stays in mCommDevice.
                            result = mFoundDevices[0];
                            break;
                        }
                    }
                }

                // デバイスが見つからなかったメッセージを表示する。
                if ((mFoundDevices == null) || (mFoundDevices.Count == 0))
                {
                    // With no results after all entries the no-device message is shown; after a
                    // registered hit the list is non-empty, so only the already-added message
                    // appears.
                    MessageBox.Show(Messages.NoDeviceByScan);
                }
            }
            else if (industrialDevice == null)
            {
                try
                {
                    // Existing communication device: a connection error is shown but the scan
                    // continues; when nothing new is found the device is disconnected without
                    // checking its children.
                    Configuration.Connect(commDevice);
                }
                catch (Exception ex)
                {
                    CommonFunc.errorDispMessage(this, ex);
                }

                foreach (IChannel ch in commDevice.Channels)
                {
                    ScanIndustrialDevice(commDevice, ch);
                    if ((mFoundDevices != null) && (mFoundDevices.Count > 0))
                    {
                        break;
                    }
                }

                // 見つからなかった場合
                if ((mFoundDevices == null) || (mFoundDevices.Count == 0))
                {
                    Configuration.Disconnect(commDevice);
                    MessageBox.Show(Messages.NoDeviceByScan);
                }
                else if (mFoundDevices[0].Registered)
                {
                    Configuration.Disconnect(commDevice);
                    // 指定されたデバイスは既に登録済み
                    MessageBox.Show(String.Format(Messages.DeviceAlreadyAdded,
                        mFoundDevices[0].DeviceInformation.DisplayName));
                }
                else
                {
                    result = mFoundDevices[0];
                }
            }
            return result;
        }

        /// <summary>対向機器を検索する</summary>
        /// <param name="commDevice">通信デバイス</param>
        /// <param name="commChannel">検索チャネル</param>
        private bool ScanIndustrialDevice(IDevice commDevice, IChannel commChannel)
        {
            // Returns whether the scan was started; the found devices arrive separately through
            // mConfiguration_ScanFinished into mFoundDevices.
            if (commDevice == null)
            {
                return false;
            }

            // mScanning is raised before Scan so that the ScanFinished event of this scan is
            // accepted; the failure, busy and exception exits below lower it again.
            mScanning = true;
            bool bRst = false;
            try
            {
                // A non-null ScanningChannel is treated as a scan already running, which leads to
                // the busy message instead.
                if (mConfiguration.ScanningChannel == null)
                {
                    // デバイス検索用の属性情報を初期化する
                    mConfiguration.PrepareToScan();
                    bRst = mConfiguration.Scan(commChannel);

                    // 検索に失敗した場合終了する。
                    if (!bRst)
                    {
                        string appName = CommonResources.GetApplicationName(ServiceProvider);
                        MessageBox.Show(Messages.ErrorScan, appName);
                        mScanning = false;
                        return false;
                    }

                    // 進捗を表示
                    ProgressDialog dlg = new ProgressDialog(commChannel, Messages.ScanMessage, CommonResources.GetApplicationName(ServiceProvider));
                    // The progress dialog is modal on the given channel; ScanControl reads
                    // mFoundDevices after it returns.
                    DialogResult result = dlg.ShowDialog();

                    // デバイスの検索を中断する
                    if (result == DialogResult.Cancel)
                    {
                        // On cancel the scan is asked to stop; mScanning drops only if CancelScan
                        // reports success, and that result becomes the return value.
                        bRst = mConfiguration.CancelScan(commChannel);
                        if (bRst)
                        {
                            mScanning = false;
                        }
                    }
                }
                else
                {
                    // スキャン処理中
                    string appName = CommonResources.GetApplicationName(ServiceProvider);
                    MessageBox.Show(Messages.ScanBusyMessage, appName);
                    mScanning = false;
                }
            }
            catch (Exception ex)
            {
                // エラーメッセージ
                CommonFunc.errorDispMessage(this, ex);
                // スキャンフラグ初期化
                mScanning = false;
            }
            return bRst;
        }

        /// <summary>パラメータのアップロード</summary>
        private void UploadAllParameters()
        {
            // 実行モードをアップロード・ダウンロードにする
            Configuration.PrepareToUploadDownload();
            // 全パラメータのアップロード
            Configuration.UploadAllParameters(mIndustrialDevice);

            // 進捗を表示
            ProgressDialog dlg = new ProgressDialog(mIndustrialDevice,
                Messages.UpLoadMessage, true);
            // The configuration is switched to upload/download mode before the upload starts and
            // the modal dialog tracks it; on cancel the upload is cancelled for the device and the
            // user is told.
            if (dlg.ShowDialog() == DialogResult.Cancel)
            {
                Configuration.CancelUploadDownload(mIndustrialDevice);
                MessageBox.Show(Messages.UploadCancelMessage);
            }
        }

        /// <summary>プログラムのアップロード</summary>
        private void UploadPrograms()
        {
            // Non-programmable devices are skipped silently, matching the program check box being
            // disabled for them.
            if (!mIndustrialDevice.Programable)
            {
                // プログラム対象外
                return;
            }

            // プログラムのアップロードを開始
            IMotorProgrammingInfo mpi = mIndustrialDevice.ComIDtm as IMotorProgrammingInfo;
            // A fresh GUID string is passed for each upload; a false return ends the method
            // without showing a dialog.
            bool f = mpi.UploadProgram(System.Guid.NewGuid().ToString());
            if (f == false)
            {
                return;
            }

            // 進捗表示
            ProgressDialog dlg = new ProgressDialog(mpi, Messages.UpLoadMessage);
            DialogResult result = dlg.ShowDialog();
            if (result == DialogResult.Cancel)
            {
                // Cancelling only requests cancellation and returns before any program data is
                // stored.
                mpi.SetCancelRequest();
                return;
            }

            // プログラム情報の取り込み
            Draviria.MotorProgrammingCommon.PrgCodeDataTbl data = mpi.GetUploadProgram();
            // The uploaded code is converted back through ProgrammingCommon: the programming info
            // supplies the spec path, output goes under the user's local application data folder,
            // and setFormatList runs before UpDataSet decodes the code table.
            Draviria.MotorProgrammingCommon.ProgrammingCommon mProg = new Draviria.MotorProgrammingCommon.ProgrammingCommon();
            mProg.DeviceName = mIndustrialDevice.DisplayName;
            mProg.programmingTbl = mpi.GetProgrammingInfo();
            mProg.SpecDataPath = mProg.programmingTbl.path;
            mProg.OutputPath = Application.LocalUserAppDataPath + "\\";
            mProg.changeMaxSize();

            if (mProg.programmingTbl == null)
            {
                return;
            }

            mProg.setFormatList();
            mProg.ULPrgCodeData = data;

            //プログラムコードを逆変換してデータ格納場所へ格納する
            mProg.UpDataSet(mProg.ULPrgCodeData);

            IDeviceData devData = mIndustrialDevice.DeviceData as IDeviceData;

            //プログラムデータを差し替え
            IList<IProgramData> progDatas = devData.Program;
            IProgramData progData = null;
            // The first program entry of the device data is the one whose name, time, tool version
            // and source are replaced.
            if ((progDatas != null) && (progDatas.Count > 0))
            {
                progData = progDatas[0];
            }

            //プログラム名
            progData.ProgramName = mProg.PrgCodeInfo.PrgName;

            //更新日時
            String dt = mProg.PrgCodeInfo.EdRenewTime;
            // EdRenewTime is read as 14 digits split 4-2-2-2-2-2, so "12345678901234" becomes
            // "1234/56/78 90:12:34"; extra characters are ignored, and a shorter or empty value
            // leaves ModifiedTime unchanged.
            if (!string.IsNullOrEmpty(dt) && dt.Length >= 14)
            {
                progData.ModifiedTime = dt.Substring(0, 4)
                     + "/" + dt.Substring(4, 2)
                     + "/" + dt.Substring(6, 2)
                     + " " + dt.Substring(8, 2)
                     + ":" + dt.Substring(10, 2)
                     + ":" + dt.Substring(12, 2);
            }

            //ツールバージョン
            progData.ToolVersion = mProg.PrgCodeInfo.ToolVer;

            // The source text is rebuilt from the decoded code by ReversedSource.
            progData.ProgramSource = mProg.ReversedSource();
        }

        /// <summary>デバイスビューウィンドウの表示</summary>
        private void ShowDeviceViewWindow(IDevice industryDevice)
        {
            // Throws InvalidOperationException when the UI framework service is missing; in the
            // Online handlers this lands in their catch block and disconnects the devices.
            IUIFramework framework = UIFramework;
            if (framework == null)
            {
                throw new InvalidOperationException(Messages.UIFrameworkIsNotAvailable);
            }

            // Open views are keyed by document type "Device#" plus the device display name, since
            // the enum value's ToString gives its member name; an existing DeviceViewWindow with
            // that key is activated instead of opening a second one.
            string targetDocumentType = string.Empty;
            IEditorFrame existingFrame = null;
            foreach (IEditorFrame fr in framework.Editors)
            {
                // 既に開いているデバイスビューを判別
                targetDocumentType = Draviria.Integration.IntegrationCommon.EnumEditorFrame.Device.ToString()
                    + '#' + industryDevice.DisplayName;
                if (fr.Control is DeviceViewWindow && fr.DocumentType == targetDocumentType)
                {
                    existingFrame = fr;
                    break;
                }
            }

            if (existingFrame == null)
            {
                DeviceViewWindow devView = new DeviceViewWindow(industryDevice);

                // デバイスビュー追加するときにキーを追加
                targetDocumentType = Draviria.Integration.IntegrationCommon.EnumEditorFrame.Device.ToString()
                    + '#' + industryDevice.DisplayName;

                // A new view is opened under the same key and given its frame, and EndInit
                // completes the frame setup.
                IEditorFrame property = framework.OpenEditorWindow(targetDocumentType, devView);
                devView.EditorFrame = property;
                property.EndInit();
            }
            else
            {
                existingFrame.Activate();
            }
        }
    }
}
