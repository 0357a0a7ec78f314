/*
 * Lets the user edit the graph settings of one monitor object. On load, each monitor item's color,
 * minimum, maximum, offset and unit are copied into parallel lists whose indexes match the entries
 * of TargetSelectCmb. The monitor-wide scale partition count, time span and X/Y cursor settings go
 * straight into controls. The upper group shows one item at a time: TargetSelectSet fills it from
 * the lists, and the TextChanged handlers write edits back into the selected item's slot, so edits
 * to several items pile up before saving. The Set button validates everything with CheckValue,
 * then SetValue writes it all into the monitor and closes with OK; the Close button writes
 * nothing.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO.Ports;
using System.Drawing;
using Draviria.Integration;
using Syritia.ObjectStore;
using System.Xml.XPath;
using Syritia.ObjectStoreUI.Controls.ObjectExplorer;
using Syritia.ObjectStoreUI.Controls;
using Syritia.ObjectStoreUI.Control;
using Syritia.UIFramework.Settings;
using Draviria.DeviceContainer;
using Draviria.IntegrationViews.Util;
using Draviria.IntegrationUI.Properties;
using Draviria.DeviceSchema;
using Jigfdt.Fdt100;
using Microsoft.VisualBasic.Devices;

namespace Draviria.IntegrationUI
{
    /// <summary> モニタグラフ設定画面 </summary>
    public partial class MonitorGraphSet : FormAccessingCommonResources
    {
        #region フィールド
        /// <summary> Object Storeアクセスサービス </summary>
        private IObjectStore mObjectStore;
        /// <summary> コンフィグレーションサービス </summary>
        private IConfiguration mConfiguration;
        /// <summary> モニター管理要求処理サービス </summary>
        private IMonitorManager mMonitorManager;
        /// <summary> IServiceProvider </summary>
        private IServiceProvider mServiceProvider;
        /// <summary> トランザクションドメイン </summary>
        private ITransactionDomain mTransactionDomain;
        /// <summary> プロセスオブザーバインターフェース </summary>
        private IProcessObserver mProcessObserver;
        #endregion

        #region 内部データ
        /// <summary> データ </summary>
        private IMonitor mMonitor; //データ
        /// <summary> 対象色 </summary>
        private List<Color> BackColors; //対象色
        /// <summary> 最小表示値 </summary>
        private List<string> MinimumValueStrs; //最小表示値
        /// <summary> 最大表示値 </summary>
        private List<string> MaximumValueStrs; //最大表示値
        /// <summary> 値補正値 </summary>
        private List<string> ValueOffsetStrs; //値補正値
        /// <summary> 単位 </summary>
        private List<string> UnitStrs; //単位
        /// <summary> 目盛分割数 </summary>
        private string ValueScaleNumStr; //目盛分割数
        /// <summary> 時間軸表示領域 </summary>
        private string TimeDispAreaStr; //時間軸表示領域
        //X軸CursorA
        /// <summary> カーソル表示 </summary>
        private bool CursorDisplayX1; //カーソル表示
        /// <summary> カーソル色 </summary>
        private Color CursorColorX1; //カーソル色
        //X軸CursorB
        /// <summary> カーソル表示 </summary>
        private bool CursorDisplayX2; //カーソル表示
        /// <summary> カーソル色 </summary>
        private Color CursorColorX2; //カーソル色
        //Y軸
        /// <summary> データ番号 </summary>
        private int CursorSelectY; //データ
        /// <summary> カーソル表示 </summary>
        private bool CursorDisplayY1; //カーソル表示
        /// <summary> カーソル色 </summary>
        private Color CursorColorY1; //カーソル色
        /// <summary> カーソル表示 </summary>
        private bool CursorDisplayY2; //カーソル表示
        /// <summary> カーソル色 </summary>
        private Color CursorColorY2; //カーソル色
        #endregion

        #region コンストラクタ
        /// <summary>
        /// MonitorGraphSetのコンストラクタ
        /// </summary>
        /// <param name="serviceProvider"> Serviceプロパティで取得できるIServiceProviderインターフェースを参照</param>
        /// <param name="monitor"> データ</param>
        public MonitorGraphSet(IServiceProvider serviceProvider, IMonitor monitor)
            : base(serviceProvider)
        {
            // The monitor is kept here and only read later by the Load handler, which runs when
            // the form is shown, after construction has finished.
            mServiceProvider = serviceProvider;
            mMonitor = monitor;

            InitializeComponent();
        }
        #endregion

        #region プロパティ
        /// <summary>
        /// Object Storeアクセスサービス
        /// </summary>
        protected IObjectStore ObjectStore
        {
            get
            {
                // Resolved lazily and cached once non-null; with no service provider, or when the
                // provider returns null, the getter keeps returning null and retries on the next
                // access.
                if (mObjectStore == null && mServiceProvider != null)
                {
                    mObjectStore = (IObjectStore)mServiceProvider.GetService(typeof(IObjectStore));
                }
                return mObjectStore;
            }
        }
        /// <summary>
        /// コンフィグレーションサービス
        /// </summary>
        protected IConfiguration Configuration
        {
            get
            {
                if (mConfiguration == null && mServiceProvider != null)
                {
                    mConfiguration = (IConfiguration)mServiceProvider.GetService(
                        typeof(IConfiguration));
                }
                return mConfiguration;
            }
        }
        /// <summary>
        /// モニター管理要求処理サービス
        /// </summary>
        protected IMonitorManager MonitorManager
        {
            get
            {
                if (mMonitorManager == null && mServiceProvider != null)
                {
                    mMonitorManager = (IMonitorManager)mServiceProvider.GetService(
                        typeof(IMonitorManager));
                }
                return mMonitorManager;
            }
        }
        /// <summary>
        /// トランザクションドメイン。
        /// </summary>
        public ITransactionDomain TransactionDomain
        {
            get
            {
                // Created at most once from the Object Store service; if that service is not
                // available, null is returned and creation is retried on the next get.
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
        /// <summary>
        /// パラメータを表すIParameterItemInfoオブジェクトを取得
        /// </summary>
        /// <param name="device">デバイス</param>
        /// <param name="parameterID">パラメータID</param>
        /// <returns>パラメータを表すIParameterItemInfoオブジェクト（該当なしの場合はnull）</returns>
        public IParameterItemInfo ParameterGet(IDevice device, string parameterID)
        {
            //パラメータリストを検索
            foreach (IParameterItemInfo param in mProcessObserver.GetItemList(device.SystemTag).Values)
            {
                //パラメータIDが一致するものを返す
                if (param.Id == parameterID)
                {
                    // The first parameter whose Id matches is returned. mProcessObserver is only
                    // assigned in MonitorGraphSet_Load, so this search reads the observer obtained
                    // there.
                    return param;
                }
            }
            //該当なし
            return null;
        }

        #region MonitorGraphSetロード
        /// <summary>
        /// MonitorGraphSetロード
        /// </summary>
        private void MonitorGraphSet_Load(object sender, EventArgs e)
        {
            // Any exception while filling the dialog is traced, shown to the user, and ends the
            // dialog with Cancel before anything could be written back to the monitor.
            try
            {
                //プロセスオブザーバのインスタンス生成
                mProcessObserver = MonitorManager.GetProcessObserver(this);

                //対象色
                BackColors = new List<Color>();
                //表示値
                MinimumValueStrs = new List<string>();
                MaximumValueStrs = new List<string>();
                ValueOffsetStrs = new List<string>();
                UnitStrs = new List<string>();
                //目盛分割数
                ValueScaleNumStr = "";
                //時間軸表示領域
                TimeDispAreaStr = "";

                //データ（登録対象）を表示
                TargetSelectCmb.Items.Clear();

                // The lists and the upper combo are only filled when the monitor has items, and
                // TargetSelectSet(0) reads Items[0]; with zero items the upper group stays empty
                // and its handlers see SelectedIndex -1.
                if (0 < mMonitor.Items.Count)
                {
                    BackColors.Clear();
                    MinimumValueStrs.Clear();
                    MaximumValueStrs.Clear();
                    ValueOffsetStrs.Clear();
                    UnitStrs.Clear();

                    // Every list and the combo get one entry per item, in the same order, so index
                    // i in any of them refers to mMonitor.Items[i]. TargetSelectSet, the
                    // TextChanged handlers, CheckValue and SetValue all rely on this alignment.
                    for (int i = 0; i < mMonitor.Items.Count; i++)
                    {
                        BackColors.Add(mMonitor.Items[i].DisplayColor);
                        // Values are kept as strings so that text box edits, valid or not, can be
                        // held per item until CheckValue parses them.
                        MinimumValueStrs.Add(mMonitor.Items[i].MinValue.ToString());
                        MaximumValueStrs.Add(mMonitor.Items[i].MaxValue.ToString());
                        ValueOffsetStrs.Add(mMonitor.Items[i].Offset.ToString());
                        UnitStrs.Add(mMonitor.Items[i].DisplayUnit);

                        // The combo shows the parameter's descriptor when the device's item list
                        // has a parameter with that Id, and otherwise falls back to the raw
                        // ParameterId.
                        IParameterItemInfo param = ParameterGet(Configuration.GetDeviceByName(mMonitor.Items[i].DeviceName), mMonitor.Items[i].ParameterId);
                        if (param != null)
                        {
                            TargetSelectCmb.Items.Add(param.Descriptor);
                        }
                        else
                        {
                            TargetSelectCmb.Items.Add(mMonitor.Items[i].ParameterId);
                        }
                    }

                    // Shows the first item. Setting SelectedIndex inside TargetSelectSet raises
                    // SelectedIndexChanged, which enters TargetSelectSet again with the same index
                    // before the outer call finishes filling the controls.
                    TargetSelectSet(0);
                }

                //目盛分割数
                ValueScaleNumTxt.Text = mMonitor.ScalePartitionNumber.ToString();
                // Assigning the text raises TextChanged only when the text actually changes, so
                // the field is also set directly to make sure it matches even when the new text
                // equals the old one.
                ValueScaleNumStr = ValueScaleNumTxt.Text;
                //時間軸表示領域
                TimeDispAreaTxt.Text = mMonitor.DisplayTimeSpan.ToString();
                // Same reason as above: the explicit assignment keeps TimeDispAreaStr in step with
                // the text box whether or not TextChanged fired.
                TimeDispAreaStr = TimeDispAreaTxt.Text;

                //X軸カーソルA（カーソル表示）
                checkBoxCursorX1.Checked = mMonitor.CursorDisplayX1;
                //X軸カーソルA（カーソル色）
                ColorImgX1.BackColor = mMonitor.CursorColorX1;
                //X軸カーソルB（カーソル表示）
                checkBoxCursorX2.Checked = mMonitor.CursorDisplayX2;
                //X軸カーソルB（カーソル色）
                ColorImgX2.BackColor = mMonitor.CursorColorX2;

                //Y軸データ
                TargetSelectCmbY.Items.Clear();
                for (int i = 0; i < mMonitor.Items.Count; i++)
                {
                    // Entries are labelled from 1, e.g. three items give "data#1", "data#2",
                    // "data#3", while the stored CursorSelectY is the 0-based combo index.
                    TargetSelectCmbY.Items.Add(string.Format("data#{0}", (i + 1).ToString()));
                }
                // The stored index must lie within -1 to Items.Count - 1; an index outside that
                // range makes the ComboBox throw, which lands in the catch below and closes the
                // dialog.
                TargetSelectCmbY.SelectedIndex = mMonitor.CursorSelectY;
                //Y軸カーソル1（カーソル表示）
                checkBoxCursorY1.Checked = mMonitor.CursorDisplayY1;
                //Y軸カーソル1（カーソル色）
                ColorImgY1.BackColor = mMonitor.CursorColorY1;
                //Y軸カーソル2（カーソル表示）
                checkBoxCursorY2.Checked = mMonitor.CursorDisplayY2;
                //Y軸カーソル2（カーソル色）
                ColorImgY2.BackColor = mMonitor.CursorColorY2;
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                String applicationName = this.CommonResources.ApplicationName;
                MessageBox.Show(
                    ex.Message,
                    applicationName,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                // Setting Cancel before Close tells the caller that loading failed and no settings
                // were applied.
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
        }
        #endregion

        #region 設定ボタン
        /// <summary>
        /// 設定ボタン
        /// </summary>
        private void SetBtn_Click(object sender, EventArgs e)
        {
            // On a validation failure the dialog stays open; CheckValue has already selected the
            // offending item, focused the field and shown the message.
            if (SetValue() == false)
            {
                return;
            }

            // OK signals to the caller that mMonitor now holds the edited values.
            DialogResult = DialogResult.OK;
            this.Close();
        }
        #endregion

        #region 終了ボタン
        /// <summary>
        /// 終了ボタン
        /// </summary>
        private void CloseBtn_Click(object sender, EventArgs e)
        {
            // Closes without calling SetValue, so the per-item lists and control values are
            // discarded and mMonitor keeps its earlier settings.
            this.Close();
        }
        #endregion

        #region 色選択ボタン
        /// <summary>
        /// 色選択ボタン
        /// </summary>
        private void ColorChangeBtn_Click(object sender, EventArgs e)
        {
            //色選択画面へ遷移
            DialogResult result;
            ColorDialog cdialog = new ColorDialog();
            // The dialog opens on the swatch's current color, so cancelling leaves the color as it
            // was.
            cdialog.Color = ColorImg.BackColor;
            result = cdialog.ShowDialog();
            if (result == DialogResult.OK)
            {
                ColorImg.BackColor = cdialog.Color;
                // With no item selected (index -1) only the swatch changes; otherwise the color is
                // also stored in the selected item's slot, which SetValue later copies to
                // Items[i].DisplayColor.
                if (0 <= TargetSelectCmb.SelectedIndex)
                {
                    BackColors[TargetSelectCmb.SelectedIndex] = cdialog.Color;
                }
            }
            // ColorDialog holds native resources and is created per click, so it is disposed after
            // each use.
            cdialog.Dispose();        //cdialogは不要になったところで破棄する
        }
        /// <summary>
        /// 色選択ボタンX1
        /// </summary>
        private void ColorChangeBtnX1_Click(object sender, EventArgs e)
        {
            // All four cursor color buttons share ColorChenge. The chosen color lives only in the
            // label's BackColor until SetValue reads it into the monitor.
            ColorChenge(ColorImgX1);
        }
        /// <summary>
        /// 色選択ボタンX2
        /// </summary>
        private void ColorChangeBtnX2_Click(object sender, EventArgs e)
        {
            ColorChenge(ColorImgX2);
        }
        /// <summary>
        /// 色選択ボタンY1
        /// </summary>
        private void ColorChangeBtnY1_Click(object sender, EventArgs e)
        {
            ColorChenge(ColorImgY1);
        }
        /// <summary>
        /// 色選択ボタンY2
        /// </summary>
        private void ColorChangeBtnY2_Click(object sender, EventArgs e)
        {
            ColorChenge(ColorImgY2);
        }
        /// <summary>
        /// 色選択
        /// </summary>
        private void ColorChenge(Label lbl)
        {
            //色選択画面へ遷移
            DialogResult result;
            ColorDialog cdialog = new ColorDialog();
            // Starts from the label's current color. The label is changed only when the user
            // confirms with OK, so cancelling keeps the old color.
            cdialog.Color = lbl.BackColor;
            result = cdialog.ShowDialog();
            if (result == DialogResult.OK)
            {
                lbl.BackColor = cdialog.Color;
            }
            cdialog.Dispose();        //cdialogは不要になったところで破棄する
        }
        #endregion

        #region 表示対象変更
        /// <summary>
        /// 表示対象選択
        /// </summary>
        private void TargetSelectSet(int index)
        {
            // The index is set before the text boxes are filled because filling them raises
            // TextChanged, whose handlers write the text into the list slot at SelectedIndex;
            // setting it first makes those writes land in this item's own slot rather than the
            // previously shown item's.
            TargetSelectCmb.SelectedIndex = index;

            // If the parameter is not found, TargetNameLbl is not updated and keeps the text of
            // the previously shown item.
            IParameterItemInfo param = ParameterGet(Configuration.GetDeviceByName(mMonitor.Items[index].DeviceName), mMonitor.Items[index].ParameterId);
            if (param != null)
            {
                TargetNameLbl.Text = param.Descriptor;
            }

            //対象色
            ColorImg.BackColor = BackColors[index];

            //最小表示値
            MinimumValueTxt.Text = MinimumValueStrs[index];
            // One unit string per item is shown next to all three value boxes, minimum, maximum
            // and offset alike.
            MinimumValueUnitLbl.Text = UnitStrs[index];
            //最大表示値
            MaximumValueTxt.Text = MaximumValueStrs[index];
            MaximumValueUnitLbl.Text = UnitStrs[index];
            //値補正値
            ValueOffsetTxt.Text = ValueOffsetStrs[index];
            ValueOffsetUnitLbl.Text = UnitStrs[index];
        }
        /// <summary>
        /// 表示対象変更
        /// </summary>
        private void TargetSelectCmb_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Switching the combo entry reloads the upper group from the lists, so earlier edits
            // to other items stay in their slots.
            TargetSelectSet(TargetSelectCmb.SelectedIndex);
        }
        #endregion

        #region 目盛分割数変更
        /// <summary>
        /// 目盛分割数値
        /// </summary>
        private void ValueScaleNumTxt_TextChanged(object sender, EventArgs e)
        {
            // The raw text is held without checking; it is only parsed in CheckValue and SetValue.
            ValueScaleNumStr = ValueScaleNumTxt.Text;
        }
        #endregion

        #region 時間軸表示領域変更
        /// <summary>
        /// 時間軸表示領域値
        /// </summary>
        private void TimeDispAreaTxt_TextChanged(object sender, EventArgs e)
        {
            // Like the scale count, the raw text is held here and only validated on Set.
            TimeDispAreaStr = TimeDispAreaTxt.Text;
        }
        #endregion

        #region 最小表示値変更
        /// <summary>
        /// 表示値値
        /// </summary>
        private void MinimumValueTxt_TextChanged(object sender, EventArgs e)
        {
            // Edits are stored only while an item is selected; at index -1, for example with zero
            // items, typed text is not kept.
            if (0 <= TargetSelectCmb.SelectedIndex)
            {
                MinimumValueStrs[TargetSelectCmb.SelectedIndex] = MinimumValueTxt.Text;
            }
        }
        #endregion

        #region 最大表示値変更
        /// <summary>
        /// 表示値値
        /// </summary>
        private void MaximumValueTxt_TextChanged(object sender, EventArgs e)
        {
            // Same pattern as the minimum box: the text goes into the slot of the currently
            // selected item.
            if (0 <= TargetSelectCmb.SelectedIndex)
            {
                MaximumValueStrs[TargetSelectCmb.SelectedIndex] = MaximumValueTxt.Text;
            }
        }
        #endregion

        #region 値補正値変更
        /// <summary>
        /// 表示値値
        /// </summary>
        private void ValueOffsetTxt_TextChanged(object sender, EventArgs e)
        {
            // Same pattern as the minimum box: the text goes into the slot of the currently
            // selected item.
            if (0 <= TargetSelectCmb.SelectedIndex)
            {
                ValueOffsetStrs[TargetSelectCmb.SelectedIndex] = ValueOffsetTxt.Text;
            }
        }
        #endregion

        #region データ登録
        /// <summary>
        /// 設定
        /// </summary>
        private bool SetValue()
        {
            // Everything is validated before any write, so a rejected input leaves mMonitor
            // completely unchanged.
            if (CheckValue() == false)
            {
                return false;
            }

            // The Parse calls below cannot fail on format, because CheckValue already ran TryParse
            // on the same strings using the same current culture.
            for (int i = 0; i < mMonitor.Items.Count; i++)
            {
                //対象色
                mMonitor.Items[i].DisplayColor = BackColors[i];
                //最小表示値
                mMonitor.Items[i].MinValue = decimal.Parse(MinimumValueStrs[i]);
                //最大表示値
                mMonitor.Items[i].MaxValue = decimal.Parse(MaximumValueStrs[i]);
                //値補正値
                mMonitor.Items[i].Offset = decimal.Parse(ValueOffsetStrs[i]);
            }

            //目盛分割数
            mMonitor.ScalePartitionNumber = int.Parse(ValueScaleNumStr);
            //時間軸表示領域
            mMonitor.DisplayTimeSpan = int.Parse(TimeDispAreaStr);

            //X軸カーソルA（カーソル表示）
            mMonitor.CursorDisplayX1 = checkBoxCursorX1.Checked;
            //X軸カーソルA（カーソル色）
            mMonitor.CursorColorX1 = ColorImgX1.BackColor;
            //X軸カーソルB（カーソル表示）
            mMonitor.CursorDisplayX2 = checkBoxCursorX2.Checked;
            //X軸カーソルB（カーソル色）
            mMonitor.CursorColorX2 = ColorImgX2.BackColor;

            //Y軸（データ）
            mMonitor.CursorSelectY = TargetSelectCmbY.SelectedIndex;
            //Y軸カーソル1（カーソル表示）
            mMonitor.CursorDisplayY1 = checkBoxCursorY1.Checked;
            //Y軸カーソル1（カーソル色）
            mMonitor.CursorColorY1 = ColorImgY1.BackColor;
            //Y軸カーソル2（カーソル表示）
            mMonitor.CursorDisplayY2 = checkBoxCursorY2.Checked;
            //Y軸カーソル2（カーソル色）
            mMonitor.CursorColorY2 = ColorImgY2.BackColor;

            // Only reached after every item and every monitor-wide field has been written.
            return true;
        }
        /// <summary>
        /// 入力チェック
        /// </summary>
        private bool CheckValue()
        {
            //最小表示値、最大表示値、値補正値チェック
            for (int i = 0; i < mMonitor.Items.Count; i++)
            {
                // For each item the checks run in a fixed order: minimum parses, maximum parses,
                // minimum is below maximum, then offset parses. The first failure shows that item,
                // focuses the field, shows a message and stops the whole check.
                decimal min, max, offset;
                if (!decimal.TryParse(MinimumValueStrs[i], out min))
                {
                    TargetSelectSet(i);
                    MinimumValueTxt.Focus();
                    // The field name placed into the ValueError message is the item label's text
                    // with its last character dropped.
                    string msg = string.Format(Messages.ValueError, MinimumValueItemLbl.Text.Substring(0, MinimumValueItemLbl.Text.Length - 1));
                    String applicationName = this.CommonResources.ApplicationName;
                    MessageBox.Show(
                        msg,
                        applicationName,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                    return false;
                }
                if (!decimal.TryParse(MaximumValueStrs[i], out max))
                {
                    TargetSelectSet(i);
                    MaximumValueTxt.Focus();
                    string msg = string.Format(Messages.ValueError, MaximumValueItemLbl.Text.Substring(0, MaximumValueItemLbl.Text.Length - 1));
                    String applicationName = this.CommonResources.ApplicationName;
                    MessageBox.Show(
                        msg,
                        applicationName,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                    return false;
                }
                // Equal bounds are rejected as well: minimum 10 with maximum 10 fails, while 0 and
                // 100 pass.
                if (min >= max)
                {
                    TargetSelectSet(i);
                    MinimumValueTxt.Focus();
                    String applicationName = this.CommonResources.ApplicationName;
                    MessageBox.Show(
                        Messages.MonitorRangeError,
                        applicationName,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                    return false;
                }
                // The offset is checked only for being a number; any decimal value, including
                // negative ones, is accepted.
                if (!decimal.TryParse(ValueOffsetStrs[i], out offset))
                {
                    TargetSelectSet(i);
                    ValueOffsetTxt.Focus();
                    string msg = string.Format(Messages.ValueError, ValueOffsetItemLbl.Text.Substring(0, ValueOffsetItemLbl.Text.Length - 1));
                    String applicationName = this.CommonResources.ApplicationName;
                    MessageBox.Show(
                        msg,
                        applicationName,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                    return false;
                }
            }

            //目盛分割数
            int splits;
            // int.TryParse rejects fractions such as "2.5", empty text and values outside the int
            // range.
            if (!int.TryParse(ValueScaleNumStr, out splits))
            {
                ValueScaleNumTxt.Focus();
                string msg = string.Format(Messages.ValueError, ValueScaleNumItemLbl.Text.Substring(0, ValueScaleNumItemLbl.Text.Length - 1));
                String applicationName = this.CommonResources.ApplicationName;
                MessageBox.Show(
                    msg,
                    applicationName,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return false;
            }
            // Accepted range is 1 to 10 inclusive: 0 and 11 are rejected, while 1 and 10 pass.
            if (splits < 1 || 10 < splits)
            {
                ValueScaleNumTxt.Focus();
                string msg = string.Format(Messages.RangeError, ValueScaleNumItemLbl.Text.Substring(0, ValueScaleNumItemLbl.Text.Length - 1));
                String applicationName = this.CommonResources.ApplicationName;
                MessageBox.Show(
                    msg,
                    applicationName,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return false;
            }

            //時間軸表示領域
            int area;
            // The time span must be a whole number; decimal text is rejected here even though the
            // per-item values accept decimals.
            if (!int.TryParse(TimeDispAreaStr, out area))
            {
                TimeDispAreaTxt.Focus();
                string msg = string.Format(Messages.ValueError, TimeDispAreaItemLbl.Text.Substring(0, TimeDispAreaItemLbl.Text.Length - 1));
                String applicationName = this.CommonResources.ApplicationName;
                MessageBox.Show(
                    msg,
                    applicationName,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return false;
            }
            // Only a lower limit applies: 999 is rejected and 1000 is accepted; above that, only
            // the int range limits the value.
            if (area < 1000)
            {
                TimeDispAreaTxt.Focus();
                string msg = string.Format(Messages.RangeError, TimeDispAreaItemLbl.Text.Substring(0, TimeDispAreaItemLbl.Text.Length - 1));
                String applicationName = this.CommonResources.ApplicationName;
                MessageBox.Show(
                    msg,
                    applicationName,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return false;
            }

            // True only when every per-item check and both monitor-wide checks have passed, which
            // lets SetValue parse without failing.
            return true;
        }
        #endregion

	}
}
