/*
 * Polls a device manager on a timer for online parameter values per system tag, keeping the latest
 * values and a bounded history of measurement records. StartObserving clears state and starts a
 * thread-pool timer. Each tick, GettingParameterTimer sends a read, tagged with a fresh GUID
 * invoke ID, for every tag that has no outstanding request, and records it in requesting and
 * passedTime. OnlineResponsed matches the reply by that ID, replaces the tag's LastValues entry,
 * appends a record, clears the request and may raise DataChanged. Each tick also compares record
 * spacing with the period to set ObservingStatus, then raises TimeUpped. Parameter item metadata
 * is built from the DTM item list schema and cached per tag until an item-list change marks it
 * dirty.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;

using Draviria.DeviceContainer;
using Draviria.DeviceSchema;
using Draviria.Integration.Properties;

namespace Draviria.Integration
{
	/// <summary>
	/// 通信監視クラス(IProcessObserver)の実装クラス。
	/// </summary>
	public class ProcessObserver : IProcessObserver
	{
		/// <summary>
		/// 更新イベント発火ハンドラ
		/// </summary>
		public event EventHandler<EventArgs> DataChanged;

		/// <summary>
		/// タイムアップイベント発火ハンドラ
		/// </summary>
		public event EventHandler<EventArgs> TimeUpped;


		#region private member
		//デバイスマネージャー
		IDeviceManager iFdt = null;

		//リクエストした参照可能なDeviceContainer内のシステムタグとそのパラメータリスト。
		IDictionary<string, ICollection<string>> reqItems;

		//通信周期ms
		private int period;

		//通知開始時刻
		private System.DateTime startTime;

		//監視状態
		private string observingStatus;

		//モニタ中にイベントを表示するコントロール
		private Control invokeControl;

		//前回警告メッセージを設定した時刻
		private System.DateTime warningMessageTime;

		//デバイスコンテナから返却されたコールバックのIDとリクエストしたDtmのシステムタグ、その経過時間。内部用。
		private IDictionary<string, string> requesting = new Dictionary<string, string>();

		//リクエストしたDtmのシステムタグとその経過周期数。内部用。
		private IDictionary<string, uint> passedTime = new Dictionary<string, uint>();

		//デバイスコンテナから返却された参照可能なDeviceContainer内のシステムタグとそのパラメータの最新値リスト。内部用。
		private IDictionary<string, IDictionary<string, object>> lastValues = new Dictionary<string, IDictionary<string, object>>();

		//デバイスコンテナから返却された参照可能なDeviceContainer内のシステムタグとその計測レコード。
		private IDictionary<string, IList<IMeasurementRecord>> records = new Dictionary<string, IList<IMeasurementRecord>>();

		//周期タイマー
		private System.Threading.Timer timer = null;

		//計測中フラグ
		private bool observing;

		/// <summary>
		/// Starts signalled so the first tick can run. WaitOne(0) in GettingParameterTimer lets a
		/// tick skip its work while the previous tick still holds the gate, and the finally there
		/// sets it again.
		/// </summary>
		private AutoResetEvent autoEvent = new AutoResetEvent(true);

		#region private delegate
		/// <summary>
		/// 通信周期ごとに呼ぶデリゲートの定義
		/// </summary>
		/// <param name="invokeId">リクエストを識別するID</param>
		/// <param name="args">デバイス情報の引数。argsのtype=ITupleは未サポート</param>
		/// <returns>成功であればTrue</returns>
		private delegate bool GetParamsDelegate(string invokeId, ICollection<string> args);
		#endregion
		#endregion

		#region パラメータ情報
		// パラメータ情報はこちらに保持します。
		private IDictionary<string, bool> paramItemsDirty = new Dictionary<string, bool>();	// パラメータ情報要求フラグ
		/// <summary>
		/// Per-tag cache filled by GetItemList. An entry may be null when the tag's item list is
		/// not in the expected schema form. paramItemsDirty decides when the cache is rebuilt: a
		/// missing key or true means rebuild.
		/// </summary>
		private IDictionary<string, IDictionary<string, IParameterItemInfo>> paramItemsData = new Dictionary<string, IDictionary<string, IParameterItemInfo>>();		// パラメータ情報
		#endregion


		#region private method
		#region IProcessObserver public method
		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="fdtcontainer">Deviceコンテナのインスタンス</param>
		/// <param name="invoke">モニタ中にイベントを表示するコントロール</param>
		public ProcessObserver(IDeviceManager fdtcontainer, Control invoke)
		{
			this.iFdt = fdtcontainer;
			// Subscribed in the constructor, so item-list changes mark tags dirty even before
			// observing starts. Read responses are only used when their invoke ID is in
			// requesting.
			this.iFdt.OnlineDeviceItemListChanged += new EventHandler<FdtEventArgs>(OnlineItemListChanged);
			this.iFdt.OnlineReadResponsed += new EventHandler<FdtEventArgs>(OnlineResponsed);
			this.invokeControl = invoke;
		}

		/// <summary>
		/// iFdtの解除
		/// </summary>
		public virtual void Release()
		{
			this.invokeControl = null;
			// The null check lets Release be called more than once. Afterwards GetItemList returns
			// null and timer ticks return early.
			if (this.iFdt != null) {
				this.iFdt.OnlineReadResponsed -= OnlineResponsed;
				this.iFdt.OnlineDeviceItemListChanged -= OnlineItemListChanged;
				this.iFdt = null;
			}
		}

		/// <summary>
		/// 参照可能なDeviceContainer内のシステムタグと、それに対応するパラメータの最新値リストを返します。
		/// </summary>
		/// <value>参照可能なDeviceContainer内のシステムタグ, パラメータ名とその値</value>
		public virtual IDictionary<string, IDictionary<string, object>> LastValues
		{
			get
			{
				IDictionary<string, IDictionary<string, object>> lastValuesCopy = null;
				lock (this.lastValues) {
					// Only the outer dictionary is copied, and the inner dictionaries are shared.
					// OnlineResponsed swaps in a whole new inner dictionary rather than editing
					// one, so a snapshot's contents do not change under the caller.
					lastValuesCopy = new Dictionary<string, IDictionary<string, object>>(this.lastValues);
				}
				return lastValuesCopy;
			}
		}

		/// <summary>
		/// 参照可能なDeviceContainer内のシステムタグと、計測レコードリストのコピーを返します。
		/// </summary>
		/// <value>参照可能なDeviceContainer内のシステムタグ, 計測レコードリスト</value>
		public virtual IDictionary<string, IList<IMeasurementRecord>> Records
		{
			get
			{
				IDictionary<string, IList<IMeasurementRecord>> recordsCopy = new Dictionary<string, IList<IMeasurementRecord>>();

				lock (this.records) {
					foreach (string id in this.records.Keys) {
						// Each list is copied so the caller can iterate while OnlineResponsed
						// appends or trims. The record objects themselves are shared.
						IList<IMeasurementRecord> listCopy = new List < IMeasurementRecord>(this.records[id]);
						recordsCopy.Add(id, listCopy);
					}
				}

				return recordsCopy;
			}
		}

		/// <summary>
		/// 監視状態を返します。
		/// </summary>
		/// <value>監視状態</value>
		public virtual string ObservingStatus
		{
			get
			{
				return this.observingStatus;
			}
		}

		/// <summary>
		/// 一つのシステムタグに紐付けられた利用可能なパラメータの項目を返します。
		/// </summary>
		/// <param name="systemTag">対象となるシステムタグ。</param>
		/// <returns>パラメータ名とその項目</returns>
		public virtual IDictionary<string, IParameterItemInfo> GetItemList(string systemTag)
		{
			IDictionary<string, IParameterItemInfo> retValue = null;
			if (this.iFdt == null) {
				return retValue;	// 開放されている
			}
			IDeviceTool iDtm = this.iFdt.GetDtmInstance(systemTag);

			// 再取得が必要な状態か
			if (!this.paramItemsDirty.ContainsKey(systemTag) || this.paramItemsDirty[systemTag]) {
				IDictionary<string, IParameterItemInfo> items = null;
				// Only an item list whose group is DTMItemListSchemaDtmItemInfoList is read.
				// Otherwise items stays null, and that null is cached until the next item-list
				// change event.
				if (iDtm.OnlineItemList.Items != null && iDtm.OnlineItemList.Items.groupInFDT is Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList) {
					items = new Dictionary<string, IParameterItemInfo>();
					Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList itemInfo = (Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList)iDtm.OnlineItemList.Items.groupInFDT;
					// MakeItemList must add every item first, because references resolved in
					// RemakeRefereceId can point at items in any group, including later ones.
					MakeItemList(itemInfo.DtmItemInfo, itemInfo.DtmItemInfoGroup, items);
					RemakeRefereceId(itemInfo.DtmItemInfo, itemInfo.DtmItemInfoGroup, items);
				}

				if (this.paramItemsData.ContainsKey(systemTag)) {
					this.paramItemsData[systemTag] = items;
				}
				else {
					this.paramItemsData.Add(systemTag, items);
				}

				if (this.paramItemsDirty.ContainsKey(systemTag)) {
					this.paramItemsDirty[systemTag] = false;
				}
				else {
					this.paramItemsDirty.Add(systemTag, false);
				}
			}

			if (this.paramItemsData.ContainsKey(systemTag)) {
				retValue = this.paramItemsData[systemTag];
			}

			return retValue;
		}

        /// <summary>
		/// 一つのシステムタグに紐付けられた利用可能な特定のグループ内パラメータの項目を返します。
		/// </summary>
		/// <param name="systemTag">対象となるシステムタグ。</param>
        /// <param name="groupname">参照グループ名(null の場合全アイテム）</param>
		/// <returns>パラメータ名とその項目</returns>
		public virtual IDictionary<string, IParameterItemInfo> GetItemListInGroup(string systemTag,string groupname)
		{
            // Unlike GetItemList, this is not cached: a fresh dictionary is built on every call.
            IDeviceTool iDtm = this.iFdt.GetDtmInstance(systemTag);

            IDictionary<string, IParameterItemInfo> items = null;
            if (iDtm.OnlineItemList.Items != null && iDtm.OnlineItemList.Items.groupInFDT is Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList) {
                items = new Dictionary<string, IParameterItemInfo>();
                Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList itemInfo = (Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList)iDtm.OnlineItemList.Items.groupInFDT;
                // With null, only top-level items are taken. The empty group array stops the
                // recursion from entering any group.
                if (groupname == null)
                {
                    MakeItemList(itemInfo.DtmItemInfo, new DTMItemListSchemaDtmItemInfoGroup[0], items);
                    RemakeRefereceId(itemInfo.DtmItemInfo, new DTMItemListSchemaDtmItemInfoGroup[0], items);
                }
                else
                {
                    // Only the direct items of a matching group are taken, not its nested groups.
                    // If two groups share the name, both go into one dictionary, so their item ids
                    // must differ, because Dictionary.Add throws on a duplicate key.
                    foreach (Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoGroup grp in itemInfo.DtmItemInfoGroup)
                    {
                        if (grp.name == groupname)
                        {
                            MakeItemList(grp.DtmItemInfo, new DTMItemListSchemaDtmItemInfoGroup[0], items);
                            RemakeRefereceId(grp.DtmItemInfo, new DTMItemListSchemaDtmItemInfoGroup[0], items);
                        }
                    }
                }
            }
			// Returns null when the item list is not in schema form, and an empty dictionary when
			// no group name matched.
			return items;
		}
      
		/// <summary>
		///  一つのシステムタグに紐付けられた利用可能なグループの一覧を返します。
		/// </summary>
		/// <param name="systemTag">対象となるシステムタグ。</param>
		/// <returns>グループ名一覧</returns>
		public virtual IList<string> GetGroupList(string systemTag)
		{
			IDeviceTool iDtm = this.iFdt.GetDtmInstance(systemTag);

			IList<string> ret = null;
			// Only top-level group names are listed; nested groups are not walked.
			if (iDtm.OnlineItemList.Items != null && iDtm.OnlineItemList.Items.groupInFDT is Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList) {
				ret = new List<string>();
				Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList itemInfo = (Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList)iDtm.OnlineItemList.Items.groupInFDT;

				foreach (Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoGroup group in itemInfo.DtmItemInfoGroup) {
					ret.Add(group.name);
				}
			}
			return ret;
		}

		/// <summary>
		/// 計測を開始します。計測データは参照可能となります。
		/// </summary>
		/// <remarks>
		/// <list type="number">
		/// <item><description>計測開始時は<see cref="Records"/>及び<see cref="LastValues"/>をクリアします。</description></item>
		/// <item><description>計測中に本インターフェースを呼んだ場合は何もせずtrueを返します。</description></item>
		/// </list>
		/// </remarks>
		/// <param name="req">デバイスから読み出すパラメータ一覧</param>
		/// <param name="periodms">通信周期(ms)</param>
		public virtual bool StartObserving(IDictionary<string, ICollection<string>> req, int periodms)
		{
			// While observing, the new req and periodms are ignored and true is returned.
			if (this.observing) {
				return true;
			}
			this.reqItems = req;
			this.period = periodms;
			//通信周期の最低値は10ms
			if (this.period < 10) {
				this.period = 10;
			}
			startTime = System.DateTime.Now;
			warningMessageTime = startTime;

			// Clearing requesting drops pending invoke IDs, so late responses from an earlier run
			// no longer match in OnlineResponsed.
			lock (this.requesting) {
				this.requesting.Clear();
				this.passedTime.Clear();
			}
			lock (this.lastValues) {
				this.lastValues.Clear();
			}
			lock (this.records) {
				this.records.Clear();
				foreach (string id in this.reqItems.Keys) {
					// If the observer was released mid-loop, this returns false, with records
					// possibly half filled.
					if (this.iFdt == null) {
						return this.observing;
					}
					IDeviceTool iDtm = this.iFdt.GetDtmInstance(id);
					// Only tags with a schema-form item list get a record list. The timer still
					// polls every key of reqItems, and tags without a list get LastValues entries
					// but no records.
					if (iDtm.OnlineItemList.Items != null && iDtm.OnlineItemList.Items.groupInFDT is Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList) {
						IList<IMeasurementRecord> list = new List<IMeasurementRecord>();
						this.records.Add(id, list);
					}
				}
			}
			// With no usable tag, no timer is started and false is returned.
			if (this.records.Count != 0) {
				TimerCallback cb = new TimerCallback(GettingParameterTimer);
				// The callback is static, so the instance is passed as the timer state. A due time
				// of 0 makes the first tick fire at once on a thread-pool thread.
				this.timer = new System.Threading.Timer(cb, this, 0, periodms);
				this.observing = true;
			}
			return this.observing;
		}


		/// <summary>
		/// 計測を停止します。
		/// </summary>
		/// <remarks>
		/// 停止した計測データも参照可能です。
		/// </remarks>
		public virtual void StopObseving()
		{
			this.timer.Dispose();
			this.observing = false;

			lock (this.requesting) {
				// Each outstanding request is aborted on the DTM of its tag. Clearing afterwards
				// means any late response no longer matches and is dropped.
				foreach (string invokeId in this.requesting.Keys) {
					string systemTag = this.requesting[invokeId];
					IDeviceTool iDtm = this.iFdt.GetDtmInstance(systemTag);
					iDtm.AbortOnlineParams(invokeId);
				}
				this.requesting.Clear();
				this.passedTime.Clear();
			}
		}

		#endregion

		#region イベント関係
		private void OnlineItemListChanged(object sendor, FdtEventArgs e)
		{
			// Here e.Id is a system tag, while in OnlineResponsed it is an invoke ID. The tag is
			// marked dirty even if GetItemList never built it, so the next GetItemList call
			// rebuilds it.
			string systemTag = e.Id;
			if (this.paramItemsDirty.ContainsKey(systemTag)) {
				this.paramItemsDirty[systemTag] = true;
			}
			else {
				this.paramItemsDirty.Add(systemTag, true);
			}
		}

		/// <summary>
		/// OnlineReadResponsedイベント
		/// </summary>
		/// <param name="sendor">送信元</param>
		/// <param name="e">イベント引数</param>
		private void OnlineResponsed(object sendor, FdtEventArgs e)
		{
			bool changed = false;

			lock (this.requesting) {
				// Only responses whose invoke ID is pending and whose sender is a DtmProxy are
				// used; the proxy's SystemTag names the device. Stale, aborted or foreign
				// responses fall through.
				if (this.requesting.ContainsKey(e.Id) && sendor is DtmProxy) {
					try {
						DtmProxy channel = (DtmProxy)sendor;
						string systemTag = channel.SystemTag;
						// Built fresh for each response and swapped in whole, so LastValues holds
						// only the parameters of the latest reply for a tag.
						IDictionary<string, object> newValues = new Dictionary<string, object>();//要求毎に追加を行なって行ったのをlastValuesを更新する
						IDictionary<string, object> newNumberValues = new Dictionary<string, object>();

						foreach (string param in e.OnlineParameters.Keys) {
							object value = e.OnlineParameters[param].ToValue();
							// Two forms are kept: ToValue feeds LastValues, and the number form
							// feeds the measurement records.
							object numValue = e.OnlineParameters[param].ToNumberValueAsPossible();
							newValues.Add(param, value);
							newNumberValues.Add(param, numValue);
							// Change is only checked for a parameter that already had a value for
							// this tag. The first response for a tag after StartObserving
							// therefore never raises DataChanged by itself.
							if (this.lastValues.ContainsKey(systemTag)
								&& this.lastValues[systemTag].ContainsKey(param)) {
								if (value != this.lastValues[systemTag][param]) {
									changed = true;
								}
							}
						}

						lock (this.lastValues) {
							if (this.lastValues.ContainsKey(systemTag)) {
								this.lastValues.Remove(systemTag);
							}
							this.lastValues.Add(systemTag, newValues);
						}

						// 計測値
						lock (this.records) {
							IMeasurementRecord record = new MeasurementRecord(System.DateTime.Now, newNumberValues);
							if (this.records.ContainsKey(systemTag)) {
								// The list is capped at 2000 records. At 2000, index 0 is removed
								// before the add, so the count goes 2000, then 1999, then 2000
								// again. At a 100 ms period that is about 200 seconds of history.
								if (this.records[systemTag].Count >= 2000) {
									this.records[systemTag].RemoveAt(0);
								}
								this.records[systemTag].Add(record);
							}
						}

					}
					finally {
						// Runs even if value conversion throws, so the next tick can send a new
						// request for the tag. passedTime is keyed by system tag, so it is removed
						// using the requesting entry before that entry goes.
						this.passedTime.Remove(this.requesting[e.Id]);
						this.requesting.Remove(e.Id);
					}
				}
			}

			// Raised after the requesting lock is released, on whatever thread delivered the
			// response.
			if (changed && this.DataChanged != null) {
				this.DataChanged(this, new EventArgs());
			}
		}


		#endregion

		/// <summary>
		/// デバイスに接続されているパラメータの情報をDictionaryに書き込む。さらにGroup属性の順守を実装
		/// </summary>
		/// <param name="someInfo">パラメータ情報の配列</param>
		/// <param name="someGroup">Group属性の集合体</param>
		/// <param name="outItems">パラメータ情報が書き込まれるDictionary</param>
		private void MakeItemList(DTMItemListSchemaDtmItemInfo[] someInfo, DTMItemListSchemaDtmItemInfoGroup[] someGroup, IDictionary<string, IParameterItemInfo> outItems)
		{
			// Each info becomes a ParameterItemInfo keyed by id; a duplicate id makes Add throw.
			// Groups are recursed into afterwards, so the result is one flat dictionary over all
			// levels.
			foreach (DTMItemListSchemaDtmItemInfo info in someInfo) {
				ParameterItemInfo item = new ParameterItemInfo();
				item.name = info.name;
				item.id = info.id;
				item.label = info.label;
				item.descriptor = info.descriptor;
				item.dataType = info.dataType;
				item.itemKind = new List<string>();
				foreach (DTMItemListSchemaItemKind kind in info.ItemKind) {
					item.itemKind.Add(kind.itemKind);
				}
				item.itemType = info.itemType;
				item.readAccess = info.readAccess;
				item.writeAccess = info.writeAccess;
				if (info.UnitDescription != null) {
					// If several enumerator entries appear, the last one sets the unit name. Unit
					// references are left for RemakeRefereceId.
					foreach (object objUnit in (object[])info.UnitDescription.GroupInUnitDescription) {
						if (objUnit is Fdt_EnumeratorEntry) {
							item.unitName = ((Fdt_EnumeratorEntry)objUnit).name;
						}
					}
				}
				item.enumerationValues = new List<Fdt_EnumeratorEntry>();
				// GroupInDtmItemInfo holds a single object, so an item gets either enumeration
				// values here or ranges below, never both.
				if (info.GroupInDtmItemInfo is DTMItemListSchemaValueDescription) {
					DTMItemListSchemaValueDescription valueDesc = (DTMItemListSchemaValueDescription)info.GroupInDtmItemInfo;
					foreach (DTMItemListSchemaPossibleEnumerations enu in valueDesc.PossibleEnumerations) {
						if (enu.GroupInPossibleEnumerations is Fdt_EnumeratorEntries) {
							Fdt_EnumeratorEntries entries = (Fdt_EnumeratorEntries)enu.GroupInPossibleEnumerations;
							foreach (Fdt_EnumeratorEntry entry in entries.EnumeratorEntry) {
								item.enumerationValues.Add(entry);
							}
						}

					}
				}
				if (info.GroupInDtmItemInfo is DTMItemListSchemaRangeDescriptions) {
					DTMItemListSchemaRangeDescriptions rangeDesc = (DTMItemListSchemaRangeDescriptions)info.GroupInDtmItemInfo;
					// A bound may end up a double, a string or a time value, depending on the
					// entry type. Numbers are converted from decimal, and entries whose specified
					// flag is false are skipped. A later description overwrites an earlier one.
					foreach (DTMItemListSchemaRangeDescription desc in rangeDesc.RangeDescription) {
						if (desc.LowerRangeDescription != null) {
							foreach (object lower in (object[])desc.LowerRangeDescription.GroupInLowerRangeDescription) {
								if (lower is Fdt_NumberData && ((Fdt_NumberData)lower).numberSpecified) {
									item.lowerRange = decimal.ToDouble(((Fdt_NumberData)lower).number);
								}
								if (lower is Fdt_StringData) {
									item.lowerRange = ((Fdt_StringData)lower).fdt_string;
								}
								if (lower is Fdt_TimeData && ((Fdt_TimeData)lower).timeSpecified) {
									item.lowerRange = ((Fdt_TimeData)lower).time;
								}
							}
						}
						if (desc.UpperRangeDescription != null) {
							foreach (object upper in (object[])desc.UpperRangeDescription.GroupInUpperRangeDescription) {
								if (upper is Fdt_NumberData && ((Fdt_NumberData)upper).numberSpecified) {
									item.upperRange = decimal.ToDouble(((Fdt_NumberData)upper).number);
								}
								if (upper is Fdt_StringData) {
									item.upperRange = ((Fdt_StringData)upper).fdt_string;
								}
								if (upper is Fdt_TimeData && ((Fdt_TimeData)upper).timeSpecified) {
									item.upperRange = ((Fdt_TimeData)upper).time;
								}
							}
						}
					}
				}
				outItems.Add(item.id, item);
			}

			foreach (DTMItemListSchemaDtmItemInfoGroup group in someGroup) {
				this.MakeItemList(group.DtmItemInfo, group.DtmItemInfoGroup, outItems);
			}
		}

		/// <summary>
		/// 参照(ItemReference)で指定された単位名・レンジを、参照先パラメータの値で補完する。
		/// </summary>
		/// <param name="someInfo">パラメータ情報の配列</param>
		/// <param name="someGroup">Group属性の集合体</param>
		/// <param name="outItems">作成済みのすべてのパラメータ情報</param>
		private void RemakeRefereceId(DTMItemListSchemaDtmItemInfo[] someInfo, DTMItemListSchemaDtmItemInfoGroup[] someGroup, IDictionary<string, IParameterItemInfo> outItems)
		{
			foreach (DTMItemListSchemaDtmItemInfo parameter in someInfo) {
				// The key exists when both passes walk the same arrays, since MakeItemList added
				// every id they contain.
				IParameterItemInfo item = outItems[parameter.id];
				if (item != null) {
					if (parameter.UnitDescription != null) {
						foreach (object unit in (object[])parameter.UnitDescription.GroupInUnitDescription) {
							if (unit is DTMItemListSchemaItemReference) {
								// The referenced item's unit is copied as it stands at this
								// moment. If A refers to B and B itself refers to C, A gets C's
								// unit only if B was handled before A. A missing idref throws
								// KeyNotFoundException.
								item.UnitName = outItems[((DTMItemListSchemaItemReference)unit).idref].UnitName;
							}
						}
					}
					if (parameter.GroupInDtmItemInfo is DTMItemListSchemaRangeDescriptions) {
						DTMItemListSchemaRangeDescriptions rangeDesc = (DTMItemListSchemaRangeDescriptions)parameter.GroupInDtmItemInfo;
						foreach (DTMItemListSchemaRangeDescription desc in rangeDesc.RangeDescription) {
							if (desc.LowerRangeDescription != null) {
								foreach (object lower in (object[])desc.LowerRangeDescription.GroupInLowerRangeDescription) {
									if (lower is DTMItemListSchemaItemReference) {
										item.LowerRange = outItems[((DTMItemListSchemaItemReference)lower).idref].LowerRange;
									}
								}
							}
							if (desc.UpperRangeDescription != null) {
								foreach (object upper in (object[])desc.UpperRangeDescription.GroupInUpperRangeDescription) {
									if (upper is DTMItemListSchemaItemReference) {
										item.UpperRange = outItems[((DTMItemListSchemaItemReference)upper).idref].UpperRange;
									}
								}
							}
						}
					}
				}
			}
			foreach (Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoGroup group in someGroup) {
				this.RemakeRefereceId(group.DtmItemInfo, group.DtmItemInfoGroup, outItems);
			}
		}

		/// <summary>
		/// <see cref="StartObserving"/>で指定した周期で、接続したデバイスにDTMコントローラ経由で利用可能なパラメータの取得依頼をします。
		/// </summary>
		/// <param name="args">
		/// ProcessObserverのインスタンス
		/// </param>
		private static void GettingParameterTimer(object args)
		{
			ProcessObserver ob = (ProcessObserver)args;

			//前回のメソッド呼び出しから周期時間が経過したカウント
			lock (ob.requesting) {
				// Counts, for each tag with an outstanding request, the ticks since it was sent,
				// including ticks that then skip the work below.
				foreach (string systemTag in ob.requesting.Values) {
					ob.passedTime[systemTag]++;
				}
			}

			if (!ob.autoEvent.WaitOne(0, false)) {
				return;
			}
			try {
				if (ob.iFdt == null) {
					return;
				}

				// Iterates every requested tag, not only those that got a record list in
				// StartObserving.
				foreach (string systemTag in ob.reqItems.Keys) {
					IDeviceTool iDtm = ob.iFdt.GetDtmInstance(systemTag);

					bool requesting = false;
					lock (ob.requesting) {
						string[] keys = new string[ob.requesting.Count];
						// Keys are copied first because entries are removed inside the loop, which
						// would break a live enumerator.
						ob.requesting.Keys.CopyTo(keys, 0);

						foreach (string validkey in keys) {
							if (ob.requesting[validkey] == systemTag) {
								// サービスが途切れた
								if (!iDtm.OnlineStatus) {
									ob.passedTime.Remove(systemTag);
									ob.requesting.Remove(validkey);
								}

								// True if a request for this tag is still pending after any
								// removal.
								requesting = ob.requesting.Values.Contains(systemTag);
							}
						}
					}

					//取得要求していないDtmに対し取得要求をする
					if (!requesting) {
						string invokeId = System.Guid.NewGuid().ToString();
						lock (ob.requesting) {
							// Registered before GetOnlineParams is called, because the reply can
							// arrive on another thread before that call returns.
							ob.requesting.Add(invokeId, systemTag);
							ob.passedTime.Add(systemTag, 0);
						}

						try {
							bool retValue = false;
							retValue = iDtm.GetOnlineParams(invokeId, ob.reqItems[systemTag]);
							if (!retValue) {
								// A false return is turned into an exception, so both failure
								// paths share the cleanup below and the next tick retries.
								throw new OperationCanceledException();
							}
						}
						catch (Exception) {
							lock (ob.requesting) {
								if (ob.requesting.ContainsKey(invokeId)) {
									ob.passedTime.Remove(systemTag);
									ob.requesting.Remove(invokeId);
								}
							}
						}
					}
				}

				//計測速度平準化
				var records = ob.Records;
				double perIntervalTimeAverage = 0;
				int count = 0;
				bool moreThen10 = false;
				foreach (string systemTag in records.Keys) {
					if (records[systemTag].Count >= 2) {
						count++;
						if (records[systemTag].Count > 10) {
							moreThen10 = true;
						}
						// Takes the last up to 11 records, which gives 10 intervals. With 25
						// records, intStart is 14, intEnd is 24 and diffCount is 10, so a 1500 ms
						// span gives 150 ms per interval. With 3 records, intStart clamps to 0 and
						// diffCount is 2.
						int intStart = records[systemTag].Count - 11;
						int intEnd = records[systemTag].Count - 1;
						if (intStart < 0) {
							intStart = 0;
						}
						int diffCount = intEnd - intStart;
						TimeSpan diff = records[systemTag][intEnd].TimeStamp.Subtract(records[systemTag][intStart].TimeStamp);
						perIntervalTimeAverage += diff.TotalMilliseconds / diffCount;
					}
				}
				// The rate is judged only once some tag has more than 10 records. The average
				// covers every tag with at least 2 records.
				if (moreThen10) {
					double averagePerIntervalTime = perIntervalTimeAverage / count;
					// This is relative deviation from the period. With period 100, an average of
					// 130 gives 0.3 and triggers the warning, while 115 gives 0.15 and clears the
					// status.
					if (Math.Abs(averagePerIntervalTime - ob.period) / ob.period > 0.2) {
						TimeSpan diff2 = System.DateTime.Now.Subtract(ob.warningMessageTime);
						// A warning is written only when no status is showing and more than 5000
						// ms have passed since the last warning or since start. It stays until a
						// tick finds the rate within 20%.
						if (string.IsNullOrEmpty(ob.observingStatus) && diff2.TotalMilliseconds > 5000) {
							ob.warningMessageTime = System.DateTime.Now;
							ob.observingStatus = System.DateTime.Now.ToShortTimeString() + " " + Messages.MonitorDataUpdateTooLate + averagePerIntervalTime.ToString();
						}
					}
					else {
						ob.observingStatus = null;
					}
				}

				//タイムアップ用イベント
				if (ob.TimeUpped != null) {
					// Raised on every tick that passes the gate, on the timer's thread-pool
					// thread.
					ob.TimeUpped(ob, new EventArgs());
				}
			}
			finally {
				// Reopens the gate so the next tick can do its work, even if this one returned
				// early or threw.
				ob.autoEvent.Set();		// reset
			}
		}
		#endregion
	}
}
