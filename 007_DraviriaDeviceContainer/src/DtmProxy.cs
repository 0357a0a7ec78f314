/*
 * Wraps one device COM object created from a CLSID and manages its lifetime, saved private data,
 * communication channel, parameters, functions and online and offline data access for the
 * container. A string state field moves from "up" through the created and enabled states to
 * "communication set", "configured", "destroyed" or "zombie" as SetupEnvironment,
 * OpenCommunication, ReleaseCommunication, Delete and Terminate run. Started functions,
 * applications, ActiveX controls, downloads and uploads are tracked by invoke id in tables. The
 * Notify methods shrink those tables, and Terminate waits for them to empty before releasing the
 * object. Online reads and writes pass through a locked queue, so one request is in flight at a
 * time, and each stored response starts the next one.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Draviria.DeviceSchema;
using Jigfdt.COMInterop;
using Jigfdt.Fdt100;
using Timer = System.Threading.Timer;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// DtmProxyクラスはDTMへのプロキシであり、DTMのライフサイクル管理などを行う。
    /// IDisposableインターフェースを実装している。
    /// </summary>
    public partial class DtmProxy : IDisposable, UCOMIPropertyBag, IDeviceTool
    {
        /// <summary>
        /// Delay in milliseconds before ActiveDownloadClearTimerCallback empties the download table
        /// after a cancel: 1000 * 10 = 10000 ms. It is used as a one-shot due time with no period.
        /// </summary>
        internal const int ActiveDownloadClerTimer = 1000 * 10;

        // catalog.xml(システムのキタログ情報)
        private CatalogItem catalogInfo;

        /// <summary>
        /// Catalog entry for this object. Most logging, IsDownloadMultiSelectable and the download
        /// and upload checks dereference it, so it must be set before those members run.
        /// </summary>
        public CatalogItem CatalogInfo
        {
            get { return this.catalogInfo; }
            internal set { this.catalogInfo = value; }
        }

        // InitialInstallationInfo.xml(ユーザー情報)
        private FDTUserInformationSchema userInformation = null;

        internal FDTUserInformationSchema UserInformation
        {
            get { return this.userInformation; }
            set
            {
                this.userInformation = value;
                // The new user information is sent to the object only in the "configured" state,
                // which ReleaseCommunication sets. In any other state it is only stored, and a
                // null value set while configured throws on SerializeXdr.
                if (this.stateMachine == "configured")
                {                    // FDTUserInformationを現在ロード中のDTMへ通知
                    string userXmlDocument = this.userInformation.SerializeXdr();
                    this.comIDtm.Config(userXmlDocument);
                }
            }
        }

        //　アプリケーション(AP)が使用
        public string SystemTag
        {
            get { return this.systemTag; }
        }

        /// <summary>
        /// Random GUID string assigned in the constructor. It identifies this instance to the
        /// object in Environment and in the FdtEventArgs of the communication state event.
        /// </summary>
        private string systemTag;

        public string Name
        {
            get { return this.name; }
        }

        private string name;

        /// <summary>
        /// システムから起動されたDTM固有のIDtmオブジェクト
        /// </summary>
        public IDtm ComIDtm
        {
            get { return this.comIDtm; }
        }

        /// <summary>
        /// Created in the constructor and set to null by Dispose. Most members cast it to an
        /// optional interface; a direct cast throws InvalidCastException when the object lacks that
        /// interface.
        /// </summary>
        private IDtm comIDtm = null;

        // systemTagを持っているDtmChannelProxyのリスト
        public IDictionary<string, ChannelProxy> DtmChannels
        {
            get { return this.dtmChannels; }
        }

        /// <summary>
        /// Keyed by system tag; Terminate empties it just before release, and Dispose empties it as
        /// well.
        /// </summary>
        private IDictionary<string, ChannelProxy> dtmChannels = new Dictionary<string, ChannelProxy>();    // key: systemTag

        /// <summary>
        /// Container passed to the object's Environment call. InvokeOnlineAccessRequest also checks
        /// whether it implements the data access events, which it uses to report failed reads and
        /// writes.
        /// </summary>
        private IFdtContainer comIFdtContainer = null;

        // デバイスタイプ依存関数情報
        public DTMFunctionsSchema Functions
        {
            get { return this.functions; }
        }

        /// <summary>
        /// Filled by GetFunctions; StartFunction queries it, so GetFunctions must run first.
        /// </summary>
        private DTMFunctionsSchema functions = null;

        // DTMのパラメータ情報
        public DTMParameterSchema Parameters
        {
            get { return this.parameters; }
        }

        /// <summary>
        /// Filled by either GetParams overload; MakeParameterXPath and CancelLoadParams read it, so
        /// parameters must be loaded before parameter paths are built or transfers are cancelled.
        /// </summary>
        private DTMParameterSchema parameters;

        // DTM内部のプライベートデータ Delegateで取得
        public object DtmPrivateData
        {
            get
            {
                // Each read runs PersistSave before returning the data and marks it clean, so
                // reading this property has side effects on both the object and the dirty flag.
                this.PersistSave();
                this.isPrivateDataDirty = false;
                return this.dtmPrivateData;
            }
        }
        private object dtmPrivateData;

        public bool IsPrivateDataDirty
        {
            get { return this.isPrivateDataDirty; }
            internal set { this.isPrivateDataDirty = value; }
        }
        private bool isPrivateDataDirty;

        // 現在の実行中のアプリケーションを管理するテーブル
        internal IDictionary<string, IDeviceActiveX> ActiveAxControl
        {
            // Wrappers keyed by invoke id. CreateActiveXControl adds them; NotifyAxControlClosed
            // or a fatal error report removes them. ReleaseActiveXControl does not remove them.
            get { return this.activeAxControl; }
        }

        // invokeId, ApplicationId
        private IDictionary<string, IDeviceActiveX> activeAxControl = new Dictionary<string, IDeviceActiveX>();

        // 現在の実行中のアプリケーションを管理するテーブル
        internal IDictionary<string, string> ActiveApplication
        {
            // Values are the funcId passed to StartFunction, keyed by the generated invoke id. An
            // entry leaves only through NotifyApplicationClosed or a failed start.
            get { return this.activeApplication; }
        }

        // invokeId, ApplicationId
        private IDictionary<string, string> activeApplication = new Dictionary<string, string>();

        // 現在の実行中の標準関数を管理するテーブル

        internal IDictionary<string, string> ActiveFunction
        {
            // Holds only functions started without a GUI. Entries leave through
            // NotifyFunctionClosed; Terminate and CloseFunction do not consult this table.
            get { return this.activeFunction; }
        }

        // invokeId, functionId
        private IDictionary<string, string> activeFunction = new Dictionary<string, string>();

        // 現在の読み込み要求を管理するテーブル

        // invokeId
        internal IList<string> ActiveDownload
        {
            get { return this.activeDownload; }
        }

        // invokeId
        internal IList<string> ActiveUpload
        {
            get { return this.activeUpload; }
        }
        /// <summary>
        /// While either list is non-empty, DownloadParams and UploadParams return empty and
        /// IsDownloadable reports false.
        /// </summary>
        private IList<string> activeDownload = new List<string>();
        private IList<string> activeUpload = new List<string>();

        // ダウンロード監視のクリアタイマー
        private Timer activeDownloadClearTimer;

        // DTMの資源の開放確認
        public bool CommOpenStatus
        {
            get { return this.commOpenStatus; }
        }

        /// <summary>
        /// Set by a successful SetCommunication in OpenCommunication and cleared only by
        /// ReleaseCommunication. Terminate throws while it is still true.
        /// </summary>
        private bool commOpenStatus = false;

        public bool OnlineStatus
        {
            get { return this.onlineStatus; }
            internal set { this.onlineStatus = value; }
        }

        /// <summary>
        /// Set from outside through the internal setter. Downloads, uploads, online reads and
        /// writes and the diagnosis calls refuse to run while it is false.
        /// </summary>
        private bool onlineStatus = false;

        // Communication sequence check
        internal string StateMachine
        {
            get { return this.stateMachine; }
        }
        /// <summary>
        /// Lifecycle marker; in this class only the UserInformation setter reads it, and
        /// StateMachine exposes it to other callers.
        /// </summary>
        private string stateMachine = "up";


        internal OnlineRequest ActiveOnlineAccess
        {
            get { return this.activeOnlineAccess; }
        }

        // オンライン情報
        internal string ActiveOnlineList
        {
            get { return this.activeOnlineList; }
        }

        public DTMItemListSchema OnlineItemList
        {
            get { return this.onlineItemList; }
        }

        private DTMItemListSchema onlineItemList;
        private DTMItemListSchema offlineItemList;

        // Online Access
        private DTMFunctionCallSchema functionCall = new DTMFunctionCallSchema();
        /// <summary>
        /// Pending online read and write requests; together with activeOnlineAccess they are
        /// guarded by onlineAccessLocker. Delete, a successful CloseCommunication and Dispose also
        /// clear the queue.
        /// </summary>
        private Queue<OnlineRequest> onlineRequestQueue = new Queue<OnlineRequest>();
        /// <summary>
        /// Lock object for the queue and the active slot; Dispose(true) sets it to null, and lock
        /// statements on a null object throw ArgumentNullException.
        /// </summary>
        private object onlineAccessLocker = new object();
        /// <summary>
        /// Flag toggled by LockParams and ReleaseLockParams; no other member here reads it.
        /// </summary>
        private bool datasetLock = false;
        /// <summary>
        /// The single request currently sent to the object; null means the next queued request may
        /// be started.
        /// </summary>
        private OnlineRequest activeOnlineAccess = null;
        /// <summary>
        /// Invoke id of the pending item list request from GetOnlineParamsList;
        /// StoreOnlineParamsList resets it to empty.
        /// </summary>
        private string activeOnlineList = string.Empty;

        public bool Programable
        {
            get
            {
                bool value = false;
                // True only when the object implements the motor programming interface and its
                // CheckProgramSupport call returns true; otherwise false, without calling
                // anything.
                if (this.comIDtm is Draviria.MotorProgrammingInfo.IMotorProgrammingInfo)
                {
                    Draviria.MotorProgrammingInfo.IMotorProgrammingInfo motorInfo = (Draviria.MotorProgrammingInfo.IMotorProgrammingInfo)this.comIDtm;
                    if (motorInfo.CheckProgramSupport())
                    {
                        value = true;
                    }
                }
                return value;
            }
        }

        // Xdownload機能があるか否か
        public bool IsDownloadMultiSelectable
        {
            get
            {
                bool value = false;
                // Reads the first Information item and its first VersionInformation descriptor.
                // The as-cast yields null for any other item type, which makes the next line
                // throw. A descriptor such as "x-a" gives true; a null descriptor gives false.
                DTMInformationSchemaFDT dtmInformation = this.catalogInfo.Information.Items[0] as DTMInformationSchemaFDT;
                // get attribute value
                if (dtmInformation.DtmInfo.VersionInformation[0].descriptor != null)
                {
                    value = dtmInformation.DtmInfo.VersionInformation[0].descriptor.Contains("-a");
                }
                return value;
            }
        }

        /// <summary>
        /// Builds the reusable function call template that StartFunction later rewrites: one FDT
        /// entry with one call, functionId 0 and no application ids. It then creates the COM object
        /// from the CLSID string and assigns a fresh GUID system tag. A malformed CLSID string
        /// makes new Guid throw FormatException, and an object without IDtm makes the cast throw.
        /// </summary>
        internal DtmProxy(string strClsId, IFdtContainer iFdtContainer)
        {
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, strClsId + " DTM is creating.");
            // function call parameter for internal information call
            DTMFunctionCallSchemaFDT[] fdt = new DTMFunctionCallSchemaFDT[1];
            fdt[0] = new DTMFunctionCallSchemaFDT();
            DTMFunctionCallSchemaFDTFunctionCall[] funcCall = new DTMFunctionCallSchemaFDTFunctionCall[1];
            funcCall[0] = new DTMFunctionCallSchemaFDTFunctionCall();
            funcCall[0].functionId = 0;
            funcCall[0].functionIdSpecified = true;
            funcCall[0].ApplicationId = new AppId_ApplicationId[0];
            fdt[0].FDTFunctionCall = funcCall;
            this.functionCall.Items = fdt;

            this.stateMachine = "up";
            // DTMをインスタンス化
            Guid dtmGuid = new Guid(strClsId);
            Object obj = UnsafeNativeMethods.CreateObject(dtmGuid);
            this.comIDtm = (IDtm)obj;
            Guid g = Guid.NewGuid();
            this.systemTag = g.ToString();
            this.comIFdtContainer = iFdtContainer;
        }

        /// <summary>
        /// Saved data is reused only when its runtime type matches the persistence interface
        /// exactly: a MemoryStream for IPersistStreamInit objects, a Dictionary&lt;string,
        /// object&gt; for IPersistPropertyBag objects. The stream interface is checked first, so an
        /// object with both accepts only a stream. Anything else, including null, starts fresh
        /// through PersistInit. Both paths end with Environment and throw InvalidOperationException
        /// when it returns false.
        /// </summary>
        internal void SetupEnvironment(object privateData)
        {
            bool result;
            // redistribute to self file  IPersistStream or IPersistPropertyBag 
            bool existCstate = false;
            // IDtmは登録されたメソッドより先にこのメソッドを先に実装しなければならない
            if (privateData != null)
            {
                Type typeClientFile = privateData.GetType();
                if (this.comIDtm is UCOMIPersistStreamInit)
                {
                    // IPersistStreamInit
                    if (typeClientFile == typeof(MemoryStream))
                    {
                        existCstate = true;
                    }
                }
                else
                {
                    if (this.comIDtm is UCOMIPersistPropertyBag)
                    {
                        // IPersistPropertyBag
                        if (typeClientFile == typeof(Dictionary<string, object>))
                        {
                            existCstate = true;
                        }
                    }
                }
            }
            // 初期化オブジェクト保持し、DTMフレーム初期化
            if (existCstate)
            {
                this.stateMachine = "existing created";
                try
                {
                    // The data is assigned before PersistLoad runs, and the dirty flag is cleared
                    // only after the load succeeds.
                    this.dtmPrivateData = privateData;
                    this.PersistLoad();
                    this.isPrivateDataDirty = false;
                    this.stateMachine = "running";
                }
                catch (Exception e)
                {
                    // A failed PersistLoad is logged and shown to the user. The object is then
                    // reinitialized with empty data, and the state drops to "new enabled" instead
                    // of "running"; Environment is still called afterwards.
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Critical, 3, this.catalogInfo.DtmVersion.name + ", " + e.Message + "\n" + e.StackTrace);
                    UserDialog userDialog = new UserDialog(null);
                    userDialog.ShowErrorMessage(this.Name, Draviria.DeviceContainer.Properties.Resources.PersistLoadFailed);
                    this.PersistInit();
                    this.stateMachine = "new enabled";
                }
                result = this.comIDtm.Environment(this.systemTag, this.comIFdtContainer);
                if (result == false)
                {
                    throw new InvalidOperationException(Draviria.DeviceContainer.Properties.Resources.IncorrectBehaviorText);
                }
            }
            else
            {
                // New instance path: the state passes through "new created" to "new enabled"
                // around PersistInit, which also replaces dtmPrivateData with an empty container.
                this.stateMachine = "new created";
                this.PersistInit();
                this.isPrivateDataDirty = false;
                this.stateMachine = "new enabled";
                result = this.comIDtm.Environment(this.systemTag, this.comIFdtContainer);
                if (result == false)
                {
                    throw new InvalidOperationException(Draviria.DeviceContainer.Properties.Resources.IncorrectBehaviorText);
                }
            }
        }

        // IDisposable
        public void Dispose()
        {
            // Runs the full cleanup and suppresses finalization, so the destructor's
            // Dispose(false) does not run afterwards.
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        // リソースの解放
        protected virtual void Dispose(bool disposing)
        {
            // Only an explicit Dispose drops the references to collaborators and empties the
            // request queue. Both paths empty the tracking tables, drop the COM reference, and
            // close or clear the private data.
            if (disposing)
            {
                this.catalogInfo = null;
                this.userInformation = null;
                this.comIFdtContainer = null;
                this.functions = null;
                this.parameters = null;
                this.dtmChannels.Clear();
                this.functionCall = null;
                this.onlineItemList = null;
                this.offlineItemList = null;
                this.activeOnlineAccess = null;
                this.onlineRequestQueue.Clear();
                this.onlineAccessLocker = null;
            }

            this.activeAxControl.Clear();
            this.activeApplication.Clear();
            this.activeFunction.Clear();
            this.activeDownload.Clear();
            this.activeUpload.Clear();
            this.comIDtm = null;
            // The private data is released according to its exact type: a MemoryStream is closed
            // and a property bag dictionary is emptied. Any other type is only dereferenced.
            if (this.dtmPrivateData != null)
            {
                Type privateDataType = this.dtmPrivateData.GetType();
                if (privateDataType == typeof(MemoryStream))
                {
                    ((MemoryStream)this.dtmPrivateData).Close();
                }

                if (privateDataType == typeof(Dictionary<string, object>))
                {
                    ((Dictionary<string, object>)this.dtmPrivateData).Clear();
                }

                this.dtmPrivateData = null;
            }
        }

        // デストラクタ
        ~DtmProxy()
        {
            // Finalizer path: Dispose(false) skips the collaborator references but still empties
            // the tables and the private data.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Destruct.");
            // 通常はGCから呼ばれ、内部リソースは開放しない
            this.Dispose(false);
        }

        // ---------------------------------------------------------------

        /// <summary>
        /// IIDtmInformation.GetInformationメソッド実行
        /// 取得した情報はディスクリプタから参照する
        /// </summary>
        internal string GetInformation()
        {
            // IDtmInformation2 support is only logged. The call always goes through
            // IDtmInformation, whose cast throws when the object lacks it, and the returned XML
            // string is passed back unparsed.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Get DTM information.");
            if (this.comIDtm is IDtmInformation2)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "IDtmInformation2 supported");
            }
            IDtmInformation information = (IDtmInformation)this.comIDtm;
            string result = information.GetInformation();
            return result;
        }

        /// <summary>
        /// DTM削除前のIDtm処理
        /// </summary>
        internal bool Delete()
        {
            // Marks the instance "destroyed" and drops queued online requests before asking the
            // object to prepare for deletion. The object's answer is returned unchanged, and the
            // caller saves persistence afterwards.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Delete " + this.catalogInfo.DtmVersion.name);
            this.stateMachine = "destroyed";
            this.onlineRequestQueue.Clear();
            // ※ PersistSave はclient側で行う PrepareToDelete()の後
            return this.comIDtm.PrepareToDelete();
        }

        /// <summary>
        /// IDtm.PrepareToRelease を実行
        /// Out-of-processで動かすDTMであれば、COM参照数をデクリメントし、0になったらプロセスを終了
        /// </summary>
        internal bool Terminate()
        {
            // Shuts down in a fixed order: stop applications, release ActiveX controls, cancel
            // downloads and uploads, wait for the tables to empty, check that communication is
            // closed, then release the object. The first application or control that refuses shows
            // a message and returns false at once, leaving the rest untouched. Cancel failures do
            // not stop the sequence; they only leave ids for the wait loop to see.
            bool boolResult = false;

            // invokeId 経は管理テーブルのコピー
            string[] invokeId = new string[this.activeApplication.Count];
            // key にinvokeIdが入っている
            this.activeApplication.Keys.CopyTo(invokeId, 0);
            // The keys were copied to an array because the loop calls out to the object while the
            // table can change through NotifyApplicationClosed. Enumerating a Dictionary that
            // changes during enumeration throws.
            foreach (string id in invokeId)
            {
                boolResult = StopApplication(id);
                if (boolResult == false)
                {
                    // 復帰値が帰ってこない場合、警告を出す PAT OK
                    MessageBox.Show(this.catalogInfo.DtmVersion.name + Draviria.DeviceContainer.Properties.Resources.UnfinishedFunctionText, Draviria.DeviceContainer.Properties.Resources.UserMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return false;
                }
            }

            invokeId = new string[this.activeAxControl.Count];
            this.activeAxControl.Keys.CopyTo(invokeId, 0);
            foreach (string id in invokeId)
            {
                boolResult = ReleaseActiveXControl(id);
                if (boolResult == false)
                {
                    // 復帰値が帰ってこない場合、警告を出す
                    MessageBox.Show(this.catalogInfo.DtmVersion.name + Draviria.DeviceContainer.Properties.Resources.UnfinishedFunctionText, Draviria.DeviceContainer.Properties.Resources.UserMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return false;
                }
            }

            invokeId = new string[this.activeDownload.Count];
            this.activeDownload.CopyTo(invokeId, 0);
            foreach (string id in invokeId)
            {
                boolResult = CancelLoadParams(id);
                if (boolResult)
                {
                    // CancelLoadParams may already have cleared the whole list, or left that to
                    // the 10000 ms timer, so the id is removed only if it is still present.
                    if (this.activeDownload.Contains(id))
                    {
                        this.activeDownload.Remove(id);
                    }
                }
            }

            invokeId = new string[this.activeUpload.Count];
            this.activeUpload.CopyTo(invokeId, 0);
            foreach (string id in invokeId)
            {
                boolResult = CancelLoadParams(id);
                if (boolResult)
                {
                    if (this.activeUpload.Contains(id))
                    {
                        this.activeUpload.Remove(id);
                    }
                }
            }

            // Waits up to 3000 ms for the tables to shrink through the Notify methods and the
            // download timer. Each pass pumps pending window messages with DoEvents so the UI
            // keeps processing while it waits.
            int startTimeTick = Environment.TickCount;
            int elapseTimeTick = 0;
            while ((elapseTimeTick < 3000) && (this.activeApplication.Count > 0
                || this.activeAxControl.Count > 0
                || this.activeDownload.Count > 0
                || this.activeUpload.Count > 0))
            {
                // The subtraction wraps in unchecked arithmetic, so it stays correct across the
                // TickCount rollover, and masking with int.MaxValue clears the sign bit. Example:
                // a start of 2147483547 and a later count of -2147483448 give an elapsed time of
                // 301.
                elapseTimeTick = (Environment.TickCount - startTimeTick) & int.MaxValue;
                System.Windows.Forms.Application.DoEvents();
            }

            // Anything still tracked after the wait aborts termination with a warning and false,
            // before the communication check runs.
            if ((this.activeApplication.Count > 0)
                || (this.activeAxControl.Count > 0)
                || (this.activeDownload.Count > 0)
                || (this.activeUpload.Count > 0))
            {
                // 終了できなかった場合、警告を出す
                MessageBox.Show(this.catalogInfo.DtmVersion.name + Draviria.DeviceContainer.Properties.Resources.UnfinishedFunctionText, Draviria.DeviceContainer.Properties.Resources.UserMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return false;
            }

            // 最後に開かれたチャンネルを閉じないで終了しようとしている場合は例外を上げる
            if (this.commOpenStatus)
            {
                // Communication must already be released through ReleaseCommunication; a channel
                // still open at this point is treated as a sequence error.
                throw new InvalidOperationException(Draviria.DeviceContainer.Properties.Resources.IncorrectBehaviorText);
            }

            // 使用しなかったＩＤ削除
            this.dtmChannels.Clear();

            // ※ PersistSave はclient側で行う  PrepareToRelease()の前

            this.stateMachine = "zombie";
            // The state becomes "zombie" just before PrepareToRelease. The object's answer is
            // returned, and the reference itself is kept until Dispose.
            boolResult = this.comIDtm.PrepareToRelease();

            // DTMのインスタンスはClientFileSaveAs Event で開放
            return boolResult;
        }

        // ------------------------------------------------------------------

        /// <summary>
        /// IDtm.OpenCommunicationを実行する
        /// </summary>
        /// <param name="comm">[JIG] Interface com</param>
        /// <param name="nw">Network topology</param>
        /// <returns>trueを返せば成功</returns>
        internal bool OpenCommunication(IFdtCommunication comm, NetworkTopology nw)
        {
            // Only the first successful call opens the channel; once commOpenStatus is true, later
            // calls skip SetCommunication and return true. The state is set to "communication set"
            // even when SetCommunication fails, and the change event fires only on success.
            if (!this.commOpenStatus)
            {
                this.stateMachine = "communication set";
                if (this.comIDtm.SetCommunication(comm))
                {
                    this.commOpenStatus = true;
                    FdtEventArgs fdtEventArgs = new FdtEventArgs(this.systemTag);
                    nw.FireEvent("DtmCommStateChangedEvent", this, fdtEventArgs);
                }
            }

            return this.commOpenStatus;
        }

        /// <summary>
        /// IDtm.CloseCommunicationを実行する
        /// </summary>
        /// <returns>void</returns>
        internal bool CloseCommunication()
        {
            // Asks the object to prepare for release only when a channel is open; with none open
            // the result is true. Pending online requests are dropped on success, but
            // commOpenStatus stays true until ReleaseCommunication runs.
            bool result = true;
            if (this.commOpenStatus)
            {
                result = this.comIDtm.PrepareToReleaseCommunication();
            }
            if (result)
            {
                this.onlineRequestQueue.Clear();
            }

            return result;
        }

        /// <summary>
        /// リソースの解放
        /// </summary>
        /// <returns>void</returns>
        internal void ReleaseCommunication(NetworkTopology nw)
        {
            // Always calls the object's ReleaseCommunication and moves to "configured", where
            // UserInformation changes are forwarded. The change event fires only if a channel was
            // open, so a second call raises no event.
            this.stateMachine = "configured";
            this.comIDtm.ReleaseCommunication();
            if (this.commOpenStatus)
            {
                this.commOpenStatus = false;
                FdtEventArgs fdtEventArgs = new FdtEventArgs(this.systemTag);
                nw.FireEvent("DtmCommStateChangedEvent", this, fdtEventArgs);
            }
        }

        // -------------------------------------------------

        /// <summary>
        /// IDtmParameterを実行し、IDtmモデルデータを取得する
        /// </summary>
        /// <returns>void</returns>
        public void GetParams()
        {
            // Asks the object for its full parameter document and replaces the cached schema only
            // after Deserialize succeeds; an exception leaves the previous parameters in place.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Get parameter " + this.catalogInfo.DtmVersion.name);

            // 作業用Document
            IDtmParameter idtmParameter = (IDtmParameter)this.comIDtm;
            string src = idtmParameter.GetParameters("FDT");

            // Parameter を取得後、load する
            DTMParameterSchema newParam = new DTMParameterSchema();
            newParam.Deserialize(src);

            // 新データを書き込む
            this.parameters = newParam;
        }

        /// <summary>
        /// IDtmParameterを実行しDtmModelDocを保存する　<EnumeratorList>対応。
        /// </summary>
        /// <returns>void</returns>
        internal void GetParams(string paramDoc)
        {
            // Same replacement as GetParams(), but from a document the caller already holds, so
            // the object is not queried.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Get parameter " + this.catalogInfo.DtmVersion.name);

            // Parameter に保存する
            DTMParameterSchema newParam = new DTMParameterSchema();
            newParam.Deserialize(paramDoc);

            // 新データを書き込む
            this.parameters = newParam;
        }


        /// <summary>
        /// IDtmParameterによるパラメータ変更
        /// </summary>
        /// <param name="param">DTM parameter</param>
        /// <param name="paramId">Flat xpath or parameter name</param>
        /// <returns>結果はDTMの状態を確認するか、IDtmMessageにて確認。</returns>
        public bool SetParams(DTMParameterSchema param, string paramId)
        {
            // Known names are turned into an XPath. When MakeParameterXPath rejects the id with an
            // empty result, the raw paramId is sent as the path instead. Either way the whole
            // schema is serialized, and any exception is logged and reported as false.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Set Parameter " + this.catalogInfo.DtmVersion.name);
            bool result = false;
            string path = MakeParameterXPath(paramId);
            if (!string.IsNullOrEmpty(path))
            {
                try
                {
                    string src = param.SerializeXdr();
                    IDtmParameter idtmParameter = (IDtmParameter)this.comIDtm;
                    result = idtmParameter.SetParameters(path, src);
                }
                catch (Exception e)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + e.Message + "\n" + e.StackTrace);
                    result = false;
                }
            }
            else
            {
                try
                {
                    string src = param.SerializeXdr();
                    IDtmParameter idtmParameter = (IDtmParameter)this.comIDtm;
                    result = idtmParameter.SetParameters(paramId, src);
                }
                catch (Exception e)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + e.Message + "\n" + e.StackTrace);
                    result = false;
                }
            }

            return result;
        }

        /// <summary>
        /// IDtmParameterによるパラメータロック開始
        /// </summary>
        /// <returns>void</returns>
        internal bool LockParams()
        {
            // A single boolean acts as the lock. The first call takes it and returns true; further
            // calls return false with a warning until ReleaseLockParams runs.
            bool result = false;
            if (!this.datasetLock)
            {
                this.datasetLock = true;
                result = true;
            }
            else
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Warning, 3, "Dataset is already locked.");
            }
            return result;
        }

        /// <summary>
        /// IDtmParameterによるパラメータロック解除
        /// </summary>
        /// <returns>void</returns>
        internal bool ReleaseLockParams()
        {
            // Releases unconditionally and always reports success, even when no lock was held.
            this.datasetLock = false;
            return true;
        }

        /// <summary>
        /// パスカルケースで書かれたDtmDeviceの中身への
        /// Param parameter xpath
        ///     =/FDT[/DtmDevice[/ExportedVariables[/DtmVariables[@name = VariablesList.key {| ...} ]]]
        ///              [/fdt:DtmVariable[@name = VariableList.key{| ...}]]
        /// </summary>
        private string MakeParameterXPath(string parametername)
        {
            // Without '|', "A/B" becomes
            // FDT/DtmDevice/ExportedVariables/fdt:DtmVariables[@name='A']/fdt:DtmVariable[@name='B'],
            // and "A" alone stops after the DtmVariables step. Each part is URI-unescaped, so
            // "A%20B" is looked up as "A B". A first part missing from VariablesList, or a second
            // part missing from VariableList, returns empty, which callers treat as a rejection.
            // An empty id or one with a leading '/' returns plain "FDT".
            string fdtXpath = "FDT";

            char[] separator = { '/' };
            string[] containerstring = parametername.Split('|');
            if (containerstring.Length == 1)
            {
                string[] splited = parametername.Split(separator);
                if (splited.Length >= 1 && string.IsNullOrEmpty(splited[0]) == false)
                {
                    string container = Uri.UnescapeDataString(splited[0]);
                    if (this.parameters.VariablesList.ContainsKey(container) == false)
                    {
                        return string.Empty;
                    }

                    fdtXpath += "/DtmDevice/ExportedVariables/fdt:DtmVariables[@name='" + container + "']";

                    if (splited.Length >= 2)
                    {
                        container = Uri.UnescapeDataString(splited[1]);
                        if (this.parameters.VariableList.ContainsKey(container) == false)
                        {
                            return string.Empty;
                        }

                        fdtXpath += "/fdt:DtmVariable[@name='" + container + "']";
                    }
                }
            }
            else
            {
                // With '|' the names are joined into one predicate: "A/B|A/C" gives
                // FDT/DtmDevice/ExportedVariables/fdt:DtmVariables/fdt:DtmVariable[@name='B'|@name='C'].
                // Parts without a second segment are only validated and add nothing, so "A|C/D"
                // with all names known yields [@name='D'].
                fdtXpath = "FDT/DtmDevice/ExportedVariables/fdt:DtmVariables/fdt:DtmVariable[";

                foreach (string nameString in containerstring)
                {
                    string[] elements = nameString.Split(separator);
                    if (elements.Length >= 1 && string.IsNullOrEmpty(elements[0]) == false)
                    {
                        string container = Uri.UnescapeDataString(elements[0]);
                        if (this.parameters.VariablesList.ContainsKey(container) == false)
                        {
                            return string.Empty;
                        }

                        if (elements.Length >= 2)
                        {
                            container = Uri.UnescapeDataString(elements[1]);
                            if (this.parameters.VariableList.ContainsKey(container) == false)
                            {
                                return string.Empty;
                            }

                            // A separator is added only after the first name, detected by the path
                            // still ending with the opening bracket.
                            fdtXpath += (fdtXpath.EndsWith("[") ? "" : "|") + "@name='" + container + "'";
                        }
                    }
                }
                fdtXpath = fdtXpath + "]";
            }

            return fdtXpath;
        }

        /// <summary>
        /// 読み込み要求：パラメータの要求をキャンセルする
        /// </summary>
        /// <returns>void</returns>
        internal bool CancelLoadParams(string invokeId)
        {
            // Unknown ids return true without calling the object. After a successful CancelAction,
            // a device whose CurrentDeviceType.deviceTypeId is 2000 or more has both tables
            // cleared at once. Any other device has its uploads cleared now and its downloads
            // cleared by a restarted 10000 ms one-shot timer. All tracked transfers are dropped,
            // not only the cancelled id.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Cancel upload/download " + this.catalogInfo.DtmVersion.name);
            bool status = true;
            if ((this.activeUpload.Contains(invokeId) == true) || (this.activeDownload.Contains(invokeId) == true))
            {
                IDtmOnlineParameter offline = (IDtmOnlineParameter)this.comIDtm;
                status = offline.CancelAction(invokeId);
                if (status)
                {
                    if (2000 <= this.Parameters.CurrentDeviceType.deviceTypeId)
                    {
                        this.activeUpload.Clear();
                        this.activeDownload.Clear();
                    }
                    else
                    {
                        this.activeUpload.Clear();
                        // Any running timer is stopped and disposed before a new one replaces it,
                        // so only one delayed clear is pending at a time.
                        if (this.activeDownloadClearTimer != null)
                        {
                            this.activeDownloadClearTimer.Change(Timeout.Infinite, Timeout.Infinite);
                            this.activeDownloadClearTimer.Dispose();
                            this.activeDownloadClearTimer = null;
                        }
                        this.activeDownloadClearTimer = new Timer(new TimerCallback(this.ActiveDownloadClearTimerCallback), null, ActiveDownloadClerTimer, Timeout.Infinite);
                    }
                }
            }

            return status;
        }

        /// <summary>
        /// 通信ライン更新のためのダウンロード要求：パラメータの要求をが可能か確認する
        /// </summary>
        /// <returns>void</returns>
        internal bool IsDownloadable()
        {
            // True only when no upload and no download is tracked.
            bool status = true;
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "ask downloadable" + this.catalogInfo.DtmVersion.name);
            if ((this.activeUpload.Count > 0) || (this.activeDownload.Count > 0))
            {
                status = false;
            }

            return status;
        }

        /// <summary>
        /// 非通信サーバーツール用のダウンロードタイムアウト処理
        /// </summary>
        /// <returns>void</returns>
        private void ActiveDownloadClearTimerCallback(object state)
        {
            // Runs on a thread pool thread when the one-shot timer fires. It empties the download
            // table and disposes its own timer; any exception is only logged.
            try
            {
                this.activeDownload.Clear();
                this.activeDownloadClearTimer.Change(Timeout.Infinite, Timeout.Infinite);
                this.activeDownloadClearTimer.Dispose();
                this.activeDownloadClearTimer = null;
            }
            catch (Exception ee)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
            }
        }

        /// <summary>
        /// 読み込み要求：パラメータのダウンロード
        /// </summary>
        /// <returns>void</returns>
        internal string DownloadParams(string paramId)
        {
            // Returns an empty string when a transfer is already tracked, the device is offline, a
            // multi-item id containing '|' is given without multi-select support, or the id does
            // not map to a path. Otherwise a new GUID invoke id is sent with the XPath. On
            // acceptance the id is returned and added to the download table, and any pending clear
            // timer is cancelled first so it cannot drop the new entry.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Download parameter " + this.catalogInfo.DtmVersion.name);

            if ((this.activeUpload.Count != 0) || (this.activeDownload.Count != 0))
            {
                return string.Empty;    // 通信中なのでダウンロードを出来る状態ではない
            }

            // DTMがオンライン状態にあるか確認する
            if (this.onlineStatus == false)
            {
                return string.Empty;
            }

            // 複数選択か確認する
            DTMInformationSchemaFDT dtmInformation = this.catalogInfo.Information.Items[0] as DTMInformationSchemaFDT;
            // A null descriptor or one without "-a" rejects multi-item requests before any path is
            // built.
            if (paramId.Contains("|"))
            {
                if ((dtmInformation.DtmInfo.VersionInformation[0].descriptor == null) || !this.IsDownloadMultiSelectable)
                {
                    return string.Empty;
                }
            }

            // ダウンロードを行う
            string value = string.Empty;
            IDtmOnlineParameter idtmOnlineParameter;
            string path = MakeParameterXPath(paramId);
            if (!string.IsNullOrEmpty(path))
            {
                idtmOnlineParameter = (IDtmOnlineParameter)this.comIDtm;
                value = Guid.NewGuid().ToString();
                bool retCode = idtmOnlineParameter.DownloadRequest(value, path);
                if (retCode)
                {
                    if (this.activeDownloadClearTimer != null)
                    {
                        this.activeDownloadClearTimer.Change(Timeout.Infinite, Timeout.Infinite);
                        this.activeDownloadClearTimer.Dispose();
                        this.activeDownloadClearTimer = null;
                    }
                    this.activeDownload.Add(value);
                }
                else
                {
                    value = string.Empty;
                }
            }

            return value;
        }

        /// <summary>
        /// ダウンロード終了確認
        /// </summary>
        /// <returns>void</returns>
        internal void NotifyDownloaded(string invokeId, bool success)
        {
            // 監視リストから外す
            this.activeDownload.Remove(invokeId);

            // 監視リストが空ならタイマー解除
            if (this.activeDownload.Count <= 0)
            {
                // Once the completed id has left the table and none remain, the clear timer is
                // stopped because it has nothing left to clear. A failed download is only logged,
                // with no retry.
                if (this.activeDownloadClearTimer != null)
                {
                    this.activeDownloadClearTimer.Change(Timeout.Infinite, Timeout.Infinite);
                    this.activeDownloadClearTimer.Dispose();
                    this.activeDownloadClearTimer = null;
                }
            }

            // ダウンロードに失敗した場合
            if (!success)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Download is failed. " + this.catalogInfo.DtmVersion.name);
            }
        }

        /// <summary>
        /// 読み込み要求：パラメータのアップロード
        /// </summary>
        /// <returns>void</returns>
        internal string UploadParams(string paramId)
        {
            // Uses the same refusal rules as DownloadParams but leaves the clear timer alone,
            // since that timer only clears downloads. An accepted upload stays tracked until
            // NotifyUploaded or CancelLoadParams removes it.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Upload parameter " + this.catalogInfo.DtmVersion.name);

            if ((this.activeUpload.Count != 0) || (this.activeDownload.Count != 0))
            {
                return string.Empty; // 通信中なのでアップロード出来ない
            }

            // オンラインでなければ読み込み出来ない
            if (this.onlineStatus == false)
            {
                return string.Empty;
            }

            // 複数選択か確認する
            DTMInformationSchemaFDT dtmInformation = this.catalogInfo.Information.Items[0] as DTMInformationSchemaFDT;
            if (paramId.Contains("|"))
            {
                if ((dtmInformation.DtmInfo.VersionInformation[0].descriptor == null) || !this.IsDownloadMultiSelectable)
                {
                    return string.Empty;
                }
            }

            // アップロードを行う
            string value = string.Empty;
            IDtmOnlineParameter idtmOnlineParameter;
            string path = MakeParameterXPath(paramId);
            if (!string.IsNullOrEmpty(path))
            {
                idtmOnlineParameter = (IDtmOnlineParameter)this.comIDtm;
                value = Guid.NewGuid().ToString();
                bool retCode = idtmOnlineParameter.UploadRequest(value, path);
                if (retCode)
                {
                    this.activeUpload.Add(value);
                }
                else
                {
                    value = string.Empty;
                }
            }

            return value;
        }

        /// <summary>
        /// アップロード終了確認
        /// </summary>
        /// <returns>void</returns>
        internal void NotifyUploaded(string invokeId, bool success)
        {
            // 監視リストから外す
            this.activeUpload.Remove(invokeId);
        }

        // ------------------------------------------------------------------

        /// <summary>
        /// IDtmFunctionsを実行し機能の一覧を DRのdfeマップに出力する。
        /// </summary>
        /// <returns>void</returns>
        internal void GetFunctions()
        {
            // Requests the function list with a fixed operation phase document whose
            // operationPhase is "notSupported", then replaces the cached function schema with the
            // parsed answer; StartFunction depends on this cache.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Get function " + this.catalogInfo.DtmVersion.name);
            // OperationPhase =NotSupport  See FCD spec 
            string notSupportXml = "<?xml version=\"1.0\"?><FDT xmlns=\"x-schema:FDTOperationPhaseSchema.xml\" operationPhase=\"notSupported\"/>";
            string src = this.comIDtm.GetFunctions(notSupportXml);

            // ここではfdtContextは必要ない
            DTMFunctionsSchema funcs = new DTMFunctionsSchema();
            funcs.Deserialize(src);
            this.functions = funcs;
        }

        /// <summary>
        /// Prefers a CLSID given directly by the object. If there is none, it resolves the object's
        /// ProgID through CLSIDFromProgID, where a return of 0 means success. It returns empty when
        /// the object lacks the ActiveX information interface or neither lookup yields an id, which
        /// tells StartFunction to try an application instead.
        /// </summary>
        private string GetActiveXUuid(string functionCallXml)
        {
            string uuid = string.Empty;
            string progid = string.Empty;
            if (this.comIDtm is IDtmActiveXInformation)
            {
                IDtmActiveXInformation activex = (IDtmActiveXInformation)this.comIDtm;
                uuid = activex.GetActiveXGuid(functionCallXml);
                if ((uuid == null) || (uuid == string.Empty))
                {
                    progid = activex.GetActiveXProgId(functionCallXml);
                    if ((progid != null) && (progid != string.Empty))
                    {
                        Guid guid;
                        int ret = UnsafeNativeMethods.CLSIDFromProgID(progid, out guid);
                        if (ret == 0)
                        {
                            uuid = guid.ToString();
                        }
                    }
                }
            }

            return uuid;
        }

        /// <summary>
        /// Looks the function up, copies its id into the shared call template and picks a launch
        /// route. A function without a GUI is invoked directly; a GUI function with an ActiveX id
        /// becomes a hosted control; one without becomes an application. Every route uses a fresh
        /// GUID invoke id, which is returned on success. Failure on any route throws
        /// InvalidOperationException, and an unknown funcId throws ArgumentException.
        /// </summary>
        internal string StartFunction(string funcId)
        {
            // IDtmApplication
            // IDtmActiveX
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Start function " + this.catalogInfo.DtmVersion.name);

            bool status = false;
            IDeviceActiveX activex = null;
            Guid invokeGuid = Guid.NewGuid();
            string invokeId = invokeGuid.ToString();
            object function = this.functions.QueryFunction(funcId);    // <Function>はFDT-CAT-DS#3-1-10-4,5でどちらもTypeは"Function"になっているので再起可能
            if (function == null)
            {
                throw new ArgumentException(Draviria.DeviceContainer.Properties.Resources.FunctionErrorText);
            }

            // values
            int hasGUI = 0;
            string name = string.Empty;
            string help = string.Empty;
            string label = string.Empty;
            string path = string.Empty;
            // A plain function takes its GUI need from hasGUI only when that attribute is present,
            // otherwise 0. A standard function always needs a GUI and uses its application id as
            // the label.
            if (function.GetType() == typeof(DTMFunctionsSchemaFunction))
            {
                DTMFunctionsSchemaFunction f = function as DTMFunctionsSchemaFunction;
                name = f.name;
                help = f.help;
                label = f.label;
                if (f.Icon.Length != 0)
                {
                    path = f.Icon[0].path;
                }

                if (f.hasGUISpecified)
                {
                    hasGUI = f.hasGUI;
                }

                // The template is shared by all calls, so the functionId written here replaces the
                // previous call's id. Any other function object type leaves both the template and
                // hasGUI untouched, which sends it down the non-GUI path.
                this.functionCall.Items[0].FDTFunctionCall[0].functionId = f.functionId;
                this.functionCall.Items[0].FDTFunctionCall[0].functionIdSpecified = f.functionIdSpecified;
            }

            if (function.GetType() == typeof(DTMFunctionsSchemaStandardFunction))
            {
                DTMFunctionsSchemaStandardFunction f = function as DTMFunctionsSchemaStandardFunction;
                name = f.name;
                help = f.help;
                label = f.ApplicationId.applicationId;
                if (f.Icon.Length != 0)
                {
                    path = f.Icon[0].path;
                }

                hasGUI = 1;
                this.functionCall.Items[0].FDTFunctionCall[0].functionId = f.functionId;
                this.functionCall.Items[0].FDTFunctionCall[0].functionIdSpecified = f.functionIdSpecified;
            }

            // DTM実装依存の関数呼び出し用XMLを取得する
            string functionCallXml = this.functionCall.SerializeXdr();
            // A hasGUI value of 0 selects the non-GUI path; its entry leaves activeFunction
            // through NotifyFunctionClosed.
            if (hasGUI == 0)
            {
                // UI無し
                status = this.comIDtm.InvokeFunctionRequest(invokeId, functionCallXml);
                if (!status)
                {
                    throw new InvalidOperationException(Draviria.DeviceContainer.Properties.Resources.FunctionErrorText);
                }

                this.activeFunction.Add(invokeId, funcId);
                return invokeId;
            }
            string uuid = this.GetActiveXUuid(functionCallXml);
            if ((uuid == null) || (uuid == string.Empty))
            {
                // IDtmApplication
                if (this.comIDtm is IDtmApplication)
                {
                    IDtmApplication dtmApplication = (IDtmApplication)this.comIDtm;
                    // The id is registered before StartApplication and removed again when the
                    // start returns false, so a failed start leaves no entry behind.
                    this.activeApplication.Add(invokeId, funcId);
                    status = dtmApplication.StartApplication(invokeId, functionCallXml, name);
                    if (!status)
                    {
                        if (this.activeApplication.ContainsKey(invokeId))
                        {
                            this.activeApplication.Remove(invokeId);
                        }
                    }
                }
                else
                {
                    // Without IDtmApplication there is no route for a GUI function that lacks an
                    // ActiveX id, so the call fails.
                    status = false;
                }
            }
            else
            {
                // IDtmActivexを実装するDTM実装
                activex = this.CreateActiveXControl(invokeId, functionCallXml, uuid);
                // CreateActiveXControl has already registered the control; only its display fields
                // are filled in here.
                if (activex != null)
                {
                    activex.Name = name;
                    activex.Text = label;
                    activex.Help = help;
                    activex.IconPath = path;
                    status = true;
                }
                else
                {
                    status = false;
                }
            }

            if (!status)
            {
                throw new InvalidOperationException(Draviria.DeviceContainer.Properties.Resources.FunctionErrorText);
            }

            return invokeId;
        }

        /// <summary>
        /// 通信チャンネル削除前のClientFileクローズ時
        /// </summary>
        internal bool CloseFunction(string id)
        {
            // Looks for the id among ActiveX controls first and then among applications, releasing
            // or stopping each match. The result is that of the last matching action, and an id
            // found in neither table returns true. Non-GUI functions in activeFunction are not
            // affected.
            bool status = true;
            // invokeId 経は管理テーブルのコピー
            string[] invokeId = new string[this.activeAxControl.Count];
            this.activeAxControl.Keys.CopyTo(invokeId, 0);
            foreach (string targetId in invokeId)
            {
                if (targetId == id)
                {
                    status = this.ReleaseActiveXControl(targetId);
                }
            }

            // invokeId 経は管理テーブルのコピー
            invokeId = new string[this.activeApplication.Count];
            this.activeApplication.Keys.CopyTo(invokeId, 0);
            foreach (string targetId in invokeId)
            {
                if (targetId == id)
                {
                    status = this.StopApplication(targetId);
                }
            }

            return status;
        }

        /// <summary>
        /// 関数終了確認
        /// </summary>
        internal void NotifyFunctionClosed(string invokeId, bool success)
        {
            // Removing an unknown id does nothing; a failed close is only logged.
            this.activeFunction.Remove(invokeId);
            if (!success)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "To close the function is failed. " + this.catalogInfo.DtmVersion.name);
            }
        }

        /// <summary>
        /// ActiveX で致命的なエラー報告を受ける
        /// </summary>
        private void ActiveXFatalErrorOccured(string invokeId)
        {
            // Unsubscribes before Dispose so the wrapper's event no longer refers to this proxy,
            // then drops the wrapper from the table. An id that is no longer tracked is ignored.
            if (this.activeAxControl.ContainsKey(invokeId))
            {
                // コントロールを探す
                IDeviceActiveX axControl = this.activeAxControl[invokeId];

                // 報告メソッドを除去して dispose
                axControl.FatalErrorEvent -= new ActivexFatalErrorHandler(this.ActiveXFatalErrorOccured);
                axControl.Dispose();
                // 管理テーブルから除去する
                this.activeAxControl.Remove(invokeId);
            }
        }

        /// <summary>
        /// Activex形式のアプリケーションコントロールを実行する
        /// </summary>
        internal IDeviceActiveX CreateActiveXControl(string invokeId, string functionCallXml, string uuid)
        {
            // Creates the control from its CLSID and wraps it: a true COM object gets an
            // ActiveXControlWrapper built from the uuid string, and a managed object is wrapped
            // directly. The wrapper receives the invoke id, call XML and device object, is
            // subscribed for fatal errors and is registered under the invoke id. Any exception is
            // logged and null is returned, which StartFunction turns into a failure.
            IDeviceActiveX rtn = null;
            try
            {
                Guid guid = new Guid(uuid);
                object obj = UnsafeNativeMethods.CreateObject(guid);
                if (obj != null)
                {
                    if (Marshal.IsComObject(obj))
                    {
                        // ActiveXControlWrapperクラスで包んだ型情報を生成、注入する
                        // ActiveXControlWrapperクラスはIDeviceActiveXを継承している
                        ActiveXControlWrapper activeXControlWrapper = new ActiveXControlWrapper(uuid);

                        // ActiveXクライアントファイルを起動する
                        activeXControlWrapper.SetEnviroment(invokeId, functionCallXml, this.comIDtm);
                        rtn = activeXControlWrapper;
                    }
                    else
                    {
                        // ManagedActiveXControlWrapperクラスで包んだ型情報を生成、注入する
                        // ManagedActiveXControlWrapperクラスはIDeviceActiveXを継承している
                        ManagedActiveXControlWrapper managedActiveXControlWrapper = new ManagedActiveXControlWrapper(obj);

                        // ActiveXクライアントファイルを起動する
                        managedActiveXControlWrapper.SetEnviroment(invokeId, functionCallXml, this.comIDtm);
                        rtn = managedActiveXControlWrapper;
                    }

                    rtn.FatalErrorEvent += new ActivexFatalErrorHandler(this.ActiveXFatalErrorOccured);

                    // 活動中のクライアントファイルとして登録する
                    this.activeAxControl.Add(invokeId, rtn);
                }
            }
            catch (Exception ee)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
            }

            return rtn;
        }

        /// <summary>
        /// ActiveXクライアントファイルを解放する
        /// </summary>
        internal bool ReleaseActiveXControl(string invokeId)
        {
            // Only asks the control to prepare for release and returns its answer; the entry stays
            // in the table until NotifyAxControlClosed. Unknown ids report true.
            bool result = true;

            if (this.activeAxControl.ContainsKey(invokeId))
            {
                result = this.activeAxControl[invokeId].ComPrepareToRelease();
            }

            return result;
        }

        /// <summary>
        /// クローズ報告受付：ApplicationでClientFileを開いているユーザーが報告する
        /// </summary>
        internal void NotifyAxControlClosed(object sender, FdtEventArgs e)
        {
            // Disposes the wrapper and removes it. Terminate's wait loop can end early only after
            // these removals have emptied the table.
            string invokeId = e.Id;
            if (this.activeAxControl.ContainsKey(invokeId))
            {
                IDisposable disposableActiveX = this.activeAxControl[invokeId];
                disposableActiveX.Dispose();

                this.activeAxControl.Remove(invokeId);  // FDTRelease をしたフレーム数を数えながら他のインスタンスをの残数を数える
            }
        }

        /// <summary>
        /// アプリケーションを停止する
        /// </summary>
        internal bool StopApplication(string invokeId)
        {
            // Asks the object to exit the application and returns its answer.
            // NotifyApplicationClosed removes the table entry later; this method does not. The
            // cast throws when the object lacks IDtmApplication.
            IDtmApplication dtmApplication = (IDtmApplication)this.comIDtm;
            bool status = dtmApplication.ExitApplication(invokeId);
            return status;
        }

        /// <summary>
        /// アプリケーションの終了を通知する
        /// </summary>
        internal void NotifyApplicationClosed(string invokeId)
        {
            // Removing an unknown id does nothing.
            this.activeApplication.Remove(invokeId);    // FDTRelease をしたフレーム数を数えながら他のインスタンスをの残数を数える
        }

        // ------------------------------------------------------------------

        /// <summary>
        /// IDtmActionを実行する
        /// </summary>
        internal string CompareOnlineDataSet(out Fdt_EnumeratorEntry[] unmatchList)
        {
            // Runs only for online objects with the diagnosis interface; otherwise it returns
            // empty with an empty mismatch array. A CompareResult answer yields its statusFlag,
            // plus its enumerator entries when present. Other answer types give empty, and any
            // exception is logged and returns empty.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Compare parameter with online " + this.catalogInfo.DtmVersion.name);
            string result = string.Empty;
            // Assigned first so the out parameter is set on every return path. It stays empty
            // unless a CompareResult carries status information.
            unmatchList = new Fdt_EnumeratorEntry[] { };
            if ((this.comIDtm is IDtmOnlineDiagnosis) && this.onlineStatus)
            {
                try
                {
                    // オフラインデータとオンラインデータの比較を行う

                    IDtmOnlineDiagnosis dm = (IDtmOnlineDiagnosis)this.comIDtm;
                    string src = dm.Compare();

                    // 比較結果を取得する
                    DTMOnlineCompareSchema compareResult = new DTMOnlineCompareSchema();
                    compareResult.Deserialize(src);

                    if (compareResult.Items.groupInFDT.GetType() == typeof(DTMOnlineCompareSchemaCompareResult))
                    {
                        // オフラインとオンラインが一致かどうか
                        DTMOnlineCompareSchemaCompareResult dtmOnlineCompareSchemaCompareResult = (DTMOnlineCompareSchemaCompareResult)compareResult.Items.groupInFDT;
                        result = dtmOnlineCompareSchemaCompareResult.statusFlag;

                        // 表示するデータがあれば表示する
                        if (dtmOnlineCompareSchemaCompareResult.StatusInformation != null)
                        {
                            unmatchList = dtmOnlineCompareSchemaCompareResult.StatusInformation.EnumeratorEntry;
                        }
                    }
                }
                catch (Exception ee)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
                    result = string.Empty;
                }
            }
            return result;
        }

        /// <summary>
        /// IDtmActionを実行する
        /// </summary>
        internal string GetDeviceStatus()
        {
            // Returns the statusFlag attribute of the device status document. It returns empty
            // when the device is offline or the interface is missing, and on any error, which the
            // bare catch swallows without logging.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Get device status " + this.catalogInfo.DtmVersion.name);

            // Namespace table for the XPath lookup: the prefix "fdt" maps to the data types schema
            // and the unprefixed namespace to the device status schema, so
            // "//DtmDeviceStatus/@fdt:statusFlag" resolves.
            string[,] schemaInfo = new string[,] { { "fdt", "FDTDataTypesSchema.xml" }, { string.Empty, "DTMDeviceStatusSchema.xml" } };
            string statusFlag = string.Empty;

            // 設定を取得する
            if ((this.comIDtm is IDtmOnlineDiagnosis) && this.onlineStatus)
            {
                try
                {
                    IDtmOnlineDiagnosis dm = (IDtmOnlineDiagnosis)this.comIDtm;
                    string deviceStatus = dm.GetDeviceStatus();

                    MsXmlDocument document = new MsXmlDocument(schemaInfo);
                    document.LoadXmlDoc(deviceStatus);

                    statusFlag = document.GetXmlNodeValue("//DtmDeviceStatus/@fdt:statusFlag");
                }
                catch
                {
                    statusFlag = string.Empty;
                }
            }

            return statusFlag;
        }

        /// <summary>
        /// IDtmFdutEvents を実装しないネットワークからDR登録DTMに通知する
        /// </summary>
        internal void NotifyChildParameterChanged(string systemTag)
        {
            // 変更通知を送る
            IFdtEvents fdtEvents = (IFdtEvents)this.comIDtm;
            // Forwards the child's system tag to the object's event interface; the cast throws
            // InvalidCastException when the object does not implement IFdtEvents.
            fdtEvents.OnChildParameterChanged(systemTag);
        }

        /// <summary>
        /// IDtmFdutEvents を実装しないDTMからのイベントを処理する
        /// </summary>
        internal void NotifyReferencedParameterChanged(string systemTag, string parameter)
        {
            // 変更通知を送る
            IFdtEvents fdtEvents = (IFdtEvents)this.comIDtm;
            // Forwards a changed parameter of the given system tag in the same way, with the same
            // cast requirement.
            fdtEvents.OnParameterChanged(systemTag, parameter);
        }

        /// <summary>
        /// Reademunk
        /// </summary>
        private void ReadOnline(OnlineRequest req)
        {
            // Builds a read template from the request's item ids and sends it under the request's
            // invoke id; StoreReadResponse matches the answer by that invoke id.
            IDtmSingleDeviceDataAccess single = (IDtmSingleDeviceDataAccess)this.comIDtm;

            DTMItemListSchema list = new DTMItemListSchema();
            list.MakeReadTemplate(req.readList);
            string src = list.SerializeXdr();
            single.ReadRequest(req.invokeId, src);
        }

        /// <summary>
        /// Writeemunk
        /// </summary>
        private void WriteOnline(OnlineRequest req)
        {
            // Write counterpart of ReadOnline; StoreWriteResponse matches the confirmation by
            // invoke id.
            IDtmSingleDeviceDataAccess single = (IDtmSingleDeviceDataAccess)this.comIDtm;

            DTMItemListSchema list = new DTMItemListSchema();
            list.MakeWriteTemplate(req.writeList);
            string src = list.SerializeXdr();
            single.WriteRequest(req.invokeId, src);
        }

        /// <summary>
        /// Online情報の取得
        /// </summary>
        /// <returns></returns>
        private bool InvokeOnlineAccessRequest(OnlineRequest req)
        {
            // Queues the request (null only rechecks the queue) and, under the lock, takes the
            // next one only when none is active, so at most one read or write is outstanding. On
            // an exception the container, if it implements the data access events, gets an empty
            // response for that id, and false is returned. activeOnlineAccess stays set until a
            // response or an abort clears it. When nothing is started, true is returned.
            bool status = true;
            OnlineRequest invoke = null;
            lock (this.onlineAccessLocker)
            {
                if (req != null)
                {
                    this.onlineRequestQueue.Enqueue(req);
                }

                // アクティブな要求があれば次の要求は取り出さない
                if ((this.activeOnlineAccess == null) && (this.onlineRequestQueue.Count > 0))
                {
                    invoke = this.onlineRequestQueue.Dequeue();
                    this.activeOnlineAccess = invoke;
                }
            }

            // The object is called after the lock is released, so other threads can queue or abort
            // requests while the call runs.
            if (invoke != null)
            {
                // 誰にも邪魔されなくなったら書き込み
                try
                {
                    if (invoke.isWrite == true)
                    {
                        this.WriteOnline(invoke);
                    }
                    else
                    {
                        this.ReadOnline(invoke);
                    }
                }
                catch (Exception ee)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);

                    // DTMでパラメータアクセスエラ－エラー時
                    if (this.comIFdtContainer is IDtmSingleDeviceDataAccessEvents)
                    {
                        IDtmSingleDeviceDataAccessEvents iDtmSingleDeviceDataAccessEvents = (IDtmSingleDeviceDataAccessEvents)this.comIFdtContainer;
                        if (invoke.isWrite)
                        {
                            iDtmSingleDeviceDataAccessEvents.OnWriteResponse(invoke.invokeId, string.Empty);
                        }
                        else
                        {
                            iDtmSingleDeviceDataAccessEvents.OnReadResponse(invoke.invokeId, string.Empty);
                        }
                    }

                    status = false;
                }
            }

            return status;
        }

        /// <summary>
        /// オンラインパラメータの要求を取り消す
        /// </summary>
        /// <returns></returns>
        public void AbortOnlineParams(string canceledInvokeId)
        {
            // Cycles the queue once, dequeuing Count items and re-enqueuing those with other ids,
            // so order is kept: [a, b, a] with a cancelled becomes [b]. If the active request is
            // the one cancelled, the object is asked to cancel it (errors only logged) and the
            // slot is freed. The next queued request is then started.
            lock (this.onlineAccessLocker)
            {
                // キャンセルすべき要求を取り除く
                int counter = this.onlineRequestQueue.Count;
                for (int i = 0; i < counter; i++)
                {
                    OnlineRequest req = this.onlineRequestQueue.Dequeue();
                    if (req.invokeId != canceledInvokeId)
                    {
                        this.onlineRequestQueue.Enqueue(req);
                    }
                }

                // もし現在の通信要求がキャンセル対象だったら強制リセットする
                if ((this.activeOnlineAccess != null) && (this.activeOnlineAccess.invokeId == canceledInvokeId))
                {
                    try
                    {
                        IDtmSingleDeviceDataAccess dataAccess = (IDtmSingleDeviceDataAccess)this.comIDtm;
                        dataAccess.CancelRequest(this.activeOnlineAccess.invokeId);
                    }
                    catch (Exception ee)
                    {
                        NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
                        // IDtmSingleDeviceDataAccess 未対応のDTM
                    }

                    // クリアフラグを立てる
                    this.activeOnlineAccess = null;
                }
            }

            // 次のアクセス要求を投げる
            this.InvokeOnlineAccessRequest(null);
        }

        /// <summary>
        /// オンラインパラメータの読み込み
        /// </summary>
        /// <returns></returns>
        public bool GetOnlineParams(string invokeId, ICollection<string> items)
        {
            // Returns false when the object lacks single device access, is offline, or no items
            // are given. Otherwise it queues a read and returns whether starting the queue raised
            // no error. The request actually started may be an earlier queued one, and true does
            // not mean the read has finished.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Verbose, 3, "Read online parameter from " + this.catalogInfo.DtmVersion.name + " at " + System.DateTime.Now.TimeOfDay.ToString());
            if (!(this.comIDtm is IDtmSingleDeviceDataAccess))
            {
                return false;
            }

            if (this.onlineStatus == false)
            {
                return false;
            }

            if (items == null || items.Count == 0)
            {
                return false;
            }

            OnlineRequest req = new OnlineRequest();
            // Invoke ids are stored in lower case, so an abort or response must use the lower case
            // form to match; "ABC" is queued as "abc".
            req.invokeId = invokeId.ToLowerInvariant();
            req.isWrite = false;
            req.readList = items;
            req.timeStamp = System.DateTime.Now;

            bool result = this.InvokeOnlineAccessRequest(req);

            return result;
        }

        /// <summary>
        /// オンラインパラメータの書き込み
        /// </summary>
        /// <returns></returns>
        public string SetOnlineParams(IDictionary<string, Fdt_Variant> items)
        {
            // Same preconditions as GetOnlineParams, but it returns a new GUID invoke id for the
            // write. It returns empty on refusal or when starting the queue failed, and the write
            // may still be waiting in the queue when the id is returned.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Write online parameter to " + this.catalogInfo.DtmVersion.name);
            if (!(this.comIDtm is IDtmSingleDeviceDataAccess))
            {
                return string.Empty;
            }

            if (this.onlineStatus == false)
            {
                return string.Empty;
            }

            if (items == null || items.Count == 0)
            {
                return string.Empty;
            }

            Guid guid = Guid.NewGuid();
            string invokeId = guid.ToString();
            OnlineRequest req = new OnlineRequest();
            req.invokeId = invokeId;
            req.isWrite = true;
            req.writeList = items;
            req.timeStamp = System.DateTime.Now;

            bool status = this.InvokeOnlineAccessRequest(req);
            if (!status)
            {
                invokeId = string.Empty;
            }

            return invokeId;
        }

        /// <summary>
        /// オンラインパラメータ情報の読み込みを行う
        /// </summary>
        internal bool GetOnlineParamsList()
        {
            // IDtmパラメータ情報取得
            if (!(this.comIDtm is IDtmSingleDeviceDataAccess))
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Interface IDtmSingleDeviceDataAccess is not supported by " + this.catalogInfo.DtmVersion.name);
                return false;
            }

            // Requests the online item list asynchronously and keeps the invoke id in
            // activeOnlineList until StoreOnlineParamsList stores the answer. The online flag is
            // not checked here.
            IDtmSingleDeviceDataAccess dataAccess = (IDtmSingleDeviceDataAccess)this.comIDtm;

            Guid guid = Guid.NewGuid();
            string invokeId = guid.ToString();
            this.activeOnlineList = invokeId;

            dataAccess.ItemListRequest(invokeId);

            return true;
        }

        /// <summary>
        /// オンライン読み込みデータをプール
        /// </summary>
        internal IDictionary<string, Fdt_Variant> StoreReadResponse(string invokeId, string response)
        {
            // Parses the answer into a map from item id to value, skipping items without a variant
            // value. A parse error or a duplicate item id is logged, and the entries added before
            // it are kept. The map is returned only when invokeId matches the active request,
            // which also frees the slot; otherwise an empty map is returned. Either way the next
            // queued request is started.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Verbose, 3, "Online read is responsed from " + this.catalogInfo.DtmVersion.name + " at " + System.DateTime.Now.TimeOfDay.ToString());
            IDictionary<string, Fdt_Variant> list = new Dictionary<string, Fdt_Variant>();
            if (!string.IsNullOrEmpty(response))
            {
                try
                {
                    DTMItemListSchema schema = new DTMItemListSchema();
                    schema.Deserialize(response);

                    if ((schema.Items != null) && (schema.Items.groupInFDT is DTMItemListSchemaDtmItemList))
                    {
                        foreach (DTMItemListSchemaDtmItem item in ((DTMItemListSchemaDtmItemList)schema.Items.groupInFDT).DtmItem)
                        {
                            if (item.GroupInDtmItem is Fdt_Variant)
                            {
                                list.Add(item.id, (Fdt_Variant)item.GroupInDtmItem);
                            }
                        }
                    }
                }
                catch (Exception ee)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
                    // 読み込み失敗
                }
            }

            // モデルリストに残しておく
            lock (this.onlineAccessLocker)
            {
                // Only the response to the active request frees the slot; a late response for an
                // aborted id is emptied so that its values are not returned.
                if ((this.activeOnlineAccess != null) && (this.activeOnlineAccess.invokeId == invokeId))
                {
                    this.activeOnlineAccess = null;
                }
                else
                {
                    // キャンセルされた要求のinvoke idは廃棄する準備に入る
                    list.Clear();
                }
            }

            // 次のアクセス要求を投げる
            this.InvokeOnlineAccessRequest(null);

            return list;
        }

        /// <summary>
        /// オンライン書き戻し確認データをプール
        /// </summary>
        internal IDictionary<string, Fdt_Variant> StoreWriteResponse(string invokeId, string response)
        {
            // Applies the same matching, slot release and queue continuation as StoreReadResponse
            // to write confirmations.
            IDictionary<string, Fdt_Variant> list = new Dictionary<string, Fdt_Variant>();
            if (!string.IsNullOrEmpty(response))
            {
                try
                {
                    DTMItemListSchema schema = new DTMItemListSchema();
                    schema.Deserialize(response);

                    if ((schema.Items != null) && (schema.Items.groupInFDT is DTMItemListSchemaDtmItemList))
                    {
                        foreach (DTMItemListSchemaDtmItem item in ((DTMItemListSchemaDtmItemList)schema.Items.groupInFDT).DtmItem)
                        {
                            if (item.GroupInDtmItem is Fdt_Variant)
                            {
                                list.Add(item.id, (Fdt_Variant)item.GroupInDtmItem);
                            }
                        }
                    }
                }
                catch (Exception ee)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
                    // 読み込み失敗
                }
            }

            // モデルリストに残しておく
            lock (this.onlineAccessLocker)
            {
                if ((this.activeOnlineAccess != null) && (this.activeOnlineAccess.invokeId == invokeId))
                {
                    this.activeOnlineAccess = null;
                }
                else
                {
                    // キャンセルされた要求のinvoke idは廃棄する準備に入る
                    list.Clear();
                }
            }

            // 次のアクセス要求を投げる
            this.InvokeOnlineAccessRequest(null);

            return list;
        }

        /// <summary>
        /// オンラインパラメータ情報の読み込み終了
        /// </summary>
        internal void StoreOnlineParamsList(string response)
        {
            // Replaces the cached online item list with the parsed answer and clears the pending
            // id. A parse exception propagates and leaves both unchanged.
            DTMItemListSchema schema = new DTMItemListSchema();
            schema.Deserialize(response);
            this.onlineItemList = schema;
            this.activeOnlineList = string.Empty;
        }

        /// <summary>
        /// オフラインパラメータ情報の読み込みを行う
        /// </summary>
        public IDictionary<string, Fdt_Variant> GetOfflineParams(ICollection<string> items)
        {
            // Synchronous read from the object's stored instance data rather than from the device.
            // Returns null when the interface is missing, no items are requested, or reading or
            // parsing fails, including a duplicate item id. Otherwise it returns a map of only the
            // items that carry a variant value, which may be empty.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Try to get offline parameter from " + this.catalogInfo.DtmVersion.name);

            if (!(this.comIDtm is IDtmSingleInstanceDataAccess))
            {
                return null;
            }

            if (items == null || items.Count == 0)
            {
                return null;
            }

            DTMItemListSchema template = new DTMItemListSchema();
            template.MakeReadTemplate(items);
            string src = template.SerializeXdr();

            IDictionary<string, Fdt_Variant> list = new Dictionary<string, Fdt_Variant>();
            IDtmSingleInstanceDataAccess dataAccess = (IDtmSingleInstanceDataAccess)this.comIDtm;

            try
            {
                string result = dataAccess.Read(src);
                DTMItemListSchema schema = new DTMItemListSchema();
                schema.Deserialize(result);

                if ((schema.Items != null) && (schema.Items.groupInFDT is DTMItemListSchemaDtmItemList))
                {
                    foreach (DTMItemListSchemaDtmItem item in ((DTMItemListSchemaDtmItemList)schema.Items.groupInFDT).DtmItem)
                    {
                        if (item.GroupInDtmItem is Fdt_Variant)
                        {
                            list.Add(item.id, (Fdt_Variant)item.GroupInDtmItem);
                        }
                    }
                }
            }
            catch (Exception ee)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
                list = null;
            }

            return list;
        }

        /// <summary>
        /// オフラインパラメータ情報の書き込み
        /// </summary>
        public IDictionary<string, Fdt_Variant> SetOfflineParams(IDictionary<string, Fdt_Variant> items)
        {
            // Synchronous write counterpart of GetOfflineParams with the same null rules; the
            // returned map holds the variant values found in the object's answer.
            NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Try to set online parameter to " + this.catalogInfo.DtmVersion.name);

            if (!(this.comIDtm is IDtmSingleInstanceDataAccess))
            {
                return null;
            }

            if (items == null || items.Count == 0)
            {
                return null;
            }

            DTMItemListSchema template = new DTMItemListSchema();
            template.MakeWriteTemplate(items);
            string src = template.SerializeXdr();

            IDictionary<string, Fdt_Variant> list = new Dictionary<string, Fdt_Variant>();
            IDtmSingleInstanceDataAccess dataAccess = (IDtmSingleInstanceDataAccess)this.comIDtm;

            try
            {
                string result = dataAccess.Write(src);
                DTMItemListSchema schema = new DTMItemListSchema();
                schema.Deserialize(result);

                if ((schema.Items != null) && (schema.Items.groupInFDT is DTMItemListSchemaDtmItemList))
                {
                    foreach (DTMItemListSchemaDtmItem item in ((DTMItemListSchemaDtmItemList)schema.Items.groupInFDT).DtmItem)
                    {
                        if (item.GroupInDtmItem is Fdt_Variant)
                        {
                            list.Add(item.id, (Fdt_Variant)item.GroupInDtmItem);
                        }
                    }
                }
            }
            catch (Exception ee)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
                list = null;
            }

            return list;
        }

        /// <summary>
        /// オフラインパラメータ情報の読み込みを行う
        /// </summary>
        internal bool GetOfflineParamsList()
        {
            // IDtmパラメータ情報取得
            if (!(this.comIDtm is IDtmSingleInstanceDataAccess))
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Information, 3, "Interface IDtmSingleInstanceDataAccess is not supported by " + this.catalogInfo.DtmVersion.name);
                return false;
            }

            // Caches the object's offline item list. A failure is logged, leaves the previous
            // cache in place and returns false.
            bool result = false;
            IDtmSingleInstanceDataAccess dataAccess = (IDtmSingleInstanceDataAccess)this.comIDtm;
            try
            {
                string itemList = dataAccess.GetItemList();
                DTMItemListSchema schema = new DTMItemListSchema();
                schema.Deserialize(itemList);
                this.offlineItemList = schema;
                result = true;
            }
            catch (Exception ee)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 3, this.catalogInfo.DtmVersion.name + ", " + ee.Message + "\n" + ee.StackTrace);
                // 読み込み失敗
                result = false;
            }

            return result;
        }

        // --- Persist (Save/LOad) ---
        /// <summary>
        /// 内部データの初期化
        ///  (注)常に初期値を指すように、privateDataClientを参照しない
        /// </summary>
        private void PersistInit()
        {
            // Creates an empty container matching the object's persistence interface, checking
            // stream first and then property bag, and calls InitNew. The new container replaces
            // dtmPrivateData. An object with neither interface keeps the old data, and only a
            // warning is logged.
            if (this.comIDtm is UCOMIPersistStreamInit)
            {
                this.dtmPrivateData = new MemoryStream();
                UCOMIPersistStreamInit iPersistStreamInit = (UCOMIPersistStreamInit)this.comIDtm;
                iPersistStreamInit.InitNew();
                return;
            }

            if (this.comIDtm is UCOMIPersistPropertyBag)
            {
                this.dtmPrivateData = new Dictionary<string, object>();
                UCOMIPersistPropertyBag iPersistPropertyBag = (UCOMIPersistPropertyBag)this.comIDtm;
                iPersistPropertyBag.InitNew();
                return;
            }

            NetworkTopology.Trace.TraceEvent(TraceEventType.Warning, 3, this.name + " unable IPersistXXX");
        }

        // ------------------------------------------------------------------
        // IPropertyBagインターフェース
        // ------------------------------------------------------------------
        /// <summary>
        /// 値を読み込む
        /// </summary>
        public void Read(string pszPropName, out Object pVar, UCOMIErrorLog pErrorLog)
        {
            // Serves the property bag interface from dtmPrivateData, which must hold the
            // dictionary set up for property bag objects. With a MemoryStream the cast throws
            // InvalidCastException, and a missing name throws ArgumentException; the error log
            // argument is not used.
            IDictionary<string, object> privatePropertyBag = (IDictionary<string, object>)this.dtmPrivateData;
            if (privatePropertyBag.ContainsKey(pszPropName) == false)
            {
                // キー名を見つけられなかったため
                throw new ArgumentException(Draviria.DeviceContainer.Properties.Resources.IncorrectArgumentText);
            }
            pVar = privatePropertyBag[pszPropName];
        }

        /// <summary>
        /// 値を書き込む
        /// </summary>
        public void Write(string pszPropName, ref Object pVar)
        {
            // Overwrites the value of an existing name and adds a new name otherwise;
            // remove-then-add keeps exactly one entry per name.
            IDictionary<string, object> privatePropertyBag = (IDictionary<string, object>)this.dtmPrivateData;

            // 既存のデータに更新
            if (privatePropertyBag.ContainsKey(pszPropName))
            {
                privatePropertyBag.Remove(pszPropName);
                privatePropertyBag.Add(pszPropName, pVar);
            }
            else
            {
                privatePropertyBag.Add(pszPropName, pVar); // 新規データの追加
            }
        }

        /// <summary>
        /// Errors reported through the property bag are accepted and discarded.
        /// </summary>
        public void AddError(string pszPropName, System.Runtime.InteropServices.EXCEPINFO pExcepInfo)
        {
            return;
        }
    }
}
