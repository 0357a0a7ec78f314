/*
 * Wraps an IMonitorData record as an IMonitor. Name, description, type, interval, scale partition
 * number and display span read and write the record directly, and PropertyChanged is raised when
 * they are set. A parallel list of item wrappers is built from the record's items in the
 * constructor. AddItem and DeleteAllItems update that list together with the record's item list,
 * so both lists stay aligned only if items change through these methods. Cursor visibility, cursor
 * colors and the Y cursor selection live only in fields of this object, with fixed starting
 * values. The service provider is used only to look up the monitor manager when a new display name
 * is validated.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.ComponentModel;
using Draviria.IntegrationDomain;

namespace Draviria.Integration
{
    /// <summary>
    /// モニター情報
    /// </summary>
    public class Monitor : IMonitor
    {
        /// <summary>
        /// The backing record; every data property passes straight through to it.
        /// </summary>
        private IMonitorData mMonitorData;
        /// <summary>
        /// Wrapper list kept in the same order as mMonitorData.Items.
        /// </summary>
        private List<IMonitorItem> mItems;
        /// <summary>
        /// Consulted only in the DisplayName setter, to look up the monitor manager.
        /// </summary>
        private IServiceProvider mServiceProvider;

        #region プロパティ名

        /// <summary>
        /// デバイス情報の変更分かりをイベントとして公開する。
        /// 周期リストが更新された場合は"Items"プロパティで変更イベントがfireされる。
        /// </summary>
        public event EventHandler<PropertyChangedEventArgs> PropertyChanged;

        #endregion

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="monitorData">モニタ情報</param>
        /// <param name="serviceProvider">サービスプロバイダ</param>
        public Monitor(IMonitorData monitorData, IServiceProvider serviceProvider)
        {
            mMonitorData = monitorData;
            mServiceProvider = serviceProvider;

            mItems = new List<IMonitorItem>();
            // Creates one MonitorItem per existing item record, in the record's order. A null
            // monitorData throws NullReferenceException here.
            foreach (IMonitorItemData itemData in monitorData.Items)
            {
                mItems.Add(new MonitorItem(itemData));
            }

        }

        #region カーソル関係の保持変数

        /// <summary>
        /// X軸カーソル1を表示するかどうか
        /// </summary>
        private bool mCursorDisplayX1 = true;

        /// <summary>
        /// X軸カーソル1の色
        /// </summary>
        private Color mCursorColorX1 = Color.Red;

        /// <summary>
        /// X軸カーソル2を表示するかどうか
        /// </summary>
        private bool mCursorDisplayX2 = true;

        /// <summary>
        /// X軸カーソル2の色
        /// </summary>
        private Color mCursorColorX2 = Color.Blue;

        /// <summary>
        /// 選択されているY軸カーソルの番号
        /// 0:選択なし,1：Y1,2:Y2
        /// </summary>
        private int mCursorSelectY = 0;

        /// <summary>
        /// Y軸カーソル1を表示するかどうか
        /// </summary>
        private bool mCursorDisplayY1 = true;

        /// <summary>
        /// Y軸カーソル1の色
        /// </summary>
        private Color mCursorColorY1 = Color.Green;

        /// <summary>
        /// Y軸カーソル2を表示するかどうか
        /// </summary>
        private bool mCursorDisplayY2 = true;

        /// <summary>
        /// Y軸カーソル2の色
        /// </summary>
        private Color mCursorColorY2 = Color.Black;

        #endregion

        #region IMonitorインターフェイス

        /// <summary>
        /// モニタ名称
        /// </summary>
        [LocalizedDisplayName("MonitorName")]
        public virtual string DisplayName { 
            get
            {
                return this.mMonitorData.DisplayName;
            }
            set
            {
                // Only a different name is validated and stored. Assigning the current name skips
                // the check and raises no event.
                if (this.mMonitorData.DisplayName != value)
                {
                    // The manager is looked up on every name change. If the provider has no such
                    // service, null is passed on to the check.
                    IMonitorManager monitorManager = (IMonitorManager)this.mServiceProvider.GetService(typeof(IMonitorManager));
                    PropertyDescriptorCollection propertyDescriptorCollection = TypeDescriptor.GetProperties(this);
                    // Looks up the descriptor of this property by exact-case name and hands it to
                    // the check together with the value.
                    PropertyDescriptor propertyDescriptor = propertyDescriptorCollection.Find("DisplayName", false);

                    // プロパティチェック
                    PropertyInputCheck.CheckMonitorDisplayName(value, this, monitorManager, propertyDescriptor);

                    // The name is stored only after the check returns, so an exception thrown by
                    // the check leaves the old name in place and raises no event.
                    this.mMonitorData.DisplayName = value;
                    this.OnPropertyChanged("DisplayName");
                }
            }
        }

        /// <summary>
        /// モニター説明
        /// </summary>
        [LocalizedDisplayName("MonitorDescription")]
        public virtual string Description
        {
            get
            {
                return this.mMonitorData.Description;
            }
            set
            {
                // Unlike the neighbouring setters, there is no equality test, so every assignment
                // raises PropertyChanged, even with an unchanged value.
                this.mMonitorData.Description = value;
                this.OnPropertyChanged("Description");
            }
        }

        /// <summary>
        /// モニタタイプ
        /// ファンクションリストから選択してして新規作成でしか利用しない値のため、
        /// 変更されてもイベントは発行しない
        /// </summary>
        [ReadOnly(true)]
        [LocalizedDisplayName("MonitorType")]
        public virtual MonitorTypes MonitorType
        {
            get
            {
                return this.mMonitorData.MonitorType;
            }
            set
            {
                // Despite the ReadOnly attribute, the setter stores and notifies on any real
                // change; assigning the same type does nothing.
                if (this.mMonitorData.MonitorType != value)
                {
                    this.mMonitorData.MonitorType = value;
                    this.OnPropertyChanged("MonitorType");
                }
            }
        }

        /// <summary>
        /// モニタ実行周期
        /// </summary>
        [ReadOnly(true)]
        [LocalizedDisplayName("MonitorInterval")]
        public virtual int Interval
        {
            get
            {
                return this.mMonitorData.Interval;
            }
            set
            {
                // Only a changed interval is written to the record and announced.
                if (this.mMonitorData.Interval != value)
                {
                    this.mMonitorData.Interval = value;
                    this.OnPropertyChanged("Interval");
                }
            }
        }

        /// <summary>
        /// データ分割数
        /// </summary>
        [Browsable(false)]
        public virtual int ScalePartitionNumber
        {
            get
            {
                return this.mMonitorData.ScalePartitionNumber;
            }
            set
            {
                // Same pattern: an unchanged value writes nothing and raises no event.
                if (this.mMonitorData.ScalePartitionNumber != value)
                {
                    this.mMonitorData.ScalePartitionNumber = value;
                    this.OnPropertyChanged("ScalePartitionNumber");
                }
            }
        }

        /// <summary>
        /// 表示時間
        /// </summary>
        [Browsable(false)]
        public virtual int DisplayTimeSpan
        {
            get
            {
                return this.mMonitorData.DisplayTimeSpan;
            }
            set
            {
                // This value is stored and returned as it is, with none of the interval-based
                // default applied in MonitorSettingCommand.
                if (this.mMonitorData.DisplayTimeSpan != value)
                {
                    this.mMonitorData.DisplayTimeSpan = value;
                    this.OnPropertyChanged("DisplayTimeSpan");
                }
            }
        }

        /// <summary>
        /// モニタアイテム
        /// </summary>
        [Browsable(false)]
        public virtual IList<IMonitorItem> Items
        {
            get {
                // Returns a read-only view over the live list. Callers cannot add or remove items,
                // but they do see later changes made by AddItem and DeleteAllItems.
                return this.mItems.AsReadOnly();
            }
        }

        /// <summary>
        /// モニタデータ
        /// </summary>
        [Browsable(false)]
        public virtual object MonitorData
        {
            get
            {
                // Exposed as object, so callers must cast it back to the record type.
                return this.mMonitorData;
            }
        }

        /// <summary>
        /// IMonitorItemを追加する
        /// </summary>
        /// <param name="item"></param>
        public virtual void AddItem(IMonitorItem item)
        {
            // The record is updated first, then the wrapper list, then the event is raised. If
            // item.MonitorItemData is not an IMonitorItemData, the cast throws before either list
            // changes.
            this.mMonitorData.Items.Add((IMonitorItemData)item.MonitorItemData);
            this.mItems.Add(item);
            this.OnPropertyChanged("Items");
        }

        /// <summary>
        /// IMonitorItemをすべて削除する
        /// </summary>
        public virtual void DeleteAllItems()
        {
            // Clears both lists and raises a single Items event, even if they were already empty.
            this.mMonitorData.Items.Clear();
            this.mItems.Clear();
            this.OnPropertyChanged("Items");
        }

        /// <summary>
        /// X軸カーソル1を表示するかどうか
        /// </summary>
        [Browsable(false)]
        public virtual bool CursorDisplayX1
        {
            get
            {
                return this.mCursorDisplayX1;
            }
            set
            {
                // The cursor setters keep state only in this object, not in the record, and raise
                // PropertyChanged on every assignment without comparing values.
                this.mCursorDisplayX1 = value;
                OnPropertyChanged("CursorDisplayX1");
            }
        }

        /// <summary>
        /// X軸カーソル1の色
        /// </summary>
        [Browsable(false)]
        public virtual Color CursorColorX1
        {
            get
            {
                return this.mCursorColorX1;
            }
            set
            {
                this.mCursorColorX1 = value;
                OnPropertyChanged("CursorColorX1");
            }
        }

        /// <summary>
        /// X軸カーソル2を表示するかどうか
        /// </summary>
        [Browsable(false)]
        public virtual bool CursorDisplayX2
        {
            get
            {
                return this.mCursorDisplayX2;
            }
            set
            {
                this.mCursorDisplayX2 = value;
                OnPropertyChanged("CursorDisplayX2");
            }
        }

        /// <summary>
        /// X軸カーソル2の色
        /// </summary>
        [Browsable(false)]
        public virtual Color CursorColorX2
        {
            get
            {
                return this.mCursorColorX2;
            }
            set
            {
                this.mCursorColorX2 = value;
                OnPropertyChanged("CursorColorX2");
            }
        }

        /// <summary>
        /// 選択されているY軸カーソルの番号
        /// 0:選択なし,1：Y1,2:Y2
        /// </summary>
        [Browsable(false)]
        public virtual int CursorSelectY
        {
            get
            {
                return this.mCursorSelectY;
            }
            set
            {
                // Any int is accepted; the documented values 0, 1 and 2 are not enforced.
                this.mCursorSelectY = value;
                OnPropertyChanged("CursorSelectY");
            }
        }

        /// <summary>
        /// Y軸カーソル1を表示するかどうか
        /// </summary>
        [Browsable(false)]
        public virtual bool CursorDisplayY1
        {
            get
            {
                return this.mCursorDisplayY1;
            }
            set
            {
                this.mCursorDisplayY1 = value;
                OnPropertyChanged("CursorDisplayY1");
            }
        }

        /// <summary>
        /// Y軸カーソル1の色
        /// </summary>
        [Browsable(false)]
        public virtual Color CursorColorY1
        {
            get
            {
                return this.mCursorColorY1;
            }
            set
            {
                this.mCursorColorY1 = value;
                OnPropertyChanged("CursorColorY1");
            }
        }

        /// <summary>
        /// Y軸カーソル2を表示するかどうか
        /// </summary>
        [Browsable(false)]
        public virtual bool CursorDisplayY2
        {
            get
            {
                return this.mCursorDisplayY2;
            }
            set
            {
                this.mCursorDisplayY2 = value;
                OnPropertyChanged("CursorDisplayY2");
            }
        }

        /// <summary>
        /// Y軸カーソル2の色
        /// </summary>
        [Browsable(false)]
        public virtual Color CursorColorY2
        {
            get
            {
                return this.mCursorColorY2;
            }
            set
            {
                this.mCursorColorY2 = value;
                OnPropertyChanged("CursorColorY2");
            }
        }
        /// <summary>
        /// プロパティ変更イベントを発生する
        /// </summary>
        /// <param name="propertyName"></param>
        protected void OnPropertyChanged(string propertyName)
        {
            // Copying the delegate to a local first means that if the last handler unsubscribes
            // between the null test and the call, the call does not hit null.
            EventHandler<PropertyChangedEventArgs> handler = PropertyChanged;
            if (handler != null)
            {
                // The sender is this monitor, and the arguments carry only the property name.
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }



        #endregion


    }
}
