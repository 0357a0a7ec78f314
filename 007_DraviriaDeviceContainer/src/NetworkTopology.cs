/*
 * Hosts device tool proxies in a dictionary keyed by system tag, and records each
 * child-to-parent-channel link as a DtmLinkData entry in topologyRelation, which the parent, child
 * and root queries read. Adding runs CheckProtocolMatching, CreateDtm, Init and a channel link.
 * Deleting works leaves first, disconnecting and unlinking before Delete and Terminate. Apart from
 * CreateDtm's failure cleanup, a dictionary entry is dropped only in ReleaseDtm, when
 * ReleaseDtmCallback fires. Connect opens parents before a child, Disconnect closes children first
 * while pumping messages, and FireEvent/FireEventEx raise the public events by name, directly or
 * through BeginInvoke.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Draviria.DeviceSchema;
using Draviria.Integration;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// ネットワーク・topologyの機能を提供するクラスです。
    /// </summary>
    public class NetworkTopology : IDeviceManager
    {
        #region 列挙型

        /// <summary>
        /// トレースIDを表す定数です。
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1028:EnumStorageShouldBeInt32", Justification = "32-bit integers are not necessary here.")]
        internal enum TraceId
        {
            /// <summary>トポロジーレベル</summary>
            Topology,
            /// <summary>RawIFレベル</summary>
            RawIF,
            /// <summary>カタログレベル</summary>
            Catalog,
            /// <summary>DTMレベル</summary>
            Dtm,
            /// <summary>チャネルレベル</summary>
            Channel,
            /// <summary>ActiveXレベル</summary>
            ActiveX,
            /// <summary>XMLレベル</summary>
            Xml,
            /// <summary>未分類</summary>
            Other
        }

        #endregion 列挙型

        #region フィールド

        /// <summary>スキーマのパス</summary>
        private static string schemaPath = string.Empty;

        /// <summary>トレース</summary>
        private static TraceSource trace = new TraceSource("DeviceContainer");

        /// <summary>DTMコレクション</summary>
        private IDictionary<string, DtmProxy> dtmCollection = new Dictionary<string, DtmProxy>();

        /// <summary>DTMの参照回数</summary>
        private IDictionary<string, int> dtmReferenceCount = new Dictionary<string, int>();

        /// <summary>DTMのchildを取得するのに使用</summary>
        private IDictionary<string, string> dtmRelation = new Dictionary<string, string>();

        /// <summary>topologyの関連を管理するためのリスト</summary>
        private IList<DtmLinkData> topologyRelation = new List<DtmLinkData>();

        /// <summary>このコンテナ全体に対する情報</summary>
        private FDTUserInformationSchema userInfo = new FDTUserInformationSchema();

        /// <summary>DTMコレクションアクセス制御</summary>
        private ReaderWriterLock dtmCollectionLock = new ReaderWriterLock();

        /// <summary>ユーザーダイアログ表示可否</summary>
        private bool userDialogEnabled = true;


        #endregion フィールド

        #region プロパティ

        /// <summary>
        /// スキーマのパスを取得します。
        /// </summary>
        internal static string SchemaPath
        {
            // The backing field is static, so every container in the process shares one value. It
            // stays empty until the first constructor runs, and each later construction overwrites
            // it with that container's schema folder.
            get { return schemaPath; }
        }

        /// <summary>
        /// DTMのコレクションを取得します。
        /// </summary>
        internal IDictionary<string, DtmProxy> DtmCollection
        {
            // Hands out the live dictionary rather than a copy. Callers see and can change the
            // container's own map, and no lock is taken here.
            get { return this.dtmCollection; }
        }

        /// <summary>
        /// トレースを取得します。
        /// </summary>
        internal static TraceSource Trace
        {
            // One static trace source named "DeviceContainer" serves all instances as well as the
            // static CopyDirectoryOnlyNewerFile, so all their messages go to the same listeners.
            get { return trace; }
        }


        /// <summary>
        /// このコンテナ全体に対する情報を取得・設定します。
        /// </summary>
        public FDTUserInformationSchema UserInfo
        {
            get { return this.userInfo; }
            // Replacing the object here does not reach DTMs that already exist; they keep the
            // reference given in CreateDtm. SetUserInfo, by contrast, loops over dtmCollection to
            // push the new object to each of them.
            set { this.userInfo = value; }
        }

        /// <summary>
        /// ユーザーへの出力機能を取得・設定します。
        /// </summary>
        public IDeviceContainerOutput IOutput
        {
            // May be null. OutputMessage checks for null before calling Message, so messages are
            // silently dropped when no output is set.
            get { return this.iOutput; }
            set { this.iOutput = value; }
        }

        /// <summary>ユーザーへの出力機能</summary>
        private IDeviceContainerOutput iOutput;
        /// <summary>テンポラリファイルを書き出すためのフォルダ</summary>
        /// <remarks>このコンテナに設定。DTMに使用されます。</remarks>
        private string folderToSave;
        /// <summary>テンポラリファイルを書き出すためのフォルダ</summary>
        /// <remarks>このコンテナに設定。DTMに使用されます。</remarks>
        internal string FolderToSave
        {
            // Assigned once by newNetworkTopology and created on disk there, so the folder exists
            // for any DTM that reads this property afterwards.
            get { return this.folderToSave; }
        }

        /// <summary>FdtContainerRawIFのインスタンス</summary>
        private FdtContainerRawIF fdtContainer;

        /// <summary>デバイスカタログのインスタンス</summary>
        private DeviceCatalog deviceCatalog;

        /// <summary>
        /// デバイスカタログを取得します。
        /// </summary>
        public IDictionary<string, CatalogItem> CatalogCollection
        {
            // This and the two lists below delegate to deviceCatalog. After Releasing sets that
            // field to null, reading any of them throws NullReferenceException.
            get { return this.deviceCatalog.CatalogCollection; }
        }
        /// <summary>
        /// ベンダーリストを取得します。
        /// </summary>
        public IList<string> VendorList
        {
            get { return this.deviceCatalog.Vendors; }
        }
        /// <summary>
        /// プロトコルリストを取得します。
        /// </summary>
        public IDictionary<string, string> ProtocolList
        {
            get { return this.deviceCatalog.Protocols; }
        }


        /// <summary>
        /// 参照回数
        /// </summary>
        /// <remarks>DTM内部のチャネルで使用されます。</remarks>
        internal IDictionary<string, int> DtmReferenceCount
        {
            // Within this class, CreateDtm adds an entry starting at 0 and ReleaseDtm removes it.
            // CloseDtm reads the count and terminates a DTM only at 0, so whatever raises the
            // count keeps a DTM alive through shutdown.
            get { return this.dtmReferenceCount; }
        }

        /// <summary>コンテナ側で表示するユーザーダイアログのコールバック関数</summary>
        private BrowseAxControlCallback browseControlCallback;
        /// <summary>コンテナ側で表示するユーザーダイアログのコールバック関数</summary>
        /// <remarks>このコンテナに設定。DTM内部のチャネルで使用されます。</remarks>
        public BrowseAxControlCallback BrowseControlCallback
        {
            get { return this.browseControlCallback; }
            // OpenControlRequestX invokes this delegate through its target Form. It must be set
            // before that method runs, and the target must be a Form for anything to happen.
            set { this.browseControlCallback = value; }
        }

        /// <summary>
        /// 登録されているDTMのリストを取得します。
        /// </summary>
        public ICollection<string> RegistedDtmList
        {
            get
            {
                ICollection<string> list = null;
                // AcquireReaderLock waits at most 1000 ms and signals a timeout with
                // ApplicationException. The catch below rethrows it unchanged, so callers see the
                // timeout directly.
                try
                {
                    //Readerロック
                    this.dtmCollectionLock.AcquireReaderLock(1000);

                    // Keys is the dictionary's live key view rather than a snapshot, so the
                    // returned collection reflects additions and removals made after the reader
                    // lock is released.
                    list = this.dtmCollection.Keys;

                    //Readerロック解除
                    this.dtmCollectionLock.ReleaseReaderLock();
                }
                catch (ApplicationException)
                {
                    throw;
                }
                return list;
            }
        }

        /// <summary>
        /// ユーザーダイアログ表示可否を取得・設定します。
        /// false:表示なし true:表示あり(初期値)
        /// </summary>
        public bool UserDialogEnabled
        {
            get { return this.userDialogEnabled; }
            set { this.userDialogEnabled = value; }
        }
        /// <summary>設定されているForm</summary>
        private Form appMainForm;
        /// <summary>設定されているForm</summary>
        /// <remarks>このコンテナに設定。DTM内部のチャネルで使用されます。</remarks>
        public Form AppMainForm
        {
            // The getter is internal while the setter is public. Code outside the assembly can
            // assign the form, but only code inside it can read it back, for example channels that
            // show dialogs.
            internal get { return this.appMainForm; }
            set { this.appMainForm = value; }
        }

        #endregion プロパティ

        #region コンストラクタ

        /// <summary>
        /// コンストラクタです。
        /// </summary>
        /// <param name="outputFolder">一時ファイル出力先</param>
        public NetworkTopology(string outputFolder)
        {
            // The Schemas folder under the current AppDomain's ApplicationBase becomes the source
            // that newNetworkTopology copies schema files from.
            newNetworkTopology(outputFolder, AppDomain.CurrentDomain.SetupInformation.ApplicationBase);
        }
        /// <summary>
        /// Same as the constructor above, except that the caller chooses the base folder whose
        /// Schemas subfolder supplies the schema files.
        /// </summary>
        public NetworkTopology(string outputFolder,string applicationBase)
        {
            newNetworkTopology(outputFolder, applicationBase);
        }
        /// <summary>
        /// コンストラクタのメイン部分
        /// </summary>
        /// <param name="outputFolder">一時ファイル出力先</param>
        private void newNetworkTopology(string outputFolder, string applicationBase)
        {
            //一時ファイル出力先初期化
            if (string.IsNullOrEmpty(outputFolder))
            {
                // An empty or null outputFolder falls back to the per-user local application data
                // path of the WinForms application. The next line removes that path's last
                // character.
                string temp = Application.LocalUserAppDataPath;
                this.folderToSave = temp.Remove(temp.Length - 1); // C#, VB .Net WinFormとかで多用するユーザAppDataのパスは最後にバックスラッシュが常について回ってくる。それを削るロジック。
            }
            else
            {
                this.folderToSave = outputFolder;
            }
            // CreateDirectory also creates any missing parent folders, so a nested outputFolder
            // that does not exist yet still works.
            if (!Directory.Exists(this.folderToSave)) { Directory.CreateDirectory(this.folderToSave); }

            //スキーマファイルを格納するフォルダの設定
            schemaPath = Path.Combine(this.folderToSave, "Schemas\\");
            // schemaPath is built from a segment that ends in a backslash, so the stored path
            // keeps a trailing separator. The folder is created before it is handed to the XML
            // document classes.
            if (!Directory.Exists(schemaPath)) { Directory.CreateDirectory(schemaPath); }
            // Both XML document classes get a static schema location. Every instance of them in
            // the process therefore resolves schemas from the latest container's folder, not just
            // the instances this container creates.
            MsXmlDocument.SchemaPath = schemaPath;
            XdrSchemaXmlDocument.SchemaPath = schemaPath;
            string tempSchemasFolder = Path.Combine(applicationBase, "Schemas\\");
            // Brings the output schema folder up to date from applicationBase\Schemas. If that
            // source folder is missing, the method throws ArgumentException, and the constructor
            // stops before fdtContainer and the catalog exist.
            CopyDirectoryOnlyNewerFile(tempSchemasFolder, schemaPath);
            //通信スタックを起動
            this.fdtContainer = new FdtContainerRawIF(this);

            //カタログのインスタンス作成
            this.deviceCatalog = new DeviceCatalog(this);
            // The catalog gets the same FdtContainerRawIF built just above, so the container must
            // be constructed first. CreateDtm later passes this instance to each DtmProxy as well.
            this.deviceCatalog.ComIFdtContainer = this.fdtContainer;

            //ユーザー情報の初期化
            this.userInfo.Items = new FDTUserInformationSchemaFDT[1];
            // Builds one FDT entry holding one user-information record, the same shape SetUserInfo
            // creates. These defaults stay until SetUserInfo or the UserInfo setter replaces the
            // whole object.
            this.userInfo.Items[0] = new FDTUserInformationSchemaFDT();
            this.userInfo.Items[0].FDTUserInformation = new FDTUserInformationSchemaFDTUserInformation[1];
            this.userInfo.Items[0].FDTUserInformation[0] = new FDTUserInformationSchemaFDTUserInformation();
            this.userInfo.Items[0].FDTUserInformation[0].projectName = "FENNERIX.IntegratedSoftware";
            this.userInfo.Items[0].FDTUserInformation[0].userLevel = "planningEngineer";
            this.userInfo.Items[0].FDTUserInformation[0].userName = "Solution";

            //親から解除依頼があったらリソースを解除する
            this.ReleaseDtmCallback += this.ReleaseDtm;
        }

        /// <summary>
        /// デストラクタです。
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        ~NetworkTopology()
        {
        }

        #endregion コンストラクタ

        /// <summary>
        /// スキーマフォルダの更新を行います
        /// </summary>
        /// <param name="sourceFolder">スキーマフォルダ読取り元</param>
        /// <param name="destinationFolder">スキーマフォルダコピー先</param>
        /// <exception cref="System.ArgumentException">
        ///     sourceFolder または destinationFolder が存在しない場合、スローされます。
        /// </exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        static void CopyDirectoryOnlyNewerFile(string sourceFolder, string destinationFolder)
        {
            if (!Directory.Exists(sourceFolder) || !Directory.Exists(destinationFolder))
            {
                // Both folders must exist. In the constructor the destination has just been
                // created, so in practice only a missing source folder reaches this trace and
                // throw.
                Trace.TraceEvent(TraceEventType.Information, 0, "Following Directory is not found. " + sourceFolder + " or " + destinationFolder);
                throw new ArgumentException(Properties.Resources.XmlSchemasFolderInvalid);
            }
            // GetFiles without a search option lists only the top-level files, so subfolders of
            // the source Schemas folder are not copied.
            foreach (string fileSource in Directory.GetFiles(sourceFolder))
            {
                string name = Path.GetFileName(fileSource);
                string fileDest = Path.Combine(destinationFolder, name);
                if (File.Exists(fileDest))
                {
                    DateTime sourceTime = File.GetLastWriteTime(fileSource);
                    DateTime destTime = File.GetLastWriteTime(fileDest);
                    // An existing copy is overwritten only when its last write time is earlier
                    // than the source's. For example, source 10:05 and destination 10:00 copies;
                    // equal times or a newer destination leave the file alone.
                    if (destTime.CompareTo(sourceTime) == -1)
                    {
                        File.Copy(fileSource, fileDest, true);
                    }
                }
                else
                {
                    // A file missing from the destination is copied without the overwrite flag,
                    // since nothing is there to replace.
                    File.Copy(fileSource, fileDest);
                }
            }
        }

        #region データメンバ操作系

        /// <summary>
        /// 解放処理を実施します。
        /// </summary>
        /// <returns>False:成功,True:失敗</returns>
        /// <exception cref="ApplicationException">再試行しても、解放処理に失敗した場合、スローされます。</exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error cannot be specified.")]
        public bool Releasing()
        {
            // Runs in two phases on the calling thread: first close communication and wait for it
            // to stop, then terminate the DTMs and wait for the collection to empty. Either phase
            // can ask the user to abort, retry or ignore. The return value is inverted: false
            // means finished and true means the user chose Abort.
            Trace.TraceEvent(TraceEventType.Information, 0, "Releasing.");

            int start;
            int time;

            //この時点で登録されているDTM全てのCloseCommunicationを実行する
            IDictionary<string, IDeviceTool> topDtms = this.GetRootDtm();
            // topDtms is captured once, before both phases. Disconnect and CloseDtm each recurse
            // from a root down to its children, so only roots are visited, and a Retry pass reuses
            // this same set.
            bool flagLoop = true;

            while (flagLoop)
            {
                //Linkしている機器の通信をクローズする
                foreach (string key in topDtms.Keys)
                {
                    // The result of Disconnect is ignored here. Success is judged only by the
                    // polling loop below, which checks CommOpenStatus on every DTM.
                    this.Disconnect(key);
                }

                //接続開始/切断処理の完了を待つ
                bool flag = true;
                start = Environment.TickCount;
                time = 0;
                // Waits up to 3000 ms. The mask is applied after the subtraction, because & binds
                // more loosely than -, so TickCount wrapping still gives a small positive elapsed
                // time. For example, start = int.MaxValue - 100 and now = int.MinValue + 200 gives
                // 301.
                while ((time < 3000) && (flag != false))
                {
                    time = Environment.TickCount - start & int.MaxValue;

                    // flag becomes true if any registered DTM, not just the roots, still reports
                    // open communication. The loop therefore ends early only when every DTM is
                    // closed.
                    flag = false;
                    foreach (DtmProxy dtm in this.dtmCollection.Values)
                    {
                        flag = flag || dtm.CommOpenStatus;
                    }
                    // Pumps the Windows message queue so that status updates delivered on this UI
                    // thread can run while the loop spins. Without it, CommOpenStatus might never
                    // change during the wait.
                    System.Windows.Forms.Application.DoEvents();
                }

                //時間内に切断できなかったか確認する
                flagLoop = flag;
                // flag still true means the 3000 ms ran out. Retry leaves flagLoop true and
                // repeats the disconnect pass, Ignore ends phase one, and Abort returns true with
                // nothing released.
                if (flag)
                {
                    DialogResult dr = MessageBox.Show(Properties.Resources.UnableDisconnectText,
                        Properties.Resources.ConfirmDialogCaption, MessageBoxButtons.AbortRetryIgnore,
                        MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1);
                    // The choice is compared by the enum member's name, so "Abort" and "Ignore"
                    // match DialogResult.Abort and DialogResult.Ignore, and Retry falls through to
                    // another pass.
                    if (dr.ToString() == "Abort") { return true; }
                    if (dr.ToString() == "Ignore") { flagLoop = false; }
                }
            }

            //この時点で登録されているDTM全てのTerminateを実行する
            flagLoop = true;
            while (flagLoop)
            {
                //DTMを終了する
                foreach (string key in topDtms.Keys)
                {
                    // CloseDtm terminates children before their parent and skips any DTM whose
                    // reference count is not zero. Its return value is ignored; completion is
                    // judged by the collection becoming empty.
                    this.CloseDtm(key);
                }

                //終了を待つ
                start = Environment.TickCount;
                time = 0;
                // Waits up to 5000 ms for dtmCollection to empty. Entries leave only through
                // ReleaseDtm, which FireEvent starts on a pool thread. DoEvents keeps the UI
                // thread responsive while the count is polled.
                while ((time < 5000) && (this.dtmCollection.Count != 0))
                {
                    time = Environment.TickCount - start & int.MaxValue;
                    System.Windows.Forms.Application.DoEvents();
                }

                //Releaseが完了したか確認する
                if (this.dtmCollection.Count != 0)
                {
                    // Some DTMs are still registered after the wait. Abort returns true, Ignore
                    // stops retrying and goes on to drop the catalog and container anyway, and
                    // Retry calls CloseDtm on the roots again.
                    DialogResult dr = MessageBox.Show(Properties.Resources.UnableReleaseText,
                        Properties.Resources.ConfirmDialogCaption, MessageBoxButtons.AbortRetryIgnore,
                        MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                    if (dr.ToString() == "Abort") { return true; }
                    if (dr.ToString() == "Ignore") { flagLoop = false; }
                }
                else
                {
                    flagLoop = false;
                }
            }

            //内容物を解放
            this.deviceCatalog = null;
            // Once these references are null, calls that use the catalog or the container, such as
            // CreateDtm, AddDtm or the catalog properties, throw NullReferenceException.
            this.fdtContainer = null;
            this.browseControlCallback = null;

            return false;
        }

        /// <summary>
        /// カタログ情報を更新します。
        /// </summary>
        public void UpdateCatalog()
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Update catalog.");
            // Refreshes the catalog in place. CatalogCollection, VendorList and ProtocolList read
            // the catalog each time, so they show the new content afterwards.
            this.deviceCatalog.UpdateCatalog();
        }

        /// <summary>
        /// ベンダーに対応するカタログ情報を問い合わせます。
        /// </summary>
        /// <param name="name">ベンダー名</param>
        /// <returns>ベンダーに対応するカタログIDのリスト</returns>
        public IList<CatalogItem> QueryByVendor(string name)
        {
            return this.deviceCatalog.FindVendor(name);
        }

        /// <summary>
        /// プロトコルに対応するカタログ情報を問い合わせます。
        /// </summary>
        /// <param name="uuid">プロトコルのUUID</param>
        /// <returns>プロトコルに対応するカタログIDのリスト</returns>
        public IList<CatalogItem> QueryByProtocol(string uuid)
        {
            return this.deviceCatalog.FindProtocol(uuid);
        }

        #endregion データメンバ操作系

        #region DtmCollection操作系

        /// <summary>
        /// DTMインスタンスを作成します。
        /// </summary>
        /// <param name="clsId">clsId</param>
        /// <param name="privateData">privateData</param>
        /// <returns>DTMのインスタンス</returns>
        /// <exception cref="System.OutOfMemoryException">生成するオブジェクトのためのメモリが不足している場合</exception>
        /// <exception cref="System.DllNotFoundException">ネイティブなライブラリが存在しないか,もしくはロードできない場合</exception>
        /// <exception cref="System.DivideByZeroException">この処理でゼロ除算が行われた場合</exception>
        /// <exception cref="System.Xml.XPath.XPathException">指定されたXPathが有効でない式の場合</exception>
        /// <exception cref="System.Xml.XmlException">構文エラーが検出された場合</exception>
        /// <exception cref="System.IO.FileNotFoundException">DTMのdllをロードできない場合</exception>
        /// <exception cref="System.MissingMethodException">DTMにFDT2.0のエントリポイントが存在しない場合</exception>
        /// <exception cref="System.EntryPointNotFoundException">DTMのエントリポイントが存在しないか、メモリのサイズが違う場合</exception>
        /// <exception cref="System.AccessViolationException">DTMがnullポインタか不正なポインタが指し示しているメモリにアクセスしようちしていとき</exception>
        /// <exception cref="System.TypeLoadException">クラスがFDT2.0を継承していない場合</exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        internal DtmProxy CreateDtm(string clsId, object privateData)
        {
            // Each proxy shares this container's FdtContainerRawIF. Its SystemTag becomes the key
            // in both dtmCollection and dtmReferenceCount.
            DtmProxy tempDtm = new DtmProxy(clsId, this.fdtContainer);
            // The DTM gets a reference to the container's current user-information object.
            // SetUserInfo later swaps it for a new one on each registered DTM.
            tempDtm.UserInformation = this.userInfo;

            // The catalog is keyed by class id, and AddDtm passes a lowercased GUID. Without a
            // match, CatalogInfo is left unset and the DTM is created without catalog data.
            if (this.deviceCatalog.CatalogCollection.ContainsKey(clsId))
            {
                // カタログ情報をDTMに与えます。
                tempDtm.CatalogInfo = this.deviceCatalog.CatalogCollection[clsId];
                // The first element of the catalog item's Information.Items is treated as the DTM
                // information record and completed by the catalog before the DTM is set up.
                this.deviceCatalog.ComplementCatalog((DTMInformationSchemaFDT)((object[])tempDtm.CatalogInfo.Information.Items)[0]);
            }

            //Writerロック
            this.dtmCollectionLock.AcquireWriterLock(100);
            // The writer lock above waits at most 100 ms and is taken outside the try. A timeout
            // throws ApplicationException before anything is registered, and the finally never
            // runs, so there is no unmatched release.
            try
            {
                //環境を構築
                this.dtmCollection.Add(tempDtm.SystemTag, tempDtm);
                // The reference count starts at 0, so CloseDtm can terminate this DTM unless
                // something raises the count later.
                this.dtmReferenceCount.Add(tempDtm.SystemTag, 0);
                // Setup runs while the writer lock is still held, so readers never see the entry
                // before its environment is built. Any exception here goes to the cleanup below.
                tempDtm.SetupEnvironment(privateData);
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Warning, 0, "GUID:" + clsId + ", " + e.Message + "\n" + e.StackTrace);
                // Cleanup runs when the new tag is already in the dictionary. The proxy is
                // disposed and both entries are removed before the exception is rethrown, and the
                // finally then releases the lock.
                if (this.dtmCollection.ContainsKey(tempDtm.SystemTag))
                {
                    string key = tempDtm.SystemTag;
                    IDisposable val = this.dtmCollection[key];
                    val.Dispose();

                    this.dtmCollection.Remove(key);
                    if (this.dtmReferenceCount.ContainsKey(key)) { this.dtmReferenceCount.Remove(key); }
                }
                throw;
            }
            finally
            {
                //Writerロック解除
                this.dtmCollectionLock.ReleaseWriterLock();
            }
            return tempDtm;
        }

        /// <summary>
        /// DTMのインスタンスを破棄します。
        /// </summary>
        /// <param name="sender">送信元</param>
        /// <param name="e">引数</param>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        private void ReleaseDtm(object sender, FdtEventArgs e)
        {
            // Subscribed to ReleaseDtmCallback in newNetworkTopology, and e.Id carries the system
            // tag. FireEvent starts this handler with BeginInvoke, so it runs on a pool thread. An
            // exception here, such as KeyNotFoundException for an unknown tag or a lock timeout,
            // surfaces in EventCallback's EndInvoke and is only traced.
            Trace.TraceEvent(TraceEventType.Verbose, 0, "ReleaseDtm " + e.Id);
            string key = e.Id;

            //Writerロック
            this.dtmCollectionLock.AcquireWriterLock(100);
            try
            {
                //DTM一覧から解放する
                IDisposable val = this.dtmCollection[key];
                // The proxy is disposed before both dictionary entries are removed, all under the
                // writer lock. This is the point at which Releasing sees dtmCollection shrink.
                val.Dispose();
                this.dtmCollection.Remove(key);
                this.dtmReferenceCount.Remove(key);
            }
            finally
            {
                //Writerロック解除
                this.dtmCollectionLock.ReleaseWriterLock();
            }
        }

        /// <summary>
        /// 指定したDTMを追加してよいか調べます。
        /// </summary>
        /// <param name="channelPath">親DTMのシステムタグ、もしくは親DTMのシステムタグ/親DTMのチャネルたちのシステムタグで指定します。親がいない場合はNULL</param>
        /// <param name="clsid">CLSID</param>
        /// <param name="targetType">追加するノード</param>
        /// <returns>False:追加できない,True:追加できる</returns>
        public bool isAddDtm(string channelPath, string clsid, Fdt_DtmDeviceType targetType)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Confirm to add " + clsid + " to " + channelPath);

            // Both this check and AddDtm use the lowercased GUID, so the catalog lookup gives the
            // same answer whatever casing the caller used.
            string lowerGuid = clsid.ToLowerInvariant();

            //指定されたClsidのDTMが存在しない場合は追加できない
            if (!this.deviceCatalog.CatalogCollection.ContainsKey(lowerGuid)) { return false; }

            // An empty list means no bus category of the target matches a channel of the parent,
            // or that root placement is not allowed. It is also empty when CheckProtocolMatching
            // hit an error such as an unknown parent.
            IList<string> channelTags = this.CheckProtocolMatching(channelPath, targetType);
            if (channelTags.Count == 0)
            {
                return false;
            }

            //親DTMにlinkできるかチェックする
            if (!String.IsNullOrEmpty(channelPath))
            {
                // "Parent" gives a parent tag only; "Parent/Channel" gives both.
                // CheckProtocolMatching has already confirmed that the parent tag exists, so the
                // dictionary lookup below finds it.
                char[] deli = { '/' };
                string[] path = channelPath.Split(deli);
                string parentTag = string.Empty;
                string channelTag = string.Empty;
                switch (path.Length)
                {
                    case 1: parentTag = path[0]; break;
                    case 2: parentTag = path[0]; channelTag = path[1]; break;
                }
                DtmProxy parentDtm = this.dtmCollection[parentTag];

                // When exactly one channel matches, its tag is used even if the path named no
                // channel. A named channel also yields at most one candidate, so this keeps it.
                if (channelTags.Count == 1)
                {
                    // The link test below is asked with a freshly generated GUID string, because
                    // no child system tag exists yet at this point.
                    channelTag = channelTags[0];
                }

                //親runtimeにlinkできるかチェックする
                if (!parentDtm.DtmChannels[channelTag].IsLinkDevice(Guid.NewGuid().ToString()))
                {
                    return false;
                }
            }
            return true;
        }
        
        /// <summary>
        /// 指定したターゲットのチャネルのタグを取得します。
        /// </summary>
        /// <param name="channelPath">親DTMのシステムタグ、もしくは親DTMのシステムタグ/親DTMのチャネルたちのシステムタグで指定します。親がいない場合はNULL</param>
        /// <param name="targetType">追加するノード</param>
        /// <returns>対応をとれるチャネルのタグ</returns>
        internal IList<string> CheckProtocolMatching(string channelPath, Fdt_DtmDeviceType targetType)
        {
            // Returns channel tags for a parent path, or the single marker "root" for a parentless
            // target. Any exception, including the ArgumentExceptions thrown inside for unknown
            // tags, is traced and turns the result into an empty list, which callers read as
            // "cannot add".
            IList<string> rList = new List<string>();

            try
            {
                if (String.IsNullOrEmpty(channelPath))
                {
                    // Root rule: placement is allowed only if no bus category requires
                    // communication and at least one supports it. An empty entry array counts as
                    // required. Example: {[supported]} gives ["root"], while {[supported], []} and
                    // {[required, supported]} give an empty list.
                    bool reqFlag = false, supFlag = false;
                    foreach (Fdt_BusCategories bcs in targetType.BusCategories)
                    {
                        foreach (Fdt_BusCategory bc in bcs.BusCategory)
                        {
                            //チャンネルなしをサポートしているか確認
                            if (bc.CommunicationTypeEntry.Length == 0) { reqFlag = true; } //配列の長さがゼロの場合はRequiredの扱いとする

                            foreach (Fdt_CommunicationTypeEntry ce in bc.CommunicationTypeEntry)
                            {
                                if (ce.communicationType == "required") { reqFlag = true; }
                                if (ce.communicationType == "supported") { supFlag = true; }
                            }
                        }
                    }
                    if (!reqFlag)
                    {
                        if (supFlag) { rList.Add("root"); }
                    }
                }
                else
                {
                    char[] deli = { '/' };
                    string[] path = channelPath.Split(deli);
                    // The first segment is the parent DTM and an optional second segment selects
                    // one of its channels. Further segments are ignored here.
                    string parentTag = path[0];
                    string channelTag = string.Empty;
                    if (path.Length > 1) { channelTag = path[1]; }
                    if (!this.dtmCollection.ContainsKey(parentTag))
                    {
                        throw new ArgumentException("Specified channel is not found.", "channelPath");
                    }
                    DtmProxy parentDtm = this.dtmCollection[parentTag];


                    //接続できる/できないを判定
                    foreach (Fdt_BusCategories bcs in targetType.BusCategories)
                    {
                        foreach (Fdt_BusCategory bc in bcs.BusCategory)
                        {
                            // チャンネルありなしをサポートしているか確認
                            bool reqFlag = false;
                            foreach (Fdt_CommunicationTypeEntry ce in bc.CommunicationTypeEntry)
                            {
                                if (ce.communicationType == "required") { reqFlag = true; }
                            }

                            if ((bc.CommunicationTypeEntry.Length == 0) || reqFlag)
                            {
                                ICollection<ChannelProxy> chList = new List<ChannelProxy>();
                                // With no channel named, every channel of the parent is a
                                // candidate. Otherwise only the named one is, and it must exist or
                                // an ArgumentException follows.
                                if (channelTag == string.Empty)
                                {
                                    chList = parentDtm.DtmChannels.Values;
                                }
                                else
                                {
                                    if (!parentDtm.DtmChannels.ContainsKey(channelTag))
                                    {
                                        throw new ArgumentException("Specified channel is not found.", "channelPath");
                                    }
                                    chList.Add(parentDtm.DtmChannels[channelTag]);
                                }
                                foreach (ChannelProxy ch in chList)
                                {
                                    foreach (string px in ch.SupportProtocols.Keys)
                                    {
                                        // A channel matches when any of its SupportProtocols keys
                                        // equals the category string exactly. Contains stops
                                        // duplicates when several categories hit the same channel.
                                        // Example: categories P1 and P2 against ch1 {P1} and ch2
                                        // {P2, P3} give ["ch1", "ch2"].
                                        if ((bc.busCategory == px) && (!rList.Contains(ch.ChannelTag)))
                                        {
                                            rList.Add(ch.ChannelTag);
                                        }
                                    }
                                }
                            }
                        }
                    }
                    parentDtm = null;
                }
            }
            catch (Exception e)
            {
                // The list may already hold some tags when an exception occurs. It is cleared so
                // that a partial match is never reported.
                rList.Clear();
                Trace.TraceEvent(TraceEventType.Warning, 0, channelPath + ", " + e.Message + "\n" + e.StackTrace);
            }

            return rList;
        }

        /// <summary>
        /// DTM を追加する。
        /// </summary>
        /// <param name="channelPath">親DTMのシステムタグ、もしくは親DTMのシステムタグ/親DTMのチャネルたちのシステムタグで指定します。親がいない場合はNULL</param>
        /// <param name="clsid">clsId</param>
        /// <param name="targetType">追加するノード</param>
        /// <param name="privateData">privateData</param>
        /// <returns>追加したDTMのシステムタグ。失敗した場合はNULL</returns>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public string AddDtm(string channelPath, string clsid, Fdt_DtmDeviceType targetType, object privateData)
        {
            // Returns the new system tag, or null on any failure. Every failure after CreateDtm
            // removes the created DTM again, so a null result leaves no registered DTM or link
            // behind.
            Trace.TraceEvent(TraceEventType.Information, 0, "Add " + clsid + " to " + channelPath);

            string rTag = null;
            string lowerGuid = clsid.ToLowerInvariant();

            //プロトコルが合致しなければ追加できないようにする
            IList<string> channelTags = this.CheckProtocolMatching(channelPath, targetType);
            // The protocol check comes first, so an unsuitable target returns null before any DTM
            // is created or anything is registered.
            if (channelTags.Count == 0)
            {
                Trace.TraceEvent(TraceEventType.Warning, 0, "Cannot add Specified Device " + clsid);
                return null;
            }

            //runtimeのDTMを作成する
            char[] deli = {'/'};
            // A null or empty path yields zero segments. parentTag then stays empty, and the DTM
            // is added as a root below.
            string[] path = String.IsNullOrEmpty(channelPath) ? new string[0] : channelPath.Split(deli);
            string parentTag = string.Empty;
            string channelTag = string.Empty;
            switch (path.Length)
            {
                case 1: parentTag = path[0]; break;
                case 2: parentTag = path[0]; channelTag = path[1]; break;
            }

            //DTM作成時に親のデータを渡す
            DtmProxy dtm = null;
            DtmLinkData linkData = null;

            try
            {
                // Wraps targetType as the single device type of an init document, serializes it
                // with SerializeXdr and passes the resulting string to Init on the new DTM.
                DTMInitSchema init = new DTMInitSchema();
                init.Items = new DTMInitSchemaFDT();
                init.Items.DtmDeviceType = new Fdt_DtmDeviceType[1];
                init.Items.DtmDeviceType[0] = targetType;
                string initString = init.SerializeXdr();

                // From this call on, the DTM is registered in dtmCollection. Any later exception
                // reaches the catch, which removes it with DeleteDtmImpl.
                dtm = this.CreateDtm(lowerGuid, privateData);
                dtm.Init(initString);

                //親runtimeにlinkする
                if (!String.IsNullOrEmpty(channelPath))
                {
                    DtmProxy parentDtm = this.dtmCollection[parentTag];
                    // Several candidates occur only when the path named just the parent, because a
                    // named channel yields at most one. The user then picks one in a dialog
                    // listing each tag with its protocol names joined by " / ", for example "A /
                    // B".
                    if (channelTags.Count > 1)
                    {
                        IList<ListViewItem> listItems = new List<ListViewItem>();
                        foreach (string tag in channelTags)
                        {
                            //プロトコル一覧作成
                            string strProtocols = string.Empty;
                            foreach (string protocol in parentDtm.DtmChannels[tag].SupportProtocols.Values)
                            {
                                if (strProtocols != string.Empty) { strProtocols += " / "; }
                                strProtocols += protocol;
                            }
                            
                            string[] items = new string[2]{tag, strProtocols};

                            ListViewItem lvItem = new ListViewItem(items);
                            lvItem.Name = tag;
                            listItems.Add(lvItem);
                        }
                        FormUserSelect dlg = new FormUserSelect(parentDtm.Name, listItems);
                        dlg.ShowDialog();
                        channelTag = dlg.SelectedItem;
                        // An empty selection, as when the dialog is closed without a choice,
                        // throws OperationCanceledException. The catch below then deletes the DTM
                        // just created.
                        if (channelTag == string.Empty){throw new OperationCanceledException("To add the DTM is Canceled.");}
                    }
                    else
                    {
                        channelTag = channelTags[0];
                    }

                    // The channel is asked again, this time with the real tag, before LinkDevice.
                    // If it refuses, DeleteDtmImpl removes the DTM; with no links it goes through
                    // UnlinkDtm straight to Delete and Terminate, and AddDtm returns null.
                    if (parentDtm.DtmChannels[channelTag].IsLinkDevice(dtm.SystemTag))
                    {
                        parentDtm.DtmChannels[channelTag].LinkDevice(dtm.SystemTag);
                        rTag = dtm.SystemTag;
                        ChannelProxy parentChannel = parentDtm.DtmChannels[channelTag];

                        //リストにdtm情報を追加
                        linkData = new DtmLinkData();
                        linkData.parentDtm = parentDtm;
                        linkData.parentSystemTag = parentDtm.SystemTag;
                        linkData.parentChannel = parentChannel;
                        linkData.channelPath = parentChannel.ChannelPath;
                        linkData.childDtm = dtm;
                        linkData.childSystemTag = dtm.SystemTag;
                        this.topologyRelation.Add(linkData);
                    }
                    else
                    {
                        //Linkできなかったら子を削除する
                        this.DeleteDtmImpl(dtm.SystemTag);
                        dtm = null;
                        rTag = null;
                    }
                }
                else
                {
                    // A root DTM gets no link record, and that is exactly what GetRootDtm tests
                    // for.
                    rTag = dtm.SystemTag;
                }
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Warning, 0, targetType.VersionInformation[0].name + ", " + e.Message + "\n" + e.StackTrace);

                //プロパティの更新に失敗したら登録したリンクを削除する
                if ((linkData != null) && this.topologyRelation.Contains(linkData))
                {
                    // If a link record was stored, the channel is unlinked and the record removed
                    // first, so DeleteDtmImpl below finds no parent link for the child.
                    linkData.parentChannel.UnlinkDevice(linkData.childSystemTag);
                    this.topologyRelation.Remove(linkData);
                    linkData = null;
                }
                if (dtm != null)
                {
                    // Deletes the DTM created above, whether it failed in Init, in the dialog or
                    // while linking. The return value of the delete is not checked.
                    this.DeleteDtmImpl(dtm.SystemTag);
                    dtm = null;
                }
                rTag = null;
            }
            return rTag;
        }

        /// <summary>
        /// 指定したDTMを削除可能か確認します。
        /// </summary>
        /// <param name="systemTag">削除するDTMのSystemTag</param>
        /// <returns>False:削除できない。True:削除できる</returns>
        public bool isDeleteDtm(string systemTag)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Confirm delete " + systemTag);
            // An unknown tag counts as deletable. This matches DeleteDtmImpl, which returns true
            // for tags it does not hold.
            if (!dtmCollection.ContainsKey(systemTag)) { return true; }

            // Depth-first: for each child link, the parent channel must allow unlinking that child
            // and the child must itself be deletable. Example A→B→C: A's channel is asked about B,
            // B's channel about C, then C, B and A must each be offline.
            foreach (DtmLinkData ld in this.topologyRelation)
            {
                // 再起的に子を開放しないと親を開放することができない
                if (ld.parentSystemTag == systemTag)
                {
                    if (!ld.parentChannel.IsUnlinkDevice(ld.childSystemTag))
                    {
                        return false;
                    }
                    else
                    {
                        // 再起的に子を開放可能か判定する
                        if (!this.isDeleteDtm(ld.childSystemTag)) { return false; }
                    }
                }
            }

            //自身がオフラインであることを確認する
            if (this.dtmCollection[systemTag].OnlineStatus) { return false; }
            // Reached only when every descendant passed its checks and this DTM reports that it is
            // offline.
            return true;
        }

        /// <summary>
        /// 指定したDTMを削除する。
        /// </summary>
        /// <remarks>この処理は親を切断せずに行うことはできません。</remarks>
        /// <param name="systemTag">削除するDTMのSystemTag</param>
        /// <returns>False:削除できなかった,True:削除できた</returns>
        /// <exception cref="System.OperationCanceledException">切断処理に失敗した場合、スローされます。</exception>
        public bool DeleteDtm(string systemTag)
        {
            bool rnt = this.DeleteDtmImpl(systemTag);
            // Callers of this public method get an exception instead of false. A normal return
            // therefore always carries true.
            if (!rnt) { throw new OperationCanceledException(Properties.Resources.UnableReleaseText); }
            return rnt;
        }
        /// <summary>
        /// Deletes children depth-first, then unlinks this DTM from its parent channel. UnlinkDtm
        /// then calls Delete and Terminate once no link remains. The dictionary entry itself
        /// disappears later, in ReleaseDtm.
        /// </summary>
        private bool DeleteDtmImpl(string systemTag)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Delete " + systemTag);
            if (!dtmCollection.ContainsKey(systemTag)) { return true; }
            bool flag = true;

            // The recursive calls remove records from topologyRelation through UnlinkDtm. The loop
            // therefore walks an array copy, because changing a List while enumerating it throws.
            DtmLinkData[] lds = new DtmLinkData[topologyRelation.Count];
            topologyRelation.CopyTo(lds, 0);

            foreach (DtmLinkData ld in lds)
            {
                //再起的に子を開放
                if ((ld.parentSystemTag == systemTag))
                {
                    // The recursive call comes before && so every child is attempted even after
                    // one fails. flag ends true only if all children were deleted.
                    flag = (DeleteDtmImpl(ld.childSystemTag) && flag);
                }
            }

            bool rnt = false;
            if (flag)
            {
                string parentTag = string.Empty;
                // A fresh copy is taken because the child deletions above changed the list. The
                // first record that has this DTM as child supplies the channel path; a root keeps
                // the empty string.
                DtmLinkData[] lds2 = new DtmLinkData[topologyRelation.Count];
                topologyRelation.CopyTo(lds2, 0);
                foreach (DtmLinkData ld in lds2)
                {
                    if (ld.childSystemTag == systemTag)
                    {
                        parentTag = ld.channelPath;
                        break;
                    }
                }
                // Only the channel path found above is unlinked. If this DTM is still linked under
                // other channels, UnlinkDtm leaves it alive and returns true.
                rnt = this.UnlinkDtm(systemTag, parentTag);
            }
            return rnt;
        }

        /// <summary>
        /// 指定したDTMを削除する。
        /// </summary>
        /// <param name="systemTag">削除するDTMのSystemTag</param>
        /// <param name="channelPath">親DTMのシステムタグ、もしくは親DTMのシステムタグ/親DTMのチャネルたちのシステムタグで指定します。親がいない場合はNULL</param>
        /// <returns>False:削除できなかった,True:削除できた</returns>
        /// <exception cref="ApplicationException">切断に失敗した場合に再試行しても処理に失敗した場合、スローされます。</exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        internal bool UnlinkDtm(string systemTag, string channelPath)
        {
            if (!this.dtmCollection.ContainsKey(systemTag))
            {
                return true;
            }

            // Refuses while this DTM is still the parent in any record, so children must be
            // unlinked first. DeleteDtmImpl guarantees this by recursing before it calls here.
            foreach (DtmLinkData r in this.topologyRelation)
            {
                if (r.parentSystemTag == systemTag)
                {
                    return false;
                }
            }

            IList<DtmLinkData> unlinkList = new List<DtmLinkData>();
            foreach (DtmLinkData r in this.topologyRelation)
            {
                // For each record linking this DTM under channelPath, the channel must allow the
                // unlink and Disconnect must succeed before UnlinkDevice runs. A refusal returns
                // false, leaving earlier matches unlinked on their channels but still in
                // topologyRelation.
                if (r.channelPath == channelPath && r.childSystemTag == systemTag)
                {
                    ChannelProxy parentChannel = r.parentChannel;
                    if (!parentChannel.IsUnlinkDevice(systemTag))
                    {
                        return false;
                    }

                    //通信を閉じる
                    if (!this.Disconnect(systemTag))
                    {
                        // Records are gathered and removed only after the loop, because removing
                        // from topologyRelation while enumerating it would throw.
                        return false;
                    }

                    //通信が閉じたのを確認したらLinkを解除
                    parentChannel.UnlinkDevice(systemTag);
                    //システムタグを保存
                    unlinkList.Add(r);
                }
            }
            //解除リストに登録した情報を全て削除する
            foreach (DtmLinkData r in unlinkList) { this.topologyRelation.Remove(r); }

            //DTM以下にdtmがいなければオブジェクトを削除する
            bool flag = false;
            foreach (DtmLinkData r in this.topologyRelation)
            {
                if (r.parentSystemTag == systemTag) { flag = true; }//親DTM
                if (r.childSystemTag == systemTag) { flag = true; }//子DTM
            }
            // Only once no record mentions this DTM, either as parent or as child, is it deleted
            // and then terminated. A false from either call returns false, and the entry stays in
            // dtmCollection.
            if (!flag)
            {
                if (!dtmCollection[systemTag].Delete())return false;
                if (!dtmCollection[systemTag].Terminate()) { return false; }
            }
            return true;
        }

        /// <summary>
        /// 指定したDTMをコンテナ内から削除します。
        /// </summary>
        /// <param name="systemTag">削除するDTMのSystemTag</param>
        /// <returns>False:再試行が不要,True:再試行が必要</returns>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        internal bool CloseDtm(string systemTag)
        {
            // Children are closed first, depth-first, and the first child that returns false stops
            // the walk. This method returns true when the DTM was terminated or is not registered.
            // Releasing ignores the result and watches the collection count instead.
            foreach (DtmLinkData r in this.topologyRelation)
            {
                if (r.parentSystemTag == systemTag)
                {
                    bool flag = this.CloseDtm(r.childSystemTag);
                    if (!flag)
                    {
                        return false;
                    }
                }
            }

            bool rnt = false;
            // A DTM is terminated only while its reference count is 0; otherwise this returns
            // false without terminating. An unregistered tag counts as already closed.
            if (!this.dtmReferenceCount.ContainsKey(systemTag)) { return true; }
            if (this.dtmReferenceCount[systemTag] == 0)
            {
                // Terminate does not remove the entry. Removal happens when ReleaseDtmCallback
                // reaches ReleaseDtm, which is what Releasing waits for.
                rnt = this.dtmCollection[systemTag].Terminate();
            }

            if (!rnt)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 指定したDTMのDatasetをロックします。
        /// </summary>
        /// <param name="systemTag">ロックするDTMのSystemTag</param>
        /// <returns>False:ロックできなかった,True:ロックできた</returns>
        public bool LockDtmDataSet(string systemTag)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Lock " + systemTag);
            // An unknown tag returns false without raising an error, and the proxy's own result is
            // passed through otherwise.
            if (!this.dtmCollection.ContainsKey(systemTag)) { return false; }
            return this.dtmCollection[systemTag].LockParams();
        }

        /// <summary>
        /// 指定したDTMのDatasetをロック解除します。
        /// </summary>
        /// <param name="systemTag">ロック解除するDTMのSystemTag</param>
        /// <returns>False:ロックできなかった,True:ロックできた</returns>
        public bool UnlockDtmDataSet(string systemTag)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Unlock " + systemTag);
            // An unknown tag returns false without raising an error; otherwise the proxy's result
            // for releasing its parameter lock is returned.
            if (!this.dtmCollection.ContainsKey(systemTag)) { return false; }
            return this.dtmCollection[systemTag].ReleaseLockParams();
        }

        /// <summary>
        /// 指定したDTMの親DTMを取得します。
        /// </summary>
        /// <param name="systemTag">子DTMのシステムタグ(SystemTag)</param>
        /// <returns>接続している親DTMのシステムタグ(SystemTag)とParent Channel Pathを格納したコレクション</returns>
        public IDictionary<IDeviceChannel, IDeviceTool> GetParentDtm(string systemTag)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Get parents of " + systemTag);
            // Scans every link record for this child. The keys are the parent channels, and
            // Connect casts them back to ChannelProxy. A DTM with no record gets an empty
            // dictionary, which is how roots are recognised.
            IDictionary<IDeviceChannel, IDeviceTool> rnt = new Dictionary<IDeviceChannel, IDeviceTool>();

            foreach (DtmLinkData ld in this.topologyRelation)
            {
                if (ld.childSystemTag == systemTag)
                {
                    rnt.Add(ld.parentChannel, ld.parentDtm);
                }
            }
            return rnt;
        }

        /// <summary>
        /// 指定したDTMの子DTMを取得します。
        /// </summary>
        /// <param name="systemTag">親DTMのシステムタグ(SystemTag)</param>
        /// <returns>親DTMの下に接続されている子DTMのシステムタグ(SystemTag)を格納したコレクション</returns>
        public IDictionary<IDeviceTool, IDeviceChannel> GetChildDtm(string systemTag)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Get childs of " + systemTag);
            // Scans every link record for this parent. Each child maps to the parent channel it
            // hangs under, and Disconnect walks these keys as DtmProxy.
            IDictionary<IDeviceTool, IDeviceChannel> rnt = new Dictionary<IDeviceTool, IDeviceChannel>();

            foreach (DtmLinkData ld in this.topologyRelation)
            {
                if (ld.parentSystemTag == systemTag)
                {
                    rnt.Add(ld.childDtm, ld.parentChannel);
                }
            }
            return rnt;
        }

        /// <summary>
        /// 指定したChannelに接続されているDTMを取得します。
        /// </summary>
        /// <param name="channelPath">親DTMのシステムタグ/親DTMのチャネルたちのシステムタグで指定します。</param>
        /// <returns>接続されているDTM</returns>
        internal IList<DtmProxy> GetChildDtmRelatedTheChannel(string channelPath)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Get childs of " + channelPath);
            // Matches the channel path stored when the link was made, for example
            // "Parent/Channel", by exact string comparison.
            IList<DtmProxy> rnt = new List<DtmProxy>();

            foreach (DtmLinkData ld in this.topologyRelation)
            {
                if (ld.channelPath == channelPath)
                {
                    rnt.Add(ld.childDtm);
                }
            }
            return rnt;
        }


        /// <summary>
        /// 指定したDTMの最上位のDTMを取得します。
        /// </summary>
        /// <returns>最上位のDTMのシステムタグ(SystemTag)を格納したコレクション</returns>
        public IDictionary<string, IDeviceTool> GetRootDtm()
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Get root dtm.");
            // A DTM is a root when no link record names it as child. Each call scans all link
            // records for each DTM, with no lock taken.
            IDictionary<string, IDeviceTool> rnt = new Dictionary<string, IDeviceTool>();

            foreach (string systemTag in this.dtmCollection.Keys)
            {
                IDictionary<IDeviceChannel, IDeviceTool> parent = this.GetParentDtm(systemTag);
                if (parent.Count == 0)
                {
                    rnt.Add(systemTag, this.dtmCollection[systemTag]);
                }
                parent.Clear();
            }
            return rnt;
        }

        #endregion DtmCollection操作系

        #region DTM操作系

        /// <summary>
        /// 指定したDTMの通信を開始します。
        /// </summary>
        /// <param name="systemTag">通信を開始するDTM</param>
        /// <returns>False:通信開始失敗,True:通信開始成功</returns>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public bool Connect(string systemTag)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Connect " + systemTag);
            //エラーがあったら次回の接続も失敗するのでFalseを返す
            bool result = false;
            try
            {
                //親を開く nullを渡した場合は下位からI/Fの検索も行われる(System Interface)
                IDictionary<IDeviceChannel, IDeviceTool> parent = this.GetParentDtm(systemTag);
                // A root opens communication with a null interface. Otherwise each parent is
                // connected first, recursively, and this DTM then opens on that parent channel's
                // communication interface. Example A→B→C: Connect(C) opens A, then B on A's
                // channel, then C on B's channel.
                if (parent.Count == 0)
                {
                    result = this.dtmCollection[systemTag].OpenCommunication(null, this);
                }
                else
                {
                    foreach (ChannelProxy ch in parent.Keys)
                    {
                        result = this.Connect(parent[ch].SystemTag);
                        // A failing parent ends the loop with false. With several parents, the
                        // result comes from the last one tried.
                        if (!result) { break; }
                        result = this.dtmCollection[systemTag].OpenCommunication(ch.ComIFdtCommunication, this);
                    }
                }
                parent.Clear();
            }
            catch (Exception e)
            {
                // Any exception, such as an unknown tag, is traced and reported as false rather
                // than thrown.
                result = false;
                Trace.TraceEvent(TraceEventType.Error, 0, "SystemTag=" + systemTag + ", " + e.Message + "\n" + e.StackTrace);
            }
            return result;
        }

        /// <summary>
        /// 指定したDTMの通信を終了します。
        /// </summary>
        /// <param name="systemTag">通信を終了するDTM</param>
        /// <returns>False:通信開始失敗,True:通信開始成功</returns>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public bool Disconnect(string systemTag)
        {
            Trace.TraceEvent(TraceEventType.Information, 0, "Disconnect " + systemTag);
            //エラーがあったら次回の接続も失敗するのでFalseを返す
            bool result = false;
            try
            {
                //通信を開じる前に子を開じる
                IDictionary<IDeviceTool, IDeviceChannel> children = this.GetChildDtm(systemTag);
                // A leaf closes its own communication directly. Otherwise every child is
                // disconnected first, recursively, and the first failure stops the walk and this
                // DTM stays open.
                if (children.Count == 0)
                {
                    result = this.dtmCollection[systemTag].CloseCommunication();
                }
                else
                {
                    bool recurFlag = true;
                    foreach (DtmProxy child in children.Keys)
                    {
                        result = this.Disconnect(child.SystemTag);

                        if (!result)
                        {
                            recurFlag = false;
                            break;
                        }
                    }

                    if (recurFlag)
                    {
                        //子の通信終了を待つ
                        bool flag = true;
                        int start = Environment.TickCount;
                        int time = 0;
                        // Waits up to 3000 ms for all direct children to report closed
                        // communication, pumping messages meanwhile. The same masked TickCount
                        // difference as in Releasing handles wraparound.
                        while ((time < 3000) && (flag != false))
                        {
                            time = Environment.TickCount - start & int.MaxValue;

                            flag = false;
                            foreach (DtmProxy child in children.Keys)
                            {
                                flag = flag || child.CommOpenStatus;
                            }
                            System.Windows.Forms.Application.DoEvents();
                        }

                        //子ノードの通信が全て閉じていれば、自身の通信を閉じる
                        if (!flag)
                        {
                            // Reached only when every direct child reported closed within the
                            // wait. If any child is still open, this DTM's communication is not
                            // closed.
                            result = this.dtmCollection[systemTag].CloseCommunication();
                        }
                    }
                }
                children.Clear();
            }
            catch (Exception e)
            {
                result = false;
                Trace.TraceEvent(TraceEventType.Error, 0, "SystemTag=" + systemTag + ", " + e.Message + "\n" + e.StackTrace);
            }
            return result;
        }

        /// <summary>
        /// 指定したDTMの機能の開始します。
        /// </summary>
        /// <param name="systemTag">起動するDTMのsystemTag</param>
        /// <param name="functionId">起動するファンクション</param>
        /// <returns>起動したファンクションのGUID</returns>
        /// <exception cref="ArgumentException">指定したDTMが存在しない場合、スローされます。</exception>
        public string StartFunction(string systemTag, string functionId)
        {
            DtmProxy tempDtm = null;
            // Unknown tags throw ArgumentException. Otherwise the proxy starts the function and
            // returns its invocation id, which StopFunction and GetActiveXControl look up later.
            if (!this.dtmCollection.ContainsKey(systemTag))
            {
                throw new ArgumentException(Properties.Resources.FunctionErrorText);
            }

            tempDtm = this.dtmCollection[systemTag];
            return tempDtm.StartFunction(functionId);
        }

        /// <summary>
        /// 指定したDTMの機能を終了させます。
        /// </summary>
        /// <param name="invokeId">開いている機能のGUID</param>
        /// <returns>False:機能終了失敗,True:機能終了成功</returns>
        public bool StopFunction(string invokeId)
        {
            bool result = true;
            // Invocation ids are stored lowercased, so the caller's id is lowercased before it is
            // compared against each DTM's running applications and ActiveX controls.
            string lowerInvokeId = invokeId.ToLowerInvariant();

            foreach (DtmProxy dtm in this.DtmCollection.Values)
            {
                // Every DTM holding the id is asked to close it, and the result comes from the
                // last one. With no match, nothing is closed and true is returned.
                if (dtm.ActiveApplication.ContainsKey(lowerInvokeId)
                    || dtm.ActiveAxControl.ContainsKey(lowerInvokeId))
                {
                    result = dtm.CloseFunction(lowerInvokeId);
                }
            }
            return result;
        }
        
        /// <summary>
        /// 指定したDTMのインスタンスを取得します。
        /// </summary>
        /// <param name="systemTag">インスタンスを取得するDTM</param>
        /// <returns>DTMのインスタンス</returns>
        public IDeviceTool GetDtmInstance(string systemTag)
        {
            DtmProxy result = null;
            // An unknown tag gives null rather than an exception.
            if (this.dtmCollection.ContainsKey(systemTag))
            {
                result = this.dtmCollection[systemTag];
            }
            return result;
        }

        /// <summary>
        /// 指定したDTMの指定したチャンネルのインスタンスを取得します。
        /// </summary>
        /// <param name="channelPath">インスタンスを取得するチャンネルのパス</param>
        /// <returns>指定したDTMの指定したチャンネルのインスタンス</returns>
        public IDeviceChannel GetChannelInstance(string channelPath)
        {
            ChannelProxy result = null;
            char[] deli = { '/' };
            // Expects "Tag/Channel"; extra segments are ignored, for example "D1/CH0/x" resolves
            // D1 and CH0. Fewer than two segments, an unknown DTM or an unknown channel all give
            // null.
            string[] path = channelPath.Split(deli);
            if (path.Length < 2)
            {
                return null;
            }
            if (this.dtmCollection.ContainsKey(path[0]))
            {
                if (this.dtmCollection[path[0]].DtmChannels.ContainsKey(path[1]))
                {
                    result = this.dtmCollection[path[0]].DtmChannels[path[1]];
                }
            }
            return result;
        }

        /// <summary>
        /// 指定した機能IDの機能を実行するDTMのインスタンスを取得します。
        /// </summary>
        /// <param name="invokeId">ActiveXControlのinvoke id</param>
        /// <returns>DTMのインスタンス</returns>
        public IDeviceActiveX GetActiveXControl(string invokeId)
        {
            IDeviceActiveX result = null;
            string lowerInvokeId = invokeId.ToLowerInvariant();

            foreach (DtmProxy dtm in this.DtmCollection.Values)
            {
                // If more than one DTM held the same id, the last one enumerated wins. No match
                // gives null.
                if (dtm.ActiveAxControl.ContainsKey(lowerInvokeId))
                {
                    result = dtm.ActiveAxControl[lowerInvokeId];
                }
            }
            return result;
        }


        /// <summary>
        /// 指定した「DTMにデータセットロード」命令を取り消す
        /// </summary>
        /// <param name="systemTag">パラメータをキャンセルするDTMのシステムタグ</param>
        /// <param name="invokeId">開いている機能のInvoke ID</param>
        /// <returns>False:失敗,True:成功</returns>
        /// <exception cref="ArgumentException">指定したDTMが存在しない場合、スローされます。</exception>
        /// <exception cref="InvalidOperationException">システムの再試行処理を要求するためスローされます。</exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public bool CancelLoadParams(string systemTag, string invokeId)
        {
            bool result = false;
            string lowerInvokeId = invokeId.ToLowerInvariant();
            DtmProxy tempDtm = null;

            if (!this.dtmCollection.ContainsKey(systemTag))
            {
                // Unknown tags throw ArgumentException. Any exception from the proxy is traced and
                // replaced by InvalidOperationException without the original as inner exception,
                // so the details exist only in the trace.
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }

            tempDtm = this.dtmCollection[systemTag];
            try
            {
                result = tempDtm.CancelLoadParams(lowerInvokeId);
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Warning, 0, tempDtm.Name + ", " + e.Message + "\n" + e.StackTrace);
                throw new InvalidOperationException(Properties.Resources.IncorrectBehaviorText);
            }
            return result;
        }

        /// <summary>
        /// 指定したDTMがダウンロード可能な状態かどうかを取得する
        /// </summary>
        /// <param name="systemTag">パラメータをキャンセルするDTMのシステムタグ</param>
        /// <returns>False:不可,True:可</returns>
        /// <exception cref="ArgumentException">指定したDTMが存在しない場合、スローされます。</exception>
        /// <exception cref="InvalidOperationException">システムの再試行処理を要求するためスローされます。</exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public bool IsDownloadable(string systemTag)
        {
            bool result = false;
            DtmProxy tempDtm = null;

            // Same error handling as CancelLoadParams: an unknown tag throws ArgumentException,
            // and a proxy failure is traced and turned into InvalidOperationException.
            if (!this.dtmCollection.ContainsKey(systemTag))
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }

            tempDtm = this.dtmCollection[systemTag];
            try
            {
                result = tempDtm.IsDownloadable();
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Warning, 0, tempDtm.Name + ", " + e.Message + "\n" + e.StackTrace);
                throw new InvalidOperationException(Properties.Resources.IncorrectBehaviorText);
            }
            return result;
        }

        /// <summary>
        /// 指定したDTMのパラメータをダウンロードします。
        /// </summary>
        /// <param name="systemTag">パラメータダウンロードを行うDTMのシステムタグ</param>
        /// <param name="paramId">PIコレクションのパラメータタグ</param>
        /// <returns>機能ID</returns>
        /// <exception cref="ArgumentException">指定したDTMが存在しない場合、スローされます。</exception>
        /// <exception cref="InvalidOperationException">システムの再試行処理を要求するためスローされます。</exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public string DownloadParams(string systemTag, string paramId)
        {
            string invokeId = string.Empty;
            DtmProxy tempDtm = null;
            if (!this.dtmCollection.ContainsKey(systemTag))
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }

            tempDtm = this.dtmCollection[systemTag];
            try
            {
                // The download starts only while the DTM is online. Offline, the method returns an
                // empty invocation id without error.
                if (tempDtm.OnlineStatus)
                {
                    invokeId = tempDtm.DownloadParams(paramId);
                }
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Warning, 0, tempDtm.Name + ", " + e.Message + "\n" + e.StackTrace);
                throw new InvalidOperationException(Properties.Resources.IncorrectBehaviorText);
            }
            return invokeId;
        }

        /// <summary>
        /// 指定したDTMのパラメータをアップロードします。
        /// </summary>
        /// <param name="systemTag">パラメータアップロードを行うDTMのシステムタグ</param>
        /// <param name="paramId">PIコレクションのパラメータタグ</param>
        /// <returns>機能ID</returns>
        /// <exception cref="ArgumentException">指定したDTMが存在しない場合、スローされます。</exception>
        /// <exception cref="InvalidOperationException">システムの再試行処理を要求するためスローされます。</exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public string UploadParams(string systemTag, string paramId)
        {
            string invokeId = string.Empty;
            DtmProxy tempDtm = null;
            if (!this.dtmCollection.ContainsKey(systemTag))
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }

            tempDtm = this.dtmCollection[systemTag];
            try
            {
                // Like DownloadParams, the upload starts only while the DTM is online. Offline,
                // the method returns an empty id.
                if (tempDtm.OnlineStatus)
                {
                    invokeId = tempDtm.UploadParams(paramId);
                }
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Warning, 0, tempDtm.Name + ", " + e.Message + "\n" + e.StackTrace);
                throw new InvalidOperationException(Properties.Resources.IncorrectBehaviorText);
            }
            return invokeId;
        }


        /// <summary>
        /// 指定したDTMがパラメータ比較をします。
        /// </summary>
        /// <param name="systemTag">パラメータ比較を行うDTMのシステムタグ</param>
        /// <param name="unmatchList">相違のあったパラメータタグリスト</param>
        /// <returns>機能ID</returns>
        /// <exception cref="ArgumentException">指定したDTMが存在しない場合、スローされます。</exception>
        /// <exception cref="InvalidOperationException">システムの再試行処理を要求するためスローされます。</exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public string CompareOnlineDataSet(string systemTag, out Fdt_EnumeratorEntry[] unmatchList)
        {
            string invokeId = string.Empty;
            // unmatchList is set to an empty array first, so an offline DTM returns an empty id
            // and an empty list rather than null.
            unmatchList = new Fdt_EnumeratorEntry[0];
            DtmProxy tempDtm = null;
            if (!this.dtmCollection.ContainsKey(systemTag))
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }

            tempDtm = this.dtmCollection[systemTag];
            try
            {
                if (tempDtm.OnlineStatus)
                {
                    invokeId = tempDtm.CompareOnlineDataSet(out unmatchList);
                }
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Warning, 0, tempDtm.Name + ", " + e.Message + "\n" + e.StackTrace);
                throw new InvalidOperationException(Properties.Resources.IncorrectBehaviorText);
            }
            return invokeId;
        }

        /// <summary>
        /// 指定したDTMのデバイスステータス文字列を取得します。
        /// </summary>
        /// <param name="systemTag">デバイスステータスを取得するDTM</param>
        /// <returns>指定したDTMのデバイスステータス文字列</returns>
        public string GetDeviceStatus(string systemTag)
        {
            string result = string.Empty;
            DtmProxy tempDtm = null;
            // An unknown tag gives an empty string instead of an exception.
            if (this.dtmCollection.ContainsKey(systemTag))
            {
                tempDtm = this.dtmCollection[systemTag];
                result = tempDtm.GetDeviceStatus();
            }
            return result;
        }

        /// <summary>
        /// 指定したフィールドバスに対してスキャンを行います。
        /// </summary>
        /// <param name="channelPath">スキャンを行うフィールドバススの親デバイスのSystemTag</param>
        /// <returns>False:スキャン実行命令失敗,True:スキャン実行命令成功</returns>
        /// <exception cref="ArgumentException">
        /// 以下の条件のいずれかが満たされた場合、スローされます。 
        /// (1)指定したDTMが存在しない場合
        /// (2)指定したパスのチャネルが存在しない場合
        /// (3)パス文字列が不正
        /// </exception>
        /// <exception cref="NotSupportedException">
        /// DTMがスキャンをサポートしない場合、スローされます。
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// DTMがオフラインの場合、スローされます。
        /// </exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public bool Scan(string channelPath)
        {
            bool result = false;
            char[] deli = { '/' };
            string[] path = channelPath.Split(deli);
            // The path must name both a DTM and one of its channels, for example "Dev/Ch".
            // Otherwise ArgumentException is thrown before the scan.
            if (path.Length < 2)
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }
            DtmProxy tempDtm = null;
            if (!this.dtmCollection.ContainsKey(path[0]))
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }
            tempDtm = this.dtmCollection[path[0]];

            ChannelProxy tempChannel = null;
            if (!tempDtm.DtmChannels.ContainsKey(path[1]))
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }
            tempChannel = tempDtm.DtmChannels[path[1]];

            try
            {
                // The scan starts only while the DTM is online; offline, the method returns false
                // without throwing.
                if (tempDtm.OnlineStatus)
                {
                    result = tempChannel.Scan();
                }
            }
            catch (Exception e)
            {
                // Any exception sends the scan-not-supported message to the output, whatever its
                // type, is traced, and is rethrown unchanged.
                this.OutputMessage(Properties.Resources.ScanNotSupported);
                Trace.TraceEvent(TraceEventType.Warning, 0, tempDtm.Name + ", " + e.Message + "\n" + e.StackTrace);
                throw;
            }
            return result;
        }

        /// <summary>
        /// 指定したフィールドバスに対してスキャンのキャンセルを行います。
        /// </summary>
        /// <param name="channelPath">スキャンを行うフィールドバス</param>
        /// <returns>False:スキャン実行命令失敗,True:スキャン実行命令成功</returns>
        /// <exception cref="ArgumentException">
        /// 以下の条件のいずれかが満たされた場合、スローされます。 
        /// (1)指定したDTMが存在しない場合
        /// (2)指定したパスのチャネルが存在しない場合
        /// (3)パス文字列が不正
        /// </exception>
        /// <exception cref="NotSupportedException">
        /// DTMがスキャンをサポートしない場合、スローされます。
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// DTMがオフラインの場合、スローされます。
        /// </exception>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        public bool CancelScan(string channelPath)
        {
            bool result = false;
            char[] deli = { '/' };
            string[] path = channelPath.Split(deli);
            if (path.Length < 2)
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }
            DtmProxy tempDtm = null;
            if (!this.dtmCollection.ContainsKey(path[0]))
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }
            tempDtm = this.dtmCollection[path[0]];

            ChannelProxy tempChannel = null;
            if (!tempDtm.DtmChannels.ContainsKey(path[1]))
            {
                throw new ArgumentException(Properties.Resources.IncorrectBehaviorText);
            }
            tempChannel = tempDtm.DtmChannels[path[1]];

            try
            {
                // Unlike Scan, the cancel request is sent whatever the DTM's online state.
                result = tempChannel.CancelScan();
            }
            catch (Exception e)
            {
                this.OutputMessage(Properties.Resources.ScanNotSupported);
                Trace.TraceEvent(TraceEventType.Warning, 0, tempDtm.Name + ", " + e.Message + "\n" + e.StackTrace);
                throw;
            }
            return result;
        }

        /// <summary>
        /// 変換済みのスキャン結果を呼び出し側に通知します。
        /// </summary>
        /// <param name="channelPath">子ノードを保持するチャネルのパス</param>
        /// <param name="response">通知する結果</param>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        internal void NotifyScaned(string channelPath, string response)
        {
            // Each row pairs a prefix used in the XPath and node keys below with a schema file
            // name handed to MsXmlDocument. The first row has an empty prefix.
            string[,] schemaInfo = { { "", "HITTopologyScanSchema.xml" }, 
                                     { "hitdevice", "HITDeviceSchema.xml" },
                                     { "addr", "HITModbusAddressSchema.xml" },
                                     { "inf", "DTMParameterSchema.xml" },
                                     { "fdt", "FDTDataTypesSchema.xml" } };
            IList<ScanInfo> scanData = new List<ScanInfo>();

            bool flag = false;
            try
            {
                //スキャン結果を解析する
                MsXmlDocument xmldoc = new MsXmlDocument(schemaInfo);
                // A false load result is remembered. Parsing still continues, but the whole result
                // is discarded at the end, even if nodes were read.
                flag = xmldoc.LoadXmlDoc(response);
                
                // Each HitDevice node arrives as a dictionary from prefixed child names to their
                // text, which the lookups below index by key.
                IList<IDictionary<string, string>> nodeCollection = 
                    xmldoc.GetXmlNodesContent("/TopologyScan/hitdevice:HitDevice");
                foreach (IDictionary<string, string> node in nodeCollection)
                {
                    //ここでデバイス情報を取得する。
                    uint manufacturerId = uint.Parse(node["fdt:manufacturerId"], CultureInfo.InvariantCulture);
                    uint deviceTypeId = uint.Parse(node["fdt:deviceTypeId"], CultureInfo.InvariantCulture);
                    string subDeviceType = node["fdt:subDeviceType"];
                    string busAddress = node["busAddress"];
                    string busInformation = string.Empty;
                    string variants = string.Empty;
                    // BusInformation and DeviceTypeVariants are optional and default to empty
                    // strings.
                    if (node.Keys.Contains("inf:BusInformation"))
                    {
                        busInformation = node["inf:BusInformation"];
                    }
                    if (node.Keys.Contains("fdt:DeviceTypeVariants"))
                    {
                        variants = node["fdt:DeviceTypeVariants"];
                    }

                    string lowerGuid = string.Empty;
                    Fdt_DtmDeviceType targetType = null;
                    // The first catalog entry with a device type that matches manufacturer id,
                    // device type id (both marked specified) and the exact subDeviceType wins.
                    // That entry is copied into a new object, and dictionary order decides when
                    // several entries match.
                    foreach (string strGuid in this.deviceCatalog.CatalogCollection.Keys)
                    {
                        foreach (Fdt_DtmDeviceType deviceType in this.CatalogCollection[strGuid].DeviceTypes)
                        {
                            if (deviceType.manufacturerIdSpecified && manufacturerId == deviceType.manufacturerId &&
                                deviceType.deviceTypeIdSpecified && deviceTypeId == deviceType.deviceTypeId &&
                                subDeviceType == deviceType.subDeviceType)
                            {
                                lowerGuid = strGuid;
                                targetType = new Fdt_DtmDeviceType();
                                deviceType.CopyTo(targetType);
                                break;
                            }
                        }
                        if (!string.IsNullOrEmpty(lowerGuid)) { break; }
                    }

                    //Variants情報を生成する
                    if (!String.IsNullOrEmpty(variants) && targetType != null)
                    {
                        // If no catalog entry matched, targetType is still null here, and the
                        // variants of that device are not applied.
                        Fdt_DeviceTypeVariants tempDtv = new Fdt_DeviceTypeVariants();
                        tempDtv.Load(variants);
                        // The parsed variants become the only element of GroupInDtmDeviceType,
                        // replacing whatever the copied device type held there.
                        targetType.GroupInDtmDeviceType = new object[] { tempDtv };
                    }

                    // An entry is added for every device node, matched or not. An unmatched device
                    // has an empty Clsid and a null DeviceType but keeps its ids and bus address.
                    ScanInfo si = new ScanInfo();
                    si.Clsid = lowerGuid;
                    si.DeviceType = targetType;
                    si.ManufacturerId = manufacturerId;
                    si.DeviceTypeId = deviceTypeId;
                    si.SubDeviceType = subDeviceType;
                    si.BusAddress = busAddress;
                    si.BusInformation = busInformation;
                    scanData.Add(si);
                }
            }
            catch (Exception e)
            {
                flag = false;
                Trace.TraceEvent(TraceEventType.Warning, 0, channelPath + ", " + e.Message + "\n" + e.StackTrace);
            }

            // 処理に失敗した場合は空の結果を通知する
            if (!flag) 
            { 
                // On any failure, all entries are dropped and a message goes to the output, so
                // subscribers receive an empty list rather than a partial one.
                scanData.Clear();
                this.OutputMessage(Properties.Resources.ScanResultUnableToTranslate);
            }

            //イベントにdtm情報を含めて通知する
            FdtEventArgs argsScan = new FdtEventArgs(channelPath);
            argsScan.ScanResult = scanData;
            // The handler is copied to a local before the null check so that an unsubscribe in
            // between cannot cause a null call. Raised this way, the event runs synchronously,
            // unlike FireEvent("ScanedEvent"), which uses BeginInvoke.
            EventHandler<FdtEventArgs> scanedHandler = this.ScanedEvent;
            if (scanedHandler != null) { scanedHandler(this, argsScan); }
        }

        #endregion DTM操作系

        #region コンテナ共用関数

        /// <summary>
        /// 指定したメッセージを出力します。
        /// </summary>
        /// <param name="text">メッセージ</param>
        /// <remarks>iOutputがNULLの場合、何も処理を行いません。</remarks>
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "1", Justification = "Parameter is checked.")]
        internal void OutputMessage(string text)
        {
            if (this.iOutput != null)
            {
                this.iOutput.Message(text);
            }
        }

        /// <summary>
        /// コンテナが管理する情報を変更します。
        /// </summary>
        /// <param name="projectName">プロジェクト名</param>
        /// <param name="userLevel">ユーザレベル</param>
        /// <param name="userName">ユーザ名</param>
        public void SetUserInfo(string projectName, string userLevel, string userName)
        {
            // A new object is built each time rather than editing the old one. DTMs created later
            // pick it up in CreateDtm, and the loop below hands it to every DTM already
            // registered.
            this.userInfo = new FDTUserInformationSchema();
            this.userInfo.Items = new FDTUserInformationSchemaFDT[1];
            this.userInfo.Items[0] = new FDTUserInformationSchemaFDT();
            this.userInfo.Items[0].FDTUserInformation = new FDTUserInformationSchemaFDTUserInformation[1];
            this.userInfo.Items[0].FDTUserInformation[0] = new FDTUserInformationSchemaFDTUserInformation();
            this.userInfo.Items[0].FDTUserInformation[0].projectName = projectName;
            this.userInfo.Items[0].FDTUserInformation[0].userLevel = userLevel;
            this.userInfo.Items[0].FDTUserInformation[0].userName = userName;

            //登録済みの全DTMに反映する
            foreach (DtmProxy dtm in this.dtmCollection.Values)
            {
                dtm.UserInformation = this.userInfo;
            }
        }

        #endregion コンテナ共用関数

        #region イベント

        #region イベント(外部向け)

        /// <summary>
        /// DTMが使用していたアプリケーションが閉じられたことを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmApplicationClosedEvent;

        /// <summary>
        /// ダウンロードの状態が終了したことを示す
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmDownloadFinishedEvent;

        /// <summary>
        /// アップロードの状態が終了したことを示す
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmUploadFinishedEvent;

        /// <summary>
        /// DTMがエラーを送出したことを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmErrorEvent;

        /// <summary>
        /// DTMの機能が終了したことを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmFunctionFinishedEvent;

        /// <summary>
        /// DTM解放準備完了を通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmPrepareToReleaseEvent;

        /// <summary>
        /// DTM通信開放準備完了を通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmPrepareToReleaseCommunicationEvent;

        /// <summary>
        /// DTMが処理時間のかかる処理を実施する時に、処理の進行度を通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmProgressEvent;

        /// <summary>
        /// DTMの状態を通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmFunctionChangedEvent;

        /// <summary>
        /// DTMのチャネルの状態を通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> ChannelFunctionChangedEvent;

        /// <summary>
        /// DTMのオンライン状態が変わったことを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmOnlineStateChangedEvent;

        /// <summary>
        /// DTMの通信状態が変わったことを通知
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmCommStateChangedEvent;

        /// <summary>
        /// DTMのパラメータが変わったことを通知
        /// </summary>
        public event EventHandler<FdtEventArgs> DtmParameterChangedEvent;
        
        /// <summary>
        /// DtmStatusが変更される前の変更前のデバイスアイテムリストを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> OnlineDeviceItemListChanging;

        /// <summary>
        /// DtmStatusが変更された後の変更後のデバイスアイテムリストを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> OnlineDeviceItemListChanged;

        /// <summary>
        /// DTMのリードレスポンスを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> OnlineReadResponsed;

        /// <summary>
        /// DTMのライトレスポンスを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> OnlineWriteResponsed;

        /// <summary>
        /// DtmStatusが変わった時の変更後のアイテムリストを通知する
        /// </summary>
        public event EventHandler<FdtEventArgs> OfflineDeviceItemListChanged;

        /// <summary>
        /// DTMにスキャン結果を通知を行う
        /// </summary>
        public event EventHandler<FdtEventArgs> ScanedEvent;

        #endregion イベント(外部向け)

        #region イベント(内部向け)

        /// <summary>
        /// DTMの解放を通知する
        /// </summary>
        internal event EventHandler<FdtEventArgs> ReleaseDtmCallback;

        /// <summary>
        /// DTMのAxControlを解放することを通知する
        /// </summary>
        internal event EventHandler<FdtEventArgs> ReleaseAxControlCallback;

        #endregion イベント(内部向け)

        #region イベントシミュレーションメソッド

        /// <summary>
        /// イベントを起こします。
        /// </summary>
        /// <param name="name">イベント名</param>
        /// <param name="sender">送信元</param>
        /// <param name="arg">送信元</param>
        internal void FireEvent(string name, object sender, FdtEventArgs arg)
        {
            EventHandler<FdtEventArgs> syncHandler = null;
            EventHandler<FdtEventArgs> asyncHandler = null;
            // The name decides the mode. Events stored in syncHandler run synchronously on the calling
            // thread, and those in asyncHandler are started asynchronously. "DtmProgressEvent" goes
            // asynchronous while "DtmProgressEventSync" raises the same event synchronously. An
            // unknown name raises nothing. "ReleaseDtmCallback" is asynchronous here, so
            // ReleaseDtm runs on a pool thread, which is why it takes the writer lock.
            switch (name)
            {
                case "DtmApplicationClosedEvent": syncHandler = this.DtmApplicationClosedEvent; break;
                case "DtmDownloadFinishedEvent": asyncHandler = this.DtmDownloadFinishedEvent; break;
                case "DtmUploadFinishedEvent": asyncHandler = this.DtmUploadFinishedEvent; break;
                case "DtmErrorEvent": asyncHandler = this.DtmErrorEvent; break;
                case "DtmFunctionFinishedEvent": asyncHandler = this.DtmFunctionFinishedEvent; break;
                case "DtmPrepareToReleaseEvent": syncHandler = this.DtmPrepareToReleaseEvent; break;
                case "DtmPrepareToReleaseCommunicationEvent": syncHandler = this.DtmPrepareToReleaseCommunicationEvent; break;
                case "DtmProgressEvent": asyncHandler = this.DtmProgressEvent; break;
                case "DtmProgressEventSync": syncHandler = this.DtmProgressEvent; break;
                case "DtmFunctionChangedEvent": asyncHandler = this.DtmFunctionChangedEvent; break;
                case "ChannelFunctionChangedEvent": asyncHandler = this.ChannelFunctionChangedEvent; break;
                case "DtmOnlineStateChangedEvent": syncHandler = this.DtmOnlineStateChangedEvent; break;
                case "DtmCommStateChangedEvent": syncHandler = this.DtmCommStateChangedEvent; break;
                case "DtmParameterChangedEvent": asyncHandler = this.DtmParameterChangedEvent; break;
                case "OnlineDeviceItemListChanging": syncHandler = this.OnlineDeviceItemListChanging; break;
                case "OnlineDeviceItemListChanged": asyncHandler = this.OnlineDeviceItemListChanged; break;
                case "OnlineReadResponsed": syncHandler = this.OnlineReadResponsed; break;
                case "OnlineWriteResponsed": syncHandler = this.OnlineWriteResponsed; break;
                case "OfflineDeviceItemListChanged": asyncHandler = this.OfflineDeviceItemListChanged; break;
                case "ScanedEvent": asyncHandler = this.ScanedEvent; break;
                case "ReleaseDtmCallback": asyncHandler = this.ReleaseDtmCallback; break;
                case "ReleaseAxControlCallback": asyncHandler = this.ReleaseAxControlCallback; break;
            }
            try
            {
                // A synchronous multicast call stops at the first subscriber that throws. The
                // exception is traced by the catch below, and later subscribers are skipped.
                if (syncHandler != null) { syncHandler(sender, arg); }
                if (asyncHandler != null)
                {
                    // Each subscriber is started separately because BeginInvoke needs a
                    // single-target delegate. That delegate is also passed as state, so
                    // EventCallback can call EndInvoke on it.
                    foreach (Delegate d in asyncHandler.GetInvocationList())
                    {
                        EventHandler<FdtEventArgs> el = (EventHandler<FdtEventArgs>)d;
                        el.BeginInvoke(sender, arg, new AsyncCallback(EventCallback), el);
                    }
                }
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Error, 0, "Event Handler, " + e.Message + "\n" + e.StackTrace);
            }
        }

        /// <summary>
        /// イベントを起こします。
        /// </summary>
        /// <param name="name">イベント名</param>
        /// <param name="sender">送信元</param>
        /// <param name="arg">送信元</param>
        /// <param name="flagAsync">非同期実行</param>
        internal void FireEventEx(string name, object sender, FdtEventArgs arg, bool flagAsync)
        {
            EventHandler<FdtEventArgs> syncHandler = null;
            EventHandler<FdtEventArgs> asyncHandler = null;
            EventHandler<FdtEventArgs> handler = null;
            switch (name)
            {
                case "DtmApplicationClosedEvent": handler = this.DtmApplicationClosedEvent; break;
                case "DtmDownloadFinishedEvent": handler = this.DtmDownloadFinishedEvent; break;
                case "DtmUploadFinishedEvent": handler = this.DtmUploadFinishedEvent; break;
                case "DtmErrorEvent": handler = this.DtmErrorEvent; break;
                case "DtmFunctionFinishedEvent": handler = this.DtmFunctionFinishedEvent; break;
                case "DtmPrepareToReleaseEvent": handler = this.DtmPrepareToReleaseEvent; break;
                case "DtmPrepareToReleaseCommunicationEvent": handler = this.DtmPrepareToReleaseCommunicationEvent; break;
                case "DtmProgressEvent": handler = this.DtmProgressEvent; break;
                case "DtmProgressEventSync": handler = this.DtmProgressEvent; break;
                case "DtmFunctionChangedEvent": handler = this.DtmFunctionChangedEvent; break;
                case "ChannelFunctionChangedEvent": handler = this.ChannelFunctionChangedEvent; break;
                case "DtmOnlineStateChangedEvent": handler = this.DtmOnlineStateChangedEvent; break;
                case "DtmCommStateChangedEvent": handler = this.DtmCommStateChangedEvent; break;
                case "DtmParameterChangedEvent": handler = this.DtmParameterChangedEvent; break;
                case "OnlineDeviceItemListChanging": handler = this.OnlineDeviceItemListChanging; break;
                case "OnlineDeviceItemListChanged": handler = this.OnlineDeviceItemListChanged; break;
                case "OnlineReadResponsed": handler = this.OnlineReadResponsed; break;
                case "OnlineWriteResponsed": handler = this.OnlineWriteResponsed; break;
                case "OfflineDeviceItemListChanged": handler = this.OfflineDeviceItemListChanged; break;
                case "ScanedEvent": handler = this.ScanedEvent; break;
                case "ReleaseDtmCallback": handler = this.ReleaseDtmCallback; break;
                case "ReleaseAxControlCallback": handler = this.ReleaseAxControlCallback; break;
            }
            // Here the caller's flag alone picks the mode for every event name. "DtmProgressEvent"
            // and "DtmProgressEventSync" therefore behave the same in this method.
            if (flagAsync) { asyncHandler = handler; }
            else { syncHandler = handler; }

            try
            {
                if (syncHandler != null) { syncHandler(sender, arg); }
                if (asyncHandler != null)
                {
                    foreach (Delegate d in asyncHandler.GetInvocationList())
                    {
                        EventHandler<FdtEventArgs> el = (EventHandler<FdtEventArgs>)d;
                        el.BeginInvoke(sender, arg, new AsyncCallback(EventCallback), el);
                    }
                }
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Error, 0, "Event Handler, " + e.Message + "\n" + e.StackTrace);
            }
        }

        /// <summary>
        /// 非同期に呼び出したイベントハンドラの完了を受け取ります。
        /// </summary>
        /// <param name="ar">ar</param>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        internal void EventCallback(IAsyncResult ar)
        {
            EventHandler<FdtEventArgs> val = ar.AsyncState as EventHandler<FdtEventArgs>;
            // EndInvoke rethrows whatever the handler threw, on the pool thread that runs this
            // callback; it is traced here. AsyncState is the single-target delegate given to
            // BeginInvoke, so the cast matches.
            try
            {
                val.EndInvoke(ar);
            }
            catch (Exception e)
            {
                Trace.TraceEvent(TraceEventType.Error, 0, "Event Handler, " + e.Message + "\n" + e.StackTrace);
            }
        }

        /// <summary>
        /// 機能IDを作成、機能を開始する
        /// </summary>
        /// <param name="args">イベントのpublic変数</param>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Error should be catched in certain case.")]
        internal void OpenControlRequestX(object args)
        {
            // args must be an FdtEventArgs whose Message holds a function-call document. Its Id
            // and the first function id, rendered with the invariant culture, go to
            // browseControlCallback.
            DTMFunctionCallSchema param =new DTMFunctionCallSchema();

            param.Deserialize(((FdtEventArgs)args).Message);
            object obj = this.browseControlCallback.Target;

            // The callback runs only when its target is a Form, and Control.Invoke runs it on that
            // form's UI thread while this thread waits. When the target is not a Form, for example
            // a static method with a null target, nothing happens.
            if (obj is Form)
            {
                ((Form)obj).Invoke(this.browseControlCallback, new object[] {((FdtEventArgs)args).Id,
                                                                             param.Items[0].FDTFunctionCall[0].functionId.ToString(CultureInfo.InvariantCulture)});
            }
        }

        #endregion イベントシミュレーションメソッド
        #endregion イベント
    }
}
