/*
 * Shows a modal dialog where the user picks one device and then picks parameter items of that
 * device to monitor. The device combo lists only devices that are not locked for user operation,
 * and a parallel list keeps each combo index tied to its device. The option check boxes choose
 * which item groups of the device go into the grid, and items already present in the caller's grid
 * for the same device are left out. Changing the device or any check box rebuilds the grid. After
 * Select, Device and Parameters hold the chosen device and the selected rows; after Cancel, both
 * are null.
 */
using Draviria.Integration;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// モニタデバイス項目選択を行うフォーム。
    /// このフォームを表示する元となる
    /// クラスまたはWindowsフォームは、アプリケーション共通リソースを
    /// 表示するの必要があります。<br />
    /// </summary>
    public class MonitorSelect : FormAccessingCommonResources
    {
        /// <summary>
        /// Name given to the fixed "Monitor" check box, so that DisplayList can tell it apart from
        /// the group check boxes and ask for items with a null group.
        /// </summary>
        private const string DEFAULT_MONITOR_NAME = "_DefaultMonitor";
        private IDevice mDevice = null;
        /// <summary>
        /// Every device passed in by the caller, including locked ones; only the unlocked ones are
        /// copied to mSelectableDevices.
        /// </summary>
        private IList<IDevice> mDevices = null;
        /// <summary>
        /// Holds the devices in the same order as the combo items, so a combo SelectedIndex can be
        /// used directly as an index into this list.
        /// </summary>
        private List<IDevice> mSelectableDevices = new List<IDevice>();
        /// <summary>
        /// Result list read through Parameters; it is filled only by SelectBtn_Click and set to
        /// null on Cancel.
        /// </summary>
        private List<IParameterItemInfo> mParametersInfo = null;
        /// <summary>
        /// Items currently shown in the grid, where the grid row at index n is parametersInfo[n];
        /// SelectBtn_Click relies on this match.
        /// </summary>
        private List<IParameterItemInfo> parametersInfo = null;
        /// <summary>
        /// Caller's grid of items already being monitored; column 1 holds the device display name
        /// and column 2 the parameter name.
        /// </summary>
        private DataGridView mData = null;
        /// <summary>
        /// Supplies the group names of a device and the items in each group, keyed by the device's
        /// SystemTag.
        /// </summary>
        private IProcessObserver mProcessObserver;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label DeviceItemLbl;
        private System.Windows.Forms.DataGridView ChannelListGrd;
        private System.Windows.Forms.Button CancelBtn;
        private System.Windows.Forms.Button SelectBtn;
        private System.Windows.Forms.ComboBox DeviceListCmb;
        private System.Windows.Forms.DataGridViewTextBoxColumn NoHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn DataIDHdr;
        private System.Windows.Forms.DataGridViewTextBoxColumn DataNameHdr;
        private System.Windows.Forms.GroupBox groupBoxOpt;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelOpt;

        /// <summary>
        /// モニタデバイス項目選択フォーム。
        /// </summary>
        /// <param name="commonResources">
        /// アプリケーション共通リソース。
        /// </param>
        internal MonitorSelect( CommonResources commonResources, IProcessObserver po, IList<IDevice> devs, DataGridView data) : base(commonResources)
        {
            mProcessObserver = po;
            mDevices = devs;
            mData = data;

            this.InitializeComponent();
        }

        /// <summary>
        /// 選択されたデバイス。
        /// </summary>
        public IDevice Device
        {
            get
            {
                return mDevice;
            }
        }
        /// <summary>
        /// 選択されたデバイスのパラメータ一覧。
        /// </summary>
        public List<IParameterItemInfo> Parameters
        {
            get
            {
                return mParametersInfo;
            }
        }

        /// <summary>
        /// フォームロードイベントハンドラ。
        /// </summary>
        /// <param name="sender">
        /// イベントの発生した元のオブジェクト。
        /// </param>
        /// <param name="e">
        /// イベント引数。
        /// </param>
        private void MonitorSelect_Load(object sender, EventArgs e)
        {
            try
            {
                this.ChannelListGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                // Keeps the grid's row count equal to parametersInfo.Count, with no extra new-row
                // line and no rows removed by the user.
                this.ChannelListGrd.AllowUserToAddRows = false;
                this.ChannelListGrd.AllowUserToDeleteRows = false;

                this.ChannelListGrd.Columns[0].ReadOnly = true;
                // Sorting is turned off because a sorted grid would no longer match parametersInfo
                // by row index.
                this.ChannelListGrd.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
                this.ChannelListGrd.Columns[1].ReadOnly = true;
                this.ChannelListGrd.Columns[1].SortMode = DataGridViewColumnSortMode.NotSortable;
                this.ChannelListGrd.Columns[2].ReadOnly = true;
                this.ChannelListGrd.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;

                // Both lists are created here, so DisplayList and SelectBtn_Click must not run
                // before Load.
                this.mParametersInfo = new List<IParameterItemInfo>();
                this.parametersInfo = new List<IParameterItemInfo>();

                this.DeviceListCmb.Items.Clear();
                this.mSelectableDevices.Clear();
                if (this.mDevices != null && 0 < this.mDevices.Count)
                {
                    for (int i = 0; i < this.mDevices.Count; i++)
                    {
                        // Locked devices are skipped, so the combo and mSelectableDevices can be
                        // shorter than mDevices while still matching each other index for index.
                        if (mDevices[i].UserOperationLock == false)
                        {
                            this.DeviceListCmb.Items.Add(mDevices[i].DisplayName);
                            this.mSelectableDevices.Add(mDevices[i]);
                        }
                    }
                }

                if (0 < this.DeviceListCmb.Items.Count)
                {
                    // Setting SelectedIndex in code does not raise SelectionChangeCommitted, so
                    // the first device's options and items are shown explicitly below.
                    this.DeviceListCmb.SelectedIndex = 0;

                    this.mDevice = this.mSelectableDevices[0];
                    DisplayOptionalItems(mDevice);
                    DisplayList(this.mDevice);
                }

                // When no device is selectable, the grid stays empty and Select returns an empty
                // Parameters list.
                this.SelectBtn.Enabled = true;
                this.CancelBtn.Enabled = true;
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(TraceEventId.ExceptionError, ex.Message);
                string caption = this.CommonResources.ApplicationName;

                MessageBox.Show(ex.Message, caption, MessageBoxButtons.OK,MessageBoxIcon.Error);

                // A failure while loading closes the dialog as Cancel. Parameters may still be
                // null here if the failure came before the lists were created.
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
        }

        /// <summary>
        /// 指定したデバイスの項目を、デバイス項目用の DataGridView へ表示します。
        /// </summary>
        /// <param name="dev">
        /// 対象のデバイス。
        /// </param>
        private void DisplayList(IDevice dev)
        {
            // Rebuilds the grid from the current check boxes. Items from each checked group are
            // gathered in check box order with no merging, then any item the caller's grid already
            // shows for this device is dropped.
            this.parametersInfo.Clear();

            //選択されたオプションのパラメータを取得
            List<IParameterItemInfo> results = new List<IParameterItemInfo>();
            results.Clear();
            // Each control in the panel is taken as a CheckBox, because DisplayOptionalItems adds
            // nothing else to it.
            foreach (Control c in tableLayoutPanelOpt.Controls)
            {
                CheckBox check = c as CheckBox;
                string group = check.Name;
                // The Monitor check box asks the observer for items with a null group; every other
                // check box passes its own name as the group.
                if (group.Equals(DEFAULT_MONITOR_NAME))
                {
                    group = null;
                }

                if (check.Checked)
                {
                    // Unchecked groups add nothing, so with every box cleared the grid ends up
                    // with zero rows.
                    GetParameterLists(mProcessObserver.GetItemListInGroup(dev.SystemTag, group), results);
                }
            }

            //監視デバイスにあるものを除く
            bool find;
            if (results != null && 0 < results.Count)
            {
                find = false;
                for (int count = 0; count < results.Count; count++)
                {
                    find = false;
                    if (mData != null)
                    {
                        for (int index = 0; index < mData.RowCount; index ++)
                        {
                            // For example, if dev is named "Dev1" and the caller's grid has the
                            // row (…, "Dev1", "Temp"), then a gathered item named "Temp" is left
                            // out, while "Temp" under another device name does not exclude it.
                            if (dev.DisplayName == this.mData[1, index].Value.ToString() && results[count].Name == this.mData[2, index].Value.ToString())
                            {
                                find = true;
                                break;
                            }
                        }
                    }

                    if (find == false)
                    {
                        mDevice.ParameterList.GetParameter(results[count].Name);
                        string u = dev.ParameterList.GetParameter(results[count].Name).UnitString;
                        // A non-empty unit name that differs from the device parameter's
                        // UnitString is replaced by that UnitString; an empty or null unit name is
                        // left as it is.
                        if (!string.IsNullOrEmpty(results[count].UnitName) && results[count].UnitName != u)
                        {
                            results[count].UnitName = u;
                        }
                        this.parametersInfo.Add(results[count]);
                    }
                }

                //カウント
                this.ChannelListGrd.RowCount = this.parametersInfo.Count;

                //通番セット
                for (int count = 0; count < this.parametersInfo.Count; count++)
                {
                    // Column 0 shows a 1-based sequence number, so the first row shows "1",
                    // followed by the item's Name and Descriptor.
                    this.ChannelListGrd[0, count].Value = (count + 1).ToString();
                    ChannelListGrd[1, count].Value = this.parametersInfo[count].Name;
                    ChannelListGrd[2, count].Value = this.parametersInfo[count].Descriptor;
                }

            }
            else
            {
                // With no gathered items, all rows are removed, so a stale list never stays on
                // screen.
                this.ChannelListGrd.RowCount = 0;
            }
        }

        /// <summary>
        /// 指定したデバイスのオプション選択用チェックボックスを表示します。
        /// </summary>
        /// <param name="dev">
        /// 対象のデバイス。
        /// </param>
        private void DisplayOptionalItems(IDevice dev)
        {
            //初期化
            tableLayoutPanelOpt.Controls.Clear();

            //モニタ
            CheckBox chkMoni = new System.Windows.Forms.CheckBox();
            // The name is DEFAULT_MONITOR_NAME rather than a group string; DisplayList keys on
            // this name.
            chkMoni.Name = DEFAULT_MONITOR_NAME;
            chkMoni.Text = Draviria.IntegrationUI.Properties.Strings.Monitor;

            // The width is set by hand to the panel width minus 4 and both panel margins, for
            // example 300 − (4 + 3 + 3) = 290, and any longer text is cut off with an ellipsis.
            chkMoni.AutoSize = false;
            chkMoni.AutoEllipsis = true;
            //サイズ計算
            chkMoni.Size = new System.Drawing.Size(tableLayoutPanelOpt.Size.Width - (4 + tableLayoutPanelOpt.Margin.Left + tableLayoutPanelOpt.Margin.Right), chkMoni.Size.Height);
            // The box is checked before the handler is attached, so building the boxes does not
            // trigger a grid rebuild, and the Monitor items show by default.
            chkMoni.Checked = true;
            chkMoni.Margin = new Padding(0, 0, 0, 0);
            chkMoni.CheckedChanged += new System.EventHandler(this.OptCheckBox_CheckedChanged);

            tableLayoutPanelOpt.Controls.Add(chkMoni);

            //オプション
            foreach (string group in mProcessObserver.GetGroupList(dev.SystemTag))
            {
                //オプション
                CheckBox chk = new System.Windows.Forms.CheckBox();
                // Group boxes start unchecked, and their Name is the group string that DisplayList
                // later passes to GetItemListInGroup.
                chk.Name = group;
                chk.Text = group;
                chk.Margin = new Padding(0, 0, 0, 0);
                chk.CheckedChanged += new System.EventHandler(this.OptCheckBox_CheckedChanged);

                tableLayoutPanelOpt.Controls.Add(chk);
            }
        }

        /// <summary>
        /// オプションのチェック状態が変更されたときに発生するイベントハンドラ。
        /// </summary>
        /// <param name="sender">
        /// イベントの発生した元のオブジェクト。
        /// </param>
        /// <param name="e">
        /// イベント引数。
        /// </param>
        private void OptCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // Every check or uncheck rebuilds the whole grid for the current device, which clears
            // the current row selection.
            DisplayList(mDevice);
        }

        /// <summary>
        /// "選択"ボタンがクリックされたときに発生するイベントハンドラ。
        /// </summary>
        /// <param name="sender">
        /// イベントの発生した元のオブジェクト。
        /// </param>
        /// <param name="e">
        /// イベント引数。
        /// </param>
        private void SelectBtn_Click(object sender, EventArgs e)
        {
            try
            {
                // Selected rows are copied in grid order, using each row index as an index into
                // parametersInfo.
                this.mParametersInfo.Clear();
                for (int cnt = 0; cnt < parametersInfo.Count; cnt++)
                {
                    if (this.ChannelListGrd.Rows[cnt].Selected == true)
                    {
                        mParametersInfo.Add(parametersInfo[cnt]);
                    }
                }
                // The caller reads Device and Parameters after an OK result; zero selected rows
                // still returns OK with an empty list.
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(TraceEventId.ExceptionError, ex.Message);
                string caption = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, caption,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// "キャンセル"ボタンがクリックされたときに発生するイベントハンドラ。
        /// </summary>
        /// <param name="sender">
        /// イベントの発生した元のオブジェクト。
        /// </param>
        /// <param name="e">
        /// イベント引数。
        /// </param>
        private void CancelBtn_Click(object sender, EventArgs e)
        {
            try
            {
                // Cancel leaves both Device and Parameters null, so the caller gets no partial
                // choice.
                this.mDevice = null;
                this.mParametersInfo = null;

                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(TraceEventId.ExceptionError, ex.Message);
                string caption = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, caption,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);

                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
        }

        /// <summary>
        /// デバイスリストのコンボボックスでユーザがコンボボックスから選択した値を発行するイベントハンドラ。
        /// </summary>
        /// <param name="sender">
        /// イベントの発生した元のオブジェクト。
        /// </param>
        /// <param name="e">
        /// イベント引数。
        /// </param>
        private void DeviceListCmb_SelectionChangeCommitted(object sender, EventArgs e)
        {
            try
            {
                // The combo index maps straight to mSelectableDevices, because Load filled both
                // lists together in one loop.
                this.mDevice = this.mSelectableDevices[this.DeviceListCmb.SelectedIndex];
                // Switching device rebuilds the check boxes, so group choices go back to Monitor
                // only before the grid is rebuilt.
                DisplayOptionalItems(this.mDevice);
                DisplayList(this.mDevice);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(TraceEventId.ExceptionError, ex.Message);
                string caption = this.CommonResources.ApplicationName;

                MessageBox.Show(ex.Message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// パラメータを取得する。
        /// </summary>
        /// <param name="iparamlist">
        /// 取得先のパラメータ一覧。
        /// </param>
        /// <param name="prms">
        /// 取得したパラメータの追加先。
        /// </param>
        private void GetParameterLists(IDictionary<string, IParameterItemInfo> iparamlist, List<IParameterItemInfo> prms)
        {
            // A null dictionary adds nothing.
            if (iparamlist != null)
            {
                // Values are appended in the dictionary's enumeration order; the keys are not
                // used.
                foreach (IParameterItemInfo item in iparamlist.Values)
                {
                    prms.Add(item);
                }
            }
        }

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">
        /// マネージ リソースが破棄される場合 true、破棄されない場合は false です。
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only on an explicit dispose, then lets the base form
            // release the rest.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the controls, applies their localized layout and text from the form's resources,
        /// and wires Load, the buttons and the combo to the handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonitorSelect));
            this.DeviceItemLbl = new System.Windows.Forms.Label();
            this.ChannelListGrd = new System.Windows.Forms.DataGridView();
            this.NoHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataIDHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataNameHdr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.CancelBtn = new System.Windows.Forms.Button();
            this.SelectBtn = new System.Windows.Forms.Button();
            this.DeviceListCmb = new System.Windows.Forms.ComboBox();
            this.groupBoxOpt = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanelOpt = new System.Windows.Forms.TableLayoutPanel();
            ((System.ComponentModel.ISupportInitialize)(this.ChannelListGrd)).BeginInit();
            this.groupBoxOpt.SuspendLayout();
            this.SuspendLayout();
            // 
            // DeviceItemLbl
            // 
            resources.ApplyResources(this.DeviceItemLbl, "DeviceItemLbl");
            this.DeviceItemLbl.Name = "DeviceItemLbl";
            // 
            // ChannelListGrd
            // 
            this.ChannelListGrd.AllowUserToResizeRows = false;
            this.ChannelListGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.ChannelListGrd.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.NoHdr,
            this.DataIDHdr,
            this.DataNameHdr});
            resources.ApplyResources(this.ChannelListGrd, "ChannelListGrd");
            this.ChannelListGrd.Name = "ChannelListGrd";
            this.ChannelListGrd.RowHeadersVisible = false;
            this.ChannelListGrd.RowTemplate.Height = 21;
            // 
            // NoHdr
            // 
            resources.ApplyResources(this.NoHdr, "NoHdr");
            this.NoHdr.Name = "NoHdr";
            // 
            // DataIDHdr
            // 
            resources.ApplyResources(this.DataIDHdr, "DataIDHdr");
            this.DataIDHdr.Name = "DataIDHdr";
            // 
            // DataNameHdr
            // 
            this.DataNameHdr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.DataNameHdr, "DataNameHdr");
            this.DataNameHdr.Name = "DataNameHdr";
            // 
            // CancelBtn
            // 
            resources.ApplyResources(this.CancelBtn, "CancelBtn");
            this.CancelBtn.Name = "CancelBtn";
            this.CancelBtn.UseVisualStyleBackColor = true;
            this.CancelBtn.Click += new System.EventHandler(this.CancelBtn_Click);
            // 
            // SelectBtn
            // 
            resources.ApplyResources(this.SelectBtn, "SelectBtn");
            this.SelectBtn.Name = "SelectBtn";
            this.SelectBtn.UseVisualStyleBackColor = true;
            this.SelectBtn.Click += new System.EventHandler(this.SelectBtn_Click);
            // 
            // DeviceListCmb
            // 
            this.DeviceListCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.DeviceListCmb.FormattingEnabled = true;
            resources.ApplyResources(this.DeviceListCmb, "DeviceListCmb");
            this.DeviceListCmb.Name = "DeviceListCmb";
            this.DeviceListCmb.SelectionChangeCommitted += new System.EventHandler(this.DeviceListCmb_SelectionChangeCommitted);
            // 
            // groupBoxOpt
            // 
            resources.ApplyResources(this.groupBoxOpt, "groupBoxOpt");
            this.groupBoxOpt.Controls.Add(this.tableLayoutPanelOpt);
            this.groupBoxOpt.Name = "groupBoxOpt";
            this.groupBoxOpt.TabStop = false;
            // 
            // tableLayoutPanelOpt
            // 
            resources.ApplyResources(this.tableLayoutPanelOpt, "tableLayoutPanelOpt");
            this.tableLayoutPanelOpt.BackColor = System.Drawing.SystemColors.Control;
            this.tableLayoutPanelOpt.Name = "tableLayoutPanelOpt";
            // 
            // MonitorSelect
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBoxOpt);
            this.Controls.Add(this.DeviceListCmb);
            this.Controls.Add(this.SelectBtn);
            this.Controls.Add(this.CancelBtn);
            this.Controls.Add(this.ChannelListGrd);
            this.Controls.Add(this.DeviceItemLbl);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MonitorSelect";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.MonitorSelect_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ChannelListGrd)).EndInit();
            this.groupBoxOpt.ResumeLayout(false);
            this.groupBoxOpt.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
