/*
 * Receives FDT 1.2 callbacks from DTMs and routes each one into the NetworkTopology instance
 * passed to the constructor, which is the only state the class holds. Calls that name a DTM by
 * systemTag index the topology's DtmCollection directly, so the tag must already be registered
 * there. Completion callbacks match a lowercased invokeId against the pending request keys each
 * DtmProxy or ChannelProxy keeps. In both cases the proxy is told first and a named event is then
 * raised through FireEvent or FireEventEx. Topology queries are answered by building
 * DTMSystemTagListSchema XML, and services the container does not support throw an exception
 * carrying Resources.NoSupportServiceText.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Jigfdt.Fdt100;
using Draviria.DeviceSchema;
using Draviria.Integration;
using Draviria.DeviceContainer.Properties;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// FdtContainer でラップ可能なインターフェース。
    /// </summary>
    internal class FdtContainerRawIF :
        IDtmEvents, 
        IDtmAuditTrailEvents, 
        IFdtContainer, 
        IFdtDialog, 
        IFdtTopology, 
        IFdtBtmTopology, 
        IDtmScanEvents, 
        IDtmSingleDeviceDataAccessEvents, 
        IDtmSingleInstanceDataAccessEvents, 
        IFdtActiveX
    {
        /// <summary>
        /// A DTM error message may start with a header such as
        /// "{{{ShowHeader,OutputType=Warning1}}}" followed by the body text. OnErrorMessage splits
        /// it at these markers and reads the comma-separated attributes between them.
        /// </summary>
        internal const string MessageHeaderStart = "{{{";
        internal const string MessageHeaderEnd = "}}}";
        /// <summary>
        /// HideText clears bHideTextFlg in OnErrorMessage. That flag means "show the body" when
        /// true, so this attribute suppresses the body text.
        /// </summary>
        internal const string MessageAttrHideText = "HideText";
        internal const string MessageAttrShowHeader = "ShowHeader";
        /// <summary>
        /// This prefix and the two LogicDLParams prefixes are matched only by their start; the text
        /// after '=' is never read. If any of them is present, DtmErrorEvent goes out through
        /// FireEventEx with false instead of FireEvent.
        /// </summary>
        internal const string MessageAttrDLParam = "DLParam=";
        internal const string MessageAttrLogicDLParamsS = "LogicDLParamsS=";
        internal const string MessageAttrLogicDLParamsF = "LogicDLParamsF=";
        /// <summary>
        /// The text after the first '=' picks the IntegrationMessageSeverity passed to
        /// IOutput.Message. A name that matches no case leaves the severity at its previous value.
        /// </summary>
        internal const string MessageAttrOutputType = "OutputType=";

        /// <summary>
        /// Every callback reads or changes collections held by this topology: DtmCollection,
        /// CatalogCollection and DtmReferenceCount. The callbacks also raise their events through
        /// it.
        /// </summary>
        private NetworkTopology nwTopology;

        /// <summary>
        /// DTM のネットワークを司るクラスのインスタンスを使用します。
        /// </summary>
        /// <param name="ntp"></param>
        internal FdtContainerRawIF(NetworkTopology ntp)
        {
            // Set once here and never replaced until the finalizer runs, so every interface method
            // depends on a non-null topology.
            this.nwTopology = ntp;
        }

        /// <summary>
        /// デストラクタ。
        /// </summary>
        ~FdtContainerRawIF()
        {
            // nwTopology は NetworkTopology クラスのインスタンスを参照します。
            // はじめてここを参照した時は既にインスタンスが消えている可能性が高い。
            // フィールドの解放を保障はしない。
            this.nwTopology = null;
        }

        /// <summary>
        /// 指定の DTM アプリケーションが閉じた時に呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="invokeId">DTM アプリケーションで処理を識別する番号。アプリケーションが終了したとき番号は参照できなくなる。</param>
        void IDtmEvents.OnApplicationClosed(string invokeId)
        {
            // Each callback begins with an Information trace using event id 1 and naming the
            // interface method, so the trace log records the order in which DTMs called in.
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnApplicationClosed is called.");

            // The id is lowercased before it is compared with the proxies' key collections, so a
            // call with "ABC-1" matches a stored key "abc-1" but not "Abc-1".
            string invId = invokeId.ToLowerInvariant();
            // A DTM's page calls this from a worker thread while the main window's thread may be
            // releasing DTMs, so copies of the collections are walked.
            foreach (DtmProxy dtm in new List<DtmProxy>(this.nwTopology.DtmCollection.Values))
            {
                // DTM Application アプリケーションコントロールの終了
                foreach (string key in dtm.ActiveApplication.Keys)
                {
                    // The loop stops at the first equal key, so enumeration of ActiveApplication
                    // does not continue after the proxy has been notified. The ActiveX and channel
                    // searches below still run for the same DTM, and every DTM is searched.
                    if (invId == key)
                    {
                        dtm.NotifyApplicationClosed(invId);
                        break;
                    }
                }

                // DTM ActiveX コントロールの終了
                foreach (string key in dtm.ActiveAxControl.Keys)
                {
                    if (invId == key)
                    {
                        // The closed control itself is the event sender, and the argument carries
                        // the owning DTM's systemTag rather than the invokeId.
                        FdtEventArgs param1 = new FdtEventArgs(dtm.SystemTag);
                        this.nwTopology.FireEvent("DtmApplicationClosedEvent", dtm.ActiveAxControl[key], param1);

                        // The DTM's handler is attached to ReleaseAxControlCallback only around
                        // this one FireEvent. As a result only this proxy's NotifyAxControlClosed
                        // receives the release for this invokeId, and later releases for other
                        // DTMs do not reach it.
                        EventHandler<FdtEventArgs> eh1 = new EventHandler<FdtEventArgs>(dtm.NotifyAxControlClosed);
                        this.nwTopology.ReleaseAxControlCallback += eh1;
                        FdtEventArgs param2 = new FdtEventArgs(invId);
                        this.nwTopology.FireEvent("ReleaseAxControlCallback", dtm.ActiveAxControl[key], param2);
                        // Detaching right after the fire is needed. Without it, each closed
                        // control would leave one more subscriber, and later releases would call
                        // every earlier proxy's NotifyAxControlClosed.
                        this.nwTopology.ReleaseAxControlCallback -= eh1;
                        break;
                    }
                }

                // DTM ActiveX コントロールの終了
                foreach (ChannelProxy chan in new List<ChannelProxy>(dtm.DtmChannels.Values))
                {
                    // Channel-level controls follow the same two-event sequence as DTM-level ones.
                    // The temporary handler here is the channel's NotifyAxControlClosed, while the
                    // event argument still carries the parent DTM's systemTag.
                    foreach (string key in chan.ActiveChAxControl.Keys)
                    {
                        if (invId == key)
                        {
                            FdtEventArgs param1 = new FdtEventArgs(dtm.SystemTag);
                            this.nwTopology.FireEvent("DtmApplicationClosedEvent", chan.ActiveChAxControl[key], param1);

                            EventHandler<FdtEventArgs> eh1 = new EventHandler<FdtEventArgs>(chan.NotifyAxControlClosed);
                            this.nwTopology.ReleaseAxControlCallback += eh1;
                            FdtEventArgs param2 = new FdtEventArgs(invId);
                            this.nwTopology.FireEvent("ReleaseAxControlCallback", chan.ActiveChAxControl[key], param2);
                            this.nwTopology.ReleaseAxControlCallback -= eh1;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 子 DTM のチャネルのファンクションが変更した時に呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">子 DTM のチャネルをもつエンティティ (IDtmSystemTag)。通常は自分の親の systemTag。</param>
        /// <param name="channelPath">ファンクションが変更されたチャネルパス。XML スキーマで定義したパス。</param>
        void IDtmEvents.OnChannelFunctionChanged(string systemTag, string channelPath)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnChannelFunctionChanged is called.");

            ChannelProxy parentChannel = null;
            // The DTM is looked up by tag, and its channels are compared with the given path by
            // exact, case-sensitive string equality. The first equal channel refreshes its
            // function list through GetFunctions.
            foreach (ChannelProxy ch in this.nwTopology.DtmCollection[systemTag].DtmChannels.Values)
            {
                if (ch.ChannelPath == channelPath)
                {
                    ch.GetFunctions();
                    parentChannel = ch;	// 親のチャネルを記憶、AppEventArg にセット変換して渡す
                    break;
                }
            }
            // If no channel's path matches, parentChannel stays null and the event is still
            // raised, with a null sender. The changed path travels in Message.
            FdtEventArgs param = new FdtEventArgs(systemTag);
            param.Message = channelPath;
            this.nwTopology.FireEvent("ChannelFunctionChangedEvent", parentChannel, param);
        }

        /// <summary>
        /// ダウンロードが終了したとき呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="invokeId">DTM アプリケーションで認識される InvokeID。<see cref="CommunicationSchema.Fdt_InvokeID"/></param>
        /// <param name="success">実行結果。成功の場合は true。</param>
        void IDtmEvents.OnDownloadFinished(string invokeId, bool success)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnDownloadFinished is called.");

            string invId = invokeId.ToLowerInvariant();
            // Unlike OnApplicationClosed, DtmCollection.Values is enumerated directly here,
            // without a copy.
            foreach (DtmProxy dtm in this.nwTopology.DtmCollection.Values)
            {
                foreach (string key in dtm.ActiveDownload)
                {
                    if (invId == key)
                    {
                        // The proxy is notified before the event, so handlers of
                        // DtmDownloadFinishedEvent see the proxy after it has processed the
                        // result.
                        dtm.NotifyDownloaded(invId, success);
                        FdtEventArgs param = new FdtEventArgs(dtm.SystemTag);
                        // bool.ToString gives "True" or "False", and handlers read the outcome
                        // from that text.
                        param.Message = success.ToString();
                        // Download completion goes through FireEventEx with false, the same
                        // variant OnErrorMessage uses for download-parameter messages. Upload
                        // completion uses FireEvent instead.
                        this.nwTopology.FireEventEx("DtmDownloadFinishedEvent", dtm, param, false);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// エラーを受け取った時呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">該当する DTM (IDtmSystemTag) のシステムタグ。</param>
        /// <param name="errorMessage">メッセージ</param>
        void IDtmEvents.OnErrorMessage(string systemTag, string errorMessage)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnErrorMessage is called.");

            // The DTM's catalog version name becomes the bracketed prefix in the output window, or
            // the MessageBox caption. It stays empty when the proxy has no CatalogInfo.
            string titleText = "";
            if (this.nwTopology.DtmCollection[systemTag].CatalogInfo != null)
            {
                titleText = this.nwTopology.DtmCollection[systemTag].CatalogInfo.DtmVersion.name;
            }

            // Built from headerString and bodyString according to the two display flags. An empty
            // or whitespace result shows nothing.
            string dispMessage = string.Empty;

            // 通信チェック用有効・無効フラグ
            bool fatalErrorParam = true;

            // ヘッダー表示フラグ
            bool bHeaderFlg = false;
            // ヘッダー部文字列
            string headerString = "";
            // テキスト表示フラグ
            bool bHideTextFlg = true;

            // 本文文字列
            string bodyString = "";

            // 指定されているメッセージ種別
            IntegrationMessageSeverity msgSeverity = IntegrationMessageSeverity.None;

            #region メッセージからヘッダー部と本文部のスプリット
            // Parsing runs inside a try whose catch is empty. If an exception occurs, the flags
            // and strings keep whatever values they had reached, and display and event raising
            // still follow.
            try
            {
                // 今の DTM はヘッダーの付加が共通化されていないので、追加されているヘッダー部をスプリットして表示を動的に変えられるようにする。
                // もしヘッダーがついていない場合はメッセージ全体を本文とする。
                if (errorMessage.StartsWith(MessageHeaderStart) && errorMessage.Contains(MessageHeaderEnd))
                {
                    // 文字列を分割、ヘッダー部の取得
                    headerString = errorMessage.Substring(0, errorMessage.IndexOf(MessageHeaderEnd) + MessageHeaderEnd.Length);
                    // 文字列を分割、本文の取得
                    bodyString = errorMessage.Substring(errorMessage.IndexOf(MessageHeaderEnd) + MessageHeaderEnd.Length);

                    // ヘッダー部文字列を抽出
                    string cmdArray = headerString.Substring(MessageHeaderStart.Length, errorMessage.IndexOf(MessageHeaderEnd) - MessageHeaderStart.Length);

                    // コマンド文字列があるか。
                    if (cmdArray.Length > 0)
                    {
                        // コマンドの解析
                        foreach (string rawCmd in cmdArray.Split(','))
                        {
                            string cmd = rawCmd.Trim();
                            // The comparison is exact and case-sensitive, so "showheader" falls
                            // through to the prefix checks and is ignored.
                            if (cmd.Equals(FdtContainerRawIF.MessageAttrShowHeader))
                            {
                                // ShowHeader
                                bHeaderFlg = true;
                            }
                            else if (cmd.Equals(FdtContainerRawIF.MessageAttrHideText))
                            {
                                // HideText
                                bHideTextFlg = false;
                            }
                            else
                            {
                                // 予約タグ情報(パラメータ取得)
                                // DLParam、LogicDLParamsS、LogicDLParamsF、
                                // OutputType、

                                if (cmd.StartsWith(FdtContainerRawIF.MessageAttrDLParam))
                                {
                                    // DLParam
                                    // マネージャに表示しない
                                    fatalErrorParam = false;
                                }
                                // The reserved prefixes are checked with independent ifs rather
                                // than else-if. Their only effect is to clear fatalErrorParam, so
                                // several of them together act the same as one.
                                if (cmd.StartsWith(FdtContainerRawIF.MessageAttrLogicDLParamsS))
                                {
                                    // LogicDLParamsS
                                    // マネージャに表示しない
                                    fatalErrorParam = false;
                                }
                                if (cmd.StartsWith(FdtContainerRawIF.MessageAttrLogicDLParamsF))
                                {
                                    // LogicDLParamsF
                                    // マネージャに表示しない
                                    fatalErrorParam = false;
                                }
                                if (cmd.StartsWith(FdtContainerRawIF.MessageAttrOutputType))
                                {
                                    // OutputType

                                    // OutputType のタイプ文字列を取得
                                    string messageSeverityString = cmd.Substring(cmd.IndexOf('=') + 1);

                                    // 重要度のタイプ文字列によって処理切り分け
                                    if (messageSeverityString.Equals("None"))
                                        msgSeverity = IntegrationMessageSeverity.None;
                                    // The checks are independent, and msgSeverity is overwritten
                                    // by each OutputType attribute. If a header holds two, such as
                                    // "OutputType=Error,OutputType=Debug", the later one wins.
                                    if (messageSeverityString.Equals("Error"))
                                        msgSeverity = IntegrationMessageSeverity.Error;
                                    if (messageSeverityString.Equals("FatalError"))
                                        msgSeverity = IntegrationMessageSeverity.FatalError;
                                    if (messageSeverityString.Equals("InternalError"))
                                        msgSeverity = IntegrationMessageSeverity.InternalError;
                                    if (messageSeverityString.Equals("Warning1"))
                                        msgSeverity = IntegrationMessageSeverity.Warning1;
                                    if (messageSeverityString.Equals("Warning2"))
                                        msgSeverity = IntegrationMessageSeverity.Warning2;
                                    if (messageSeverityString.Equals("Information"))
                                        msgSeverity = IntegrationMessageSeverity.Information;
                                    if (messageSeverityString.Equals("Debug"))
                                        msgSeverity = IntegrationMessageSeverity.Debug;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // A message with no recognised header is shown whole as body text with
                    // severity None, and DtmErrorEvent goes through FireEvent.
                    bodyString = errorMessage;
                }

            }
            catch
            {
            }

            #endregion


            // 表示 or 非表示処理
            // ヘッダー部表示
            if (bHeaderFlg)
            {
                // ShowHeader puts the raw header, markers included, in front of the body. For
                // example, "{{{ShowHeader}}}Done" displays as "{{{ShowHeader}}}Done".
                dispMessage += headerString;
            }
            // テキスト表示
            if (bHideTextFlg)
            {
                dispMessage += bodyString;
            }

            // For example, "{{{HideText}}}Saved" leaves dispMessage empty, so nothing is shown,
            // but DtmErrorEvent is still raised below.
            if (dispMessage.Trim().Length > 0)
            {
                // When an output sink is set, the text goes there with the parsed severity and a
                // "[title] " prefix.
                if (this.nwTopology.IOutput != null)
                {
                    this.nwTopology.IOutput.Message("[" + titleText + "] " + dispMessage, msgSeverity);
                }
                else
                {
                    // With no output sink, a modal MessageBox with the error icon is shown
                    // whatever OutputType said. It blocks the calling thread until the user closes
                    // it.
                    System.Windows.Forms.MessageBox.Show(dispMessage, titleText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }

            // The event carries the untouched errorMessage, header included, so handlers can read
            // the attributes again themselves.
            FdtEventArgs param = new FdtEventArgs(systemTag);
            param.Message = errorMessage;
            if (fatalErrorParam)
            {
                this.nwTopology.FireEvent("DtmErrorEvent", this.nwTopology.DtmCollection[systemTag], param);
            }
            else
            {
                this.nwTopology.FireEventEx("DtmErrorEvent", this.nwTopology.DtmCollection[systemTag], param, false);
            }
        }

        /// <summary>
        /// 当該 DTM のファンクションが変更した時に呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        void IDtmEvents.OnFunctionChanged(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnFunctionChanged is called.");

            // The function list is refreshed before the event is raised, so
            // DtmFunctionChangedEvent handlers read the updated list from the proxy.
            this.nwTopology.DtmCollection[systemTag].GetFunctions();
            FdtEventArgs param = new FdtEventArgs(systemTag);
            this.nwTopology.FireEvent("DtmFunctionChangedEvent", this.nwTopology.DtmCollection[systemTag], param);
        }

        /// <summary>
        /// 当該 DTM のファンクションの実行が終了したとき呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="invokeId">ファンクション呼び出し時の通信ブロックにある InvokeID 要素。<see cref="CommunicationSchema.Fdt_InvokeID"/></param>
        /// <param name="success">ファンクションの実行結果。成功なら true。</param>
        void IDtmEvents.OnInvokedFunctionFinished(string invokeId, bool success)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnInvokedFunctionFinished is called.");

            string invId = invokeId.ToLowerInvariant();
            foreach (DtmProxy dtm in this.nwTopology.DtmCollection.Values)
            {
                // The keys are copied into an array first, so the loop does not enumerate
                // ActiveFunction itself while NotifyFunctionClosed runs for a match.
                string[] keys = new string[dtm.ActiveFunction.Count];
                dtm.ActiveFunction.Keys.CopyTo(keys, 0);
                foreach (string key in keys)
                {
                    // とりあえず同期処理。
                    if (invId == key)
                    {
                        // There is no break here, so a matching key is processed in every DTM
                        // whose ActiveFunction holds it, and each of those DTMs gets its own
                        // DtmFunctionFinishedEvent.
                        dtm.NotifyFunctionClosed(invId, success);
                        FdtEventArgs fdtArg = new FdtEventArgs(dtm.SystemTag);
                        fdtArg.Message = success.ToString();
                        this.nwTopology.FireEvent("DtmFunctionFinishedEvent", this.nwTopology.DtmCollection[dtm.SystemTag], fdtArg);
                    }
                }
            }
        }

        /// <summary>
        /// 当該 DTM の画面のナビゲーションが動く場合に呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装したクラスのシステムタグ。</param>
        void IDtmEvents.OnNavigation(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnNavigation is called.");

            // The trace entry is written before the exception, so unsupported navigation requests
            // still appear in the log.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// 当該 DTM がオフラインモードからオンラインモードに変更時に呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        void IDtmEvents.OnOnlineStateChanged(string systemTag, bool onlineState)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnOnlineStateChanged is called. Online=" + onlineState);

            // The proxy's OnlineStatus changes before the event, so handlers reading the proxy see
            // the new state. Message is "online" or "offline".
            this.nwTopology.DtmCollection[systemTag].OnlineStatus = onlineState;
            string msg = "offline";
            if (onlineState) { msg = "online"; }
            FdtEventArgs param = new FdtEventArgs(systemTag);
            param.Message = msg;
            this.nwTopology.FireEvent("DtmOnlineStateChangedEvent", this.nwTopology.DtmCollection[systemTag], param);
        }

        /// <summary>
        /// 当該 DTM のパラメータが変更したとき呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        /// <param name="parameter">変更されたパラメータ。</param>
        void IDtmEvents.OnParameterChanged(string systemTag, string parameter)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnParameterChanged is called.");

            // The proxy fetches the changed parameter first. Neighbours are then informed, and the
            // container event is raised last.
            this.nwTopology.DtmCollection[systemTag].GetParams(parameter);

            // 子供の DTM を探して、親 DTM のパラメータが変わったことをそれぞれの子供の DTM に教える。
            // 子 DTM が複数のチャネル持っている場合は、1 つのチャネルに親 DTM を接続していても
            // 他のチャネルから親 DTM を参照できる実体の DTM が存在する。
            // どんな繋ぎ方をしても繋がっているすべての DTM に教える必要がある。
            IDictionary<IDeviceTool, IDeviceChannel> dtmCollection = this.nwTopology.GetChildDtm(systemTag);
            // Each key is cast to DtmProxy in the foreach, so every child returned by GetChildDtm
            // must be a DtmProxy. Only proxies that also implement IFdtEvents receive the
            // parameter name.
            foreach (DtmProxy dtm in dtmCollection.Keys)
            {
                if (dtm is IFdtEvents)
                {
                    IFdtEvents dtmif = (IFdtEvents)dtm;
                    dtmif.OnParameterChanged(systemTag, parameter);
                }
            }

            // 親の DTM を探して、子 DTM のパラメータが変わったことをそれぞれの親 DTM に教える。
            // 親 DTM が複数のチャネル持っている場合は、1 つのチャネルに子 DTM を接続していても
            // 他のチャネル から子 DTM を参照できる実体の DTM が存在する。
            // どんな繋ぎ方をしても繋がっているすべての DTM に教える必要がある。
            IDictionary<IDeviceChannel, IDeviceTool> dtmCollection2 = this.nwTopology.GetParentDtm(systemTag);
            // Parents are told only which child changed, through
            // OnChildParameterChanged(systemTag); the parameter text is not passed to them.
            foreach (DtmProxy dtm in dtmCollection2.Values)
            {
                if (dtm is IFdtEvents)
                {
                    IFdtEvents dtmif = (IFdtEvents)dtm;
                    dtmif.OnChildParameterChanged(systemTag);
                }
            }

            FdtEventArgs param = new FdtEventArgs(systemTag);
            param.Message = parameter;
            this.nwTopology.FireEvent("DtmParameterChangedEvent", this.nwTopology.DtmCollection[systemTag], param);
        }

        /// <summary>
        /// 当該 DTM の解放準備。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">DTM のシステムタグ</param>
        void IDtmEvents.OnPreparedToRelease(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnPreparedToRelease is called.");

            // DtmPrepareToReleaseEvent is raised before ReleaseDtmCallback with the same
            // arguments, so listeners see the prepare notice before the release step runs.
            FdtEventArgs param = new FdtEventArgs(systemTag);
            this.nwTopology.FireEvent("DtmPrepareToReleaseEvent", this.nwTopology.DtmCollection[systemTag], param);
            this.nwTopology.FireEvent("ReleaseDtmCallback", this.nwTopology.DtmCollection[systemTag], param);
        }

        /// <summary>
        /// 当該 DTM の通信を終了しても良い旨伝える。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">DTM のシステムタグ</param>
        void IDtmEvents.OnPreparedToReleaseCommunication(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnPreparedToReleaseCommunication is called.");

            // The proxy releases its communication, with the topology passed in, before
            // DtmPrepareToReleaseCommunicationEvent is raised.
            this.nwTopology.DtmCollection[systemTag].ReleaseCommunication(this.nwTopology);
            FdtEventArgs param = new FdtEventArgs(systemTag);
            this.nwTopology.FireEvent("DtmPrepareToReleaseCommunicationEvent", this.nwTopology.DtmCollection[systemTag], param);
        }

        /// <summary>
        /// 当該 DTM がレポート出力したとき呼ばれ始める。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// サポートしないため例外を返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        /// <param name="functionCall">DTM レポートの呼び出しにつかわれる通信情報で使う。<see cref="CommunicationSchema.Fdt_CommBlockDTMReportCall)"/></param>
        void IDtmEvents.OnPrint(string systemTag, string functionCall)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnPrint is called.");

            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// プログレスの表示を要求されたとき呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        /// <param name="title">表示する文字列。</param>
        /// <param name="percent">0～100のパーセント値。(0～32767)</param>
        /// <param name="show">表示状態を指示。true:Show/false:Hide。</param>
        void IDtmEvents.OnProgress(string systemTag, string title, short percent, bool show)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnProgress is called.");

            // Title, percent and visibility are passed on unchanged. Percent is a short, so it can
            // hold values from -32768 to 32767 and nothing limits it to 0..100 here.
            FdtEventArgs param = new FdtEventArgs(systemTag);
            param.ProgressTitle = title;
            param.ProgressPercent = percent;
            param.ProgressShow = show;
            // A tag that is not, or no longer, in DtmCollection still gets its progress shown: the
            // topology itself becomes the event sender instead of a proxy.
            if (this.nwTopology.DtmCollection.ContainsKey(systemTag))
            {
                this.nwTopology.FireEvent("DtmProgressEvent", this.nwTopology.DtmCollection[systemTag], param);
            }
            else
            {
                this.nwTopology.FireEvent("DtmProgressEvent", this.nwTopology, param);
            }

        }

        /// <summary>
        /// スキャンしたとき呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="invokeId">スキャン要求を識別する文字列。IDtmScan.StartOnlineScan の返り値と同じ。</param>
        /// <param name="response">スキャン結果の XML 文字列。<see cref="DeviceChannelSchema.DTMScanListSchema"/></param>
        void IDtmEvents.OnScanResponse(string invokeId, string response)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnScanResponse is called.");


            // This stays empty if no channel's ActiveScan equals the lowercased id, and the
            // topology is then notified with an empty path.
            string channelPath = string.Empty;
            // 発呼元のチャネルを探す
            string scanKey = invokeId.ToLowerInvariant();
            foreach (DtmProxy dtm in this.nwTopology.DtmCollection.Values)
            {
                foreach (ChannelProxy ch in dtm.DtmChannels.Values)
                {
                    // There is no break, so every channel whose pending scan key matches gets the
                    // response, and the last match's path is the one passed to the topology.
                    if (ch.ActiveScan == scanKey)
                    {
                        channelPath = ch.ChannelPath;
                        ch.NotifyScaned(response);
                    }
                }
            }
            // The topology is notified after the channels, whether or not any channel matched.
            this.nwTopology.NotifyScaned(channelPath, response);

        }

        /// <summary>
        /// アップロードが終わったとき呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="invokeId">処理を識別する番号。この番号でどの関数からアップロードが呼ばれているか認識する。</param>
        /// <param name="success">アップロードの成功・失敗を指定する。</param>
        void IDtmEvents.OnUploadFinished(string invokeId, bool success)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmEvents.OnUploadFinished is called.");

            string invId = invokeId.ToLowerInvariant();
            foreach (DtmProxy dtm in this.nwTopology.DtmCollection.Values)
            {
                // This mirrors the download path, including the break after the first matching key
                // per DTM. The completion event is raised through FireEvent, not FireEventEx.
                foreach (string key in dtm.ActiveUpload)
                {
                    if (invId == key)
                    {
                        dtm.NotifyUploaded(invId, success);
                        FdtEventArgs param = new FdtEventArgs(dtm.SystemTag);
                        param.Message = success.ToString();
                        this.nwTopology.FireEvent("DtmUploadFinishedEvent", dtm, param);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// ログエントリに追加されたときイベントが来る。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// サポートしないため例外を返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装したクラスのシステムタグ。</param>
        /// <param name="logEntry">XML で定義された監査証跡要素。<see cref="XMLClass.SchemaManager.Schema_AuditEntrySchema"/></param>
        void IDtmAuditTrailEvents.OnAuditTrailEvent(string systemTag, string logEntry)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmAuditTrailEvents.OnAuditTrailEvent is called.");

            // Audit-trail entries are not supported, so the DTM receives an exception after the
            // trace entry.
            throw new NotImplementedException(Resources.NoSupportServiceText);

        }

        /// <summary>
        /// 監査証跡トランザクションが終了したとき呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// サポートしないため例外を返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装したクラスのシステムタグ。</param>
        /// <returns>値は返さない。</returns>
        bool IDtmAuditTrailEvents.OnEndTransaction(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmAuditTrailEvents.OnEndTransaction is called.");

            // A boolean result is declared but never produced, because the call ends in an
            // exception.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// 監査証跡トランザクションが開始したとき呼ばれる。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// サポートしないため例外を返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装したクラスのシステムタグ。</param>
        /// <returns>値は返さない。</returns>
        bool IDtmAuditTrailEvents.OnStartTransaction(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmAuditTrailEvents.OnStartTransaction is called.");

            // This behaves the same as OnEndTransaction: the start of an audit transaction is
            // answered with the unsupported-service exception.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// XSD ファイルの置き場所を返す。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <returns>コンテナ固有の XSD パス。</returns>
        string IFdtContainer.GetXmlSchemaPath()
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtContainer.GetXmlSchemaPath is called.");

            // The path comes from a static member of NetworkTopology, so every container instance
            // reports the same schema location.
            return NetworkTopology.SchemaPath;
        }

        /// <summary>
        /// DTM へのデータを編集可能にする。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        /// <returns>コンテナが値を処理し続ける限り true。</returns>
        bool IFdtContainer.LockDataSet(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtContainer.LockDataSet is called.");

            // Locking is delegated to the topology, and its result is returned to the DTM
            // unchanged.
            return this.nwTopology.LockDtmDataSet(systemTag);
        }

        /// <summary>
        /// IDtm.IsPrivateDataDirty プロパティの値を更新する。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        /// <returns>常に true。</returns>
        bool IFdtContainer.SaveRequest(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtContainer.SaveRequest is called.");

            // Only the proxy's dirty flag is set and nothing is saved here. True is returned for
            // any tag present in DtmCollection.
            this.nwTopology.DtmCollection[systemTag].IsPrivateDataDirty = true;
            return true;
        }

        /// <summary>
        /// DTM へのデータを編集不可能にする。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        /// <returns>コンテナが値を処理し続ける限り true。</returns>
        bool IFdtContainer.UnlockDataSet(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtContainer.UnlockDataSet is called.");

            return this.nwTopology.UnlockDtmDataSet(systemTag);
        }

        /// <summary>
        /// デバイスとの通信を行うデバイスツールにユーザーダイアログを表示する。
        /// フレームワーク FDT 1.2 で定義されているメソッド。
        /// </summary>
        /// <param name="systemTag">ダイアログ表示要求を行ったデバイスツールの IDtmSystemTag。</param>
        /// <param name="userMessage">ダイアログに表示するメッセージ。</param>
        /// <returns><see cref="CommunicationSchema.Fdt_DTMDialogType"/></returns>
        string IFdtDialog.UserDialog(string systemTag, string userMessage)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtDialog.UserDialog is called.");

            string response = string.Empty;
            // The dialog is owned by the application's main form. It is created in both cases
            // because Deny also produces the response string.
            UserDialog dialog = new UserDialog(this.nwTopology.AppMainForm);
            // When user dialogs are disabled, Deny answers the DTM without showing anything.
            // Either way, the returned string is the DTM's answer.
            if (this.nwTopology.UserDialogEnabled)
            {
                response = dialog.Show(systemTag, userMessage);
            }
            else
            {
                response = dialog.Deny(systemTag, userMessage);
            }
            return response;
        }

        /// <summary>
        /// DTM の子供を作る。
        /// </summary>
        /// <param name="deviceType"><see cref="Draviria.DeviceSchema.Fdt_DtmDeviceType"/>XML ドキュメント。</param>
        /// <param name="channelPath">チャネルパス。</param>
        /// <returns>nullでなければ <see cref="Draviria.DeviceSchema.Fdt_DtmInit#systemTag"/></returns>
        string IFdtTopology.CreateChild(string deviceType, string channelPath)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtTopology.CreateChild is called.");

            string deviceSystemTag = null;
            // The device-type XML sent by the DTM is deserialized so its DtmDeviceType entries can
            // be compared with each catalog's DeviceTypes.
            DTMInitSchema initSchema = new DTMInitSchema();
            initSchema.Deserialize(deviceType);
            // DTM の DeviceType リストの中から、送られてきた Device Type と同等のものが
            // 存在するか探す。
            // DTM カタログの情報は重複がないように保持している。
            // それぞれの DTM が保持している DeviceType リストには重複があるかもしれない。
            // DTM カタログをすべて探す必要があり、２重ループになる
            foreach (Fdt_DtmDeviceType devType1 in initSchema.Items.DtmDeviceType)
            {
                foreach (string dtmName in this.nwTopology.CatalogCollection.Keys)
                {
                    foreach (Fdt_DtmDeviceType devType2 in this.nwTopology.CatalogCollection[dtmName].DeviceTypes)
                    {
                        // Equality follows Fdt_DtmDeviceType.Equals. The result depends on the
                        // order of the requested types, then of CatalogCollection's keys, then of
                        // each catalog's list; the first equal pair decides which DTM is created.
                        if (devType1.Equals(devType2))
                        {
                            // The first equal pair creates the child DTM, and its tag is
                            // returned at once.
                            deviceSystemTag = this.nwTopology.AddDtm(channelPath, dtmName, devType1, null);
                            return deviceSystemTag;
                        }
                    }
                }
            }
            // This is reached only when no catalog entry matches, and it returns null so the DTM
            // can tell that no child was created.
            return deviceSystemTag;
        }

        /// <summary>
        /// チャネルにプラグインとして挿されているプロセスデータパーツを消す。
        /// </summary>
        /// <param name="systemTag">DTM親の SystemTag</param>
        /// <param name="channelPath">Path of the child DTM.</param>
        /// <returns>成功すると true、それ以外は false。</returns>
        bool IFdtTopology.DeleteChild(string systemTag, string channelPath)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtTopology.DeleteChild is called.");

            // The parent tag and channel path go to UnlinkDtm, and its boolean result is passed
            // back as-is.
            return this.nwTopology.UnlinkDtm(systemTag, channelPath);
        }

        /// <summary>
        /// 指定のチャネルパスに子供として繋がっているすべてのデバイスツールの systemTag を返す。
        /// </summary>
        /// <param name="systemTag">not use</param>
        /// <param name="channelPath">チャネルパス。</param>
        /// <returns>Xml 文字列。<see cref="Draviria.DeviceChannelSchema.DTMSystemTagListSchema"/></returns>
        string IFdtTopology.GetChildNodes(string systemTag, string channelPath)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtTopology.GetChildNodes is called.");

            // Children are found by channelPath alone; the systemTag argument is not used.
            IList<DtmProxy> dtmCollection = this.nwTopology.GetChildDtmRelatedTheChannel(channelPath);
            DTMSystemTagListSchema schema = new DTMSystemTagListSchema();
            // The XML nests one group, then one DtmChildList, then one DtmSystemTagList, which
            // holds one DtmSystemTag entry per child. For two children the output has one list
            // with two tags.
            schema.Items.GroupInDTMSystemTagListSchemaFDT = new object[1];
            DTMSystemTagListSchemaDtmChildList child = new DTMSystemTagListSchemaDtmChildList();
            ((object[])schema.Items.GroupInDTMSystemTagListSchemaFDT)[0] = child;
            child.DtmSystemTagList = new DTMSystemTagListSchemaDtmSystemTagList[1];
            DTMSystemTagListSchemaDtmSystemTagList systemTags = new DTMSystemTagListSchemaDtmSystemTagList();
            child.DtmSystemTagList[0] = systemTags;
            systemTags.DtmSystemTag = new DTMSystemTagListSchemaDtmSystemTag[dtmCollection.Count];
            int index = 0;
            foreach (DtmProxy dtm in dtmCollection)
            {
                DTMSystemTagListSchemaDtmSystemTag sysTag = new DTMSystemTagListSchemaDtmSystemTag();
                sysTag.systemTag = dtm.SystemTag;
                systemTags.DtmSystemTag[index++] = sysTag;
            }
            // The list is emptied after its tags have been copied into the schema. The serialized
            // result does not depend on it any more.
            dtmCollection.Clear();
            // SerializeXdr turns the built schema into the XML string that is returned to the DTM.
            return schema.SerializeXdr();
        }

        /// <summary>
        /// 指定の systemTag を持つデバイスツールを返す。
        /// </summary>
        /// <param name="systemTag">デバイスツールの SystemTag。</param>
        /// <returns>指定している systemTag を持つ IDtm のインスタンスを返す</returns>
        IDtm IFdtTopology.GetDtmForSystemTag(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtTopology.GetDtmForSystemTag is called.");

            // The proxy is looked up directly by tag, and its COM IDtm interface is what goes back
            // to the caller.
            DtmProxy proxy = this.nwTopology.DtmCollection[systemTag];
            IDtm obj = proxy.ComIDtm;
            // 参照カウンターを加算
            this.nwTopology.DtmReferenceCount[systemTag]++;
            // Each successful call raises DtmReferenceCount by one, and ReleaseDtmForSystemTag
            // lowers it again. A caller is expected to pair every get with a release.
            return obj;
        }

        /// <summary>
        /// DTM のカタログ情報を返す。
        /// サポートしないため例外を返す。
        /// </summary>
        /// <returns>値は返さない。</returns>
        string IFdtTopology.GetDtmInfoList()
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtTopology.GetDtmInfoList is called.");

            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// 自分の親が参照するすべてのデバイスの情報を返す。
        /// </summary>
        /// <param name="systemTag">IDevTool を実装するデバイスツールの SystemTag。</param>
        /// <returns>デバイスツールからチャネルを指す Xml 文字列。<see cref="Draviria.DeviceSchema.DTMSystemTagListSchema"/></returns>
        string IFdtTopology.GetParentNodes(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtTopology.GetParentNodes is called.");

            IDictionary<IDeviceChannel, IDeviceTool> dtmCollection = this.nwTopology.GetParentDtm(systemTag);
            DTMSystemTagListSchema schema = new DTMSystemTagListSchema();
            schema.Items.GroupInDTMSystemTagListSchemaFDT = new object[1];
            DTMSystemTagListSchemaDtmParentList parent = new DTMSystemTagListSchemaDtmParentList();
            ((object[])schema.Items.GroupInDTMSystemTagListSchemaFDT)[0] = parent;
            parent.DtmSystemTagList = new DTMSystemTagListSchemaDtmSystemTagList[1];
            DTMSystemTagListSchemaDtmSystemTagList systemTags = new DTMSystemTagListSchemaDtmSystemTagList();
            parent.DtmSystemTagList[0] = systemTags;
            systemTags.DtmSystemTag = new DTMSystemTagListSchemaDtmSystemTag[dtmCollection.Count];
            int index = 0;
            foreach (DtmProxy dtm in dtmCollection.Values)
            {
                DTMSystemTagListSchemaDtmSystemTag sysTag = new DTMSystemTagListSchemaDtmSystemTag();
                sysTag.systemTag = dtm.SystemTag;
                systemTags.DtmSystemTag[index++] = sysTag;
            }
            dtmCollection.Clear();
            return schema.SerializeXdr();
        }

        /// <summary>
        /// デバイスツールと子供のデバイスツールを関連付けているチャネルから、指定のチャネルに関連付けなおす。
        /// サポートしないため例外を返す。
        /// </summary>
        /// <param name="systemTag">子供のデバイスツールの SystemTag</param>
        /// <param name="destinationchannelPath">チャネルパス</param>
        /// <returns>値は返さない。</returns>
        bool IFdtTopology.MoveChild(string systemTag, string destinationchannelPath)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtTopology.MoveChild is called.");

            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// 指定された systemTag の DTM の参照を解放する。
        /// 参照カウンターを減算する。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag</param>
        /// <returns>常に true。</returns>
        bool IFdtTopology.ReleaseDtmForSystemTag(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtTopology.ReleaseDtmForSystemTag is called.");

            // 参照カウンターを減算
            this.nwTopology.DtmReferenceCount[systemTag]--;
            // The count never stays below zero. For example, two gets followed by three releases
            // go 2, 1, 0, then -1, which is reset to 0.
            if (this.nwTopology.DtmReferenceCount[systemTag] < 0)
            {
                // 0未満ならゼロセット
                this.nwTopology.DtmReferenceCount[systemTag] = 0;
            }
            // Only the count changes; the DTM itself is not released here, and the call answers
            // true whenever the tag is present in DtmReferenceCount.
            return true;
        }

        /// <summary>
        /// BTM は機能しないので例外を返す。
        /// </summary>
        /// <param name="deviceType"><see cref="Draviria.DeviceSchema.Fdt_DtmDeviceType" />XML ドキュメント。</param>
        /// <param name="channelPath">チャネルパス。</param>
        /// <returns>値は返さない。</returns>
        string IFdtBtmTopology.CreateChild(string deviceType, string channelPath)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtBtmTopology.CreateChild is called.");

            // No BTM topology exists in this container, so this request is answered with the
            // unsupported-service exception.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// 未実装。例外を返す。
        /// </summary>
        /// <param name="systemTag"></param>
        /// <param name="channelPath"></param>
        /// <returns></returns>
        bool IFdtBtmTopology.DeleteChild(string systemTag, string channelPath)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtBtmTopology.DeleteChild is called.");

            // Deleting a BTM child gets the same unsupported-service exception.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// BTM の DTM インスタンスを返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag を実装した Draviria.DeviceComponent.DtmComponent.DtmProxy クラスのシステムタグ。</param>
        /// <returns>BTM はないので例外を返す。</returns>
        IBtm IFdtBtmTopology.GetBtmForSystemTag(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtBtmTopology.GetBtmForSystemTag is called.");

            // No BTM instance can be handed out, so the caller receives an exception instead of an
            // IBtm.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// BTM のカタログ情報を返す。
        /// BTM は機能しないので例外を返す。
        /// </summary>
        /// <returns>値は返さない。</returns>
        string IFdtBtmTopology.GetBtmInfoList()
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtBtmTopology.GetBtmInfoList is called.");

            // No BTM catalog exists, so the info list request ends in the unsupported-service
            // exception.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// BTM のチャネル情報を返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag</param>
        /// <param name="channelPath">チャネルパス</param>
        /// <returns>BTM はないので例外を返す。</returns>
        string IFdtBtmTopology.GetChildNodes(string systemTag, string channelPath)
        {
            // Child-node queries for BTMs are refused with the unsupported-service exception.
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtBtmTopology.GetChildNodes is called.");

            // BTM の機能は使わない方針。
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// BTM は機能しないので例外を返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag</param>
        /// <returns></returns>
        string IFdtBtmTopology.GetParentNodes(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtBtmTopology.GetParentNodes is called.");

            // Unlike its neighbours this throws a plain Exception with the same text, so a caller
            // catching only NotImplementedException does not catch it.
            throw new Exception(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// BTM は機能しないので例外を返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag 記された治具の memberId</param>
        /// <param name="destinationchannelPath">チャネルパス</param>
        /// <returns></returns>
        bool IFdtBtmTopology.MoveChild(string systemTag, string destinationchannelPath)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtBtmTopology.MoveChild is called.");

            // Moving a BTM child is refused with the unsupported-service exception.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// BTM は機能しないので例外を返す。
        /// </summary>
        /// <param name="systemTag">IDtmSystemTag 記された治具の memberId</param>
        /// <returns></returns>
        bool IFdtBtmTopology.ReleaseBtmForSystemTag(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtBtmTopology.ReleaseBtmForSystemTag is called.");

            // Releasing a BTM is refused with the unsupported-service exception, since none is
            // ever handed out.
            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// Hardware scan results through IDtmScanEvents are not supported and end in an exception
        /// after tracing.
        /// </summary>
        void IDtmScanEvents.OnScanHardwareResponse(string invokeId, string response)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmScanEvents.OnScanHardwareResponse is called.");

            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// Scan results that come through IDtmEvents.OnScanResponse are routed to channels, but
        /// this IDtmScanEvents variant only traces and throws.
        /// </summary>
        void IDtmScanEvents.OnScanResponse(string invokeId, string response)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmScanEvents.OnScanResponse is called.");

            throw new NotImplementedException(Resources.NoSupportServiceText);
        }

        /// <summary>
        /// Unknown tags are ignored here without an error, unlike the callbacks above that index
        /// DtmCollection directly.
        /// </summary>
        void IDtmSingleDeviceDataAccessEvents.OnDeviceItemListChanged(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmSingleDeviceDataAccessEvents.OnDeviceItemListChanged is called.");

            if (this.nwTopology.DtmCollection.Keys.Contains(systemTag))
            {
                // The proxy requests its online item list, and OnlineDeviceItemListChanging is
                // raised. The matching OnlineDeviceItemListChanged is raised later from
                // OnItemListResponse, once a response arrives whose id equals a proxy's
                // ActiveOnlineList.
                this.nwTopology.DtmCollection[systemTag].GetOnlineParamsList();
                FdtEventArgs param = new FdtEventArgs(systemTag);
                this.nwTopology.FireEvent("OnlineDeviceItemListChanging", this.nwTopology.DtmCollection[systemTag], param);
            }
        }

        void IDtmSingleDeviceDataAccessEvents.OnItemListResponse(string invokeId, string response)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmSingleDeviceDataAccessEvents.OnItemListResponse is called.");

            // An empty id is rejected the same way as null, both with ArgumentNullException.
            if (string.IsNullOrEmpty(invokeId))
            {
                throw new ArgumentNullException("invokeId");
            }

            string invId = invokeId.ToLowerInvariant();
            DtmProxy currentDtm = null;
            foreach (DtmProxy dtm in this.nwTopology.DtmCollection.Values)
            {
                // Only the first DTM whose pending list id equals the lowercased invokeId stores
                // the response. If none matches, no event is raised.
                if (dtm.ActiveOnlineList != null && dtm.ActiveOnlineList == invId)
                {
                    dtm.StoreOnlineParamsList(response);
                    currentDtm = dtm;
                    break;
                }
            }
            if (currentDtm != null)
            {
                FdtEventArgs param = new FdtEventArgs(currentDtm.SystemTag);
                this.nwTopology.FireEvent("OnlineDeviceItemListChanged", currentDtm, param);
            }
        }

        void IDtmSingleDeviceDataAccessEvents.OnReadResponse(string invokeId, string response)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmSingleDeviceDataAccessEvents.OnReadResponse is called.");

            if (string.IsNullOrEmpty(invokeId))
            {
                throw new ArgumentNullException("invokeId");
            }

            string invId = invokeId.ToLowerInvariant();
            DtmProxy currentDtm = null;
            // This starts as an empty dictionary, so the event below still fires with empty
            // parameters and a null sender when no DTM's pending access matches the id.
            IDictionary<string, Fdt_Variant> var = new Dictionary<string, Fdt_Variant>();
            foreach (DtmProxy dtm in this.nwTopology.DtmCollection.Values)
            {
                // The first DTM whose pending online access carries this lowercased invokeId
                // parses the read response into name-value pairs.
                if (dtm.ActiveOnlineAccess != null && dtm.ActiveOnlineAccess.invokeId == invId)
                {
                    var = dtm.StoreReadResponse(invId, response);
                    currentDtm = dtm;
                    break;
                }
            }
            // These arguments are built from the invokeId rather than a systemTag, so handlers
            // correlate the read by id. The sender identifies the DTM, or is null.
            FdtEventArgs param = new FdtEventArgs(invId);
            param.OnlineParameters = var;
            this.nwTopology.FireEvent("OnlineReadResponsed", currentDtm, param);
        }

        void IDtmSingleDeviceDataAccessEvents.OnWriteResponse(string invokeId, string response)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmSingleDeviceDataAccessEvents.OnWriteResponse is called.");

            if (string.IsNullOrEmpty(invokeId))
            {
                throw new ArgumentNullException("invokeId");
            }

            string invId = invokeId.ToLowerInvariant();
            DtmProxy currentDtm = null;
            IDictionary<string, Fdt_Variant> var = new Dictionary<string, Fdt_Variant>();
            foreach (DtmProxy dtm in this.nwTopology.DtmCollection.Values)
            {
                // Matching works as in OnReadResponse: the first DTM whose pending online access
                // has this id parses the write response.
                if (dtm.ActiveOnlineAccess != null && dtm.ActiveOnlineAccess.invokeId == invId)
                {
                    var = dtm.StoreWriteResponse(invId, response);
                    currentDtm = dtm;
                    break;
                }
            }
            // As with reads, the event is raised even when nothing matched, with a null sender and
            // an empty parameter dictionary.
            FdtEventArgs param = new FdtEventArgs(invId);
            param.OnlineParameters = var;
            this.nwTopology.FireEvent("OnlineWriteResponsed", currentDtm, param);
        }

        void IDtmSingleInstanceDataAccessEvents.OnInstanceItemListChanged(string systemTag)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IDtmSingleInstanceDataAccessEvents.OnInstanceItemListChanged is called.");

            // Unknown tags are ignored. For a known DTM, the offline list is refreshed and
            // OfflineDeviceItemListChanged is raised at once, with no separate response callback.
            if (this.nwTopology.DtmCollection.Keys.Contains(systemTag))
            {
                this.nwTopology.DtmCollection[systemTag].GetOfflineParamsList();
                FdtEventArgs param = new FdtEventArgs(systemTag);
                this.nwTopology.FireEvent("OfflineDeviceItemListChanged", this.nwTopology.DtmCollection[systemTag], param);
            }
        }

        bool IFdtActiveX.CloseActiveXControlRequest(string invokeId)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtActiveX.CloseActiveXControlRequest is called.");

            // Every DTM that holds the id among its DTM-level ActiveX controls releases it;
            // channel controls are not searched. True is returned even if no DTM held the id.
            string invId = invokeId.ToLowerInvariant();
            foreach (DtmProxy dtm in this.nwTopology.DtmCollection.Values)
            {
                if (dtm.ActiveAxControl.ContainsKey(invId))
                {
                    dtm.ReleaseActiveXControl(invId);
                }
            }
            return true;
        }

        bool IFdtActiveX.OpenActiveXControlRequest(string systemTag, string functionCall)
        {
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 1, "IFdtActiveX.OpenActiveXControlRequest is called.");

            // A control is opened only when the browse callback's target is a Form. Otherwise
            // false tells the DTM that the request was refused.
            if (this.nwTopology.BrowseControlCallback.Target is Form)
            {
                FdtEventArgs param = new FdtEventArgs(systemTag);
                param.Message = functionCall;
                // OpenControlRequestX runs on a new thread with the arguments, and true is
                // returned without waiting for it. A new Thread is a foreground thread by default,
                // so a running request keeps the process alive.
                System.Threading.Thread th = new Thread(new ParameterizedThreadStart(this.nwTopology.OpenControlRequestX));
                th.Start(param);
                return true;
            }
            return false;
        }
    }
}
