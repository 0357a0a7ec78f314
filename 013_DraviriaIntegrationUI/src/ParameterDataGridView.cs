#region Using...

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;

using Syritia.ObjectStore;
using Draviria.Integration;
using Draviria.Integration.Commands;

#endregion Using...

namespace Draviria.IntegrationUI
{
    #region ParameterDataGridView Class

    /// <summary>
    /// ParameterDataGrid 用DataGridViewクラス
    /// </summary>
    public class ParameterDataGridView : DataGridView
    {
        /// <summary>列: ID, 名称, 設定値, 機器の値, 単位, 初期値, 範囲, コメント。</summary>
        public enum ColumnIndex { DataId, DataName, ValueText, UploadText, Unit, DiscrepancyText, Range, Comment }

        /// <summary>
        /// パラメータグループ構造体
        /// </summary>
        // ParameterGroup用構造体
        // *******************************************
        public struct parameterGroup
        {
            /// <summary>
            /// Gets or sets the name of the group.
            /// </summary>
            /// <value>The name of the group.</value>
            public string groupName;     // group name
            /// <summary>
            /// Gets or sets a value indicating whether [print select flag].
            /// </summary>
            /// <value>
            /// 	<c>true</c> if [print select flag]; otherwise, <c>false</c>.
            /// </value>
            public bool printSelectFlag;            // group Print select

            /// <summary>
            /// Gets or sets the parameters.
            /// </summary>
            /// <value>The parameters.</value>
            public IList<IParameter> parameters; // parameters list
        }


        /// <summary>
        /// Occurs when [value changed].
        /// </summary>
        public event EventHandler<DataGridViewCellEventArgs> ValueChanged;

        #region 属性

        /// <summary>
        /// Gets or sets the parameter group.
        /// </summary>
        /// <value>The parameter group.</value>
        public ParameterDataGridView.parameterGroup ParameterGroup
        {
            set
            {
                this.parametergroup = value;
            }
            get
            {
                return this.parametergroup;
            }
        }

        #endregion

        #region Field

        /// <summary>
        /// GridView offset(展開した Detail画面の DataGridView表示開始位置X座標)
        /// </summary>
        protected Point offsetP;

        /// <summary>
        /// TabControl
        /// </summary>
        protected TabControl ClassificationTab;

        /// <summary>
        /// ComboBox
        /// </summary>
        protected ComboBox comboBox;

        /// <summary>
        /// initFlag
        /// </summary>
        protected bool initFlag;

        /// <summary>
        /// ParameterGroup
        /// </summary>
        protected ParameterDataGridView.parameterGroup parametergroup;

        /// <summary>
        /// ObjectStore
        /// </summary>
        protected IObjectStore mObjectStore;

        /// <summary>
        /// TransactionDomain
        /// </summary>
        protected ITransactionDomain mTransactionDomain;

        /// <summary>
        /// Device
        /// </summary>
        protected IDevice mDevice;

        #endregion

        #region Method

        /// <summary>
        /// Initializes a new instance of the <see cref="ParameterDataGridView"/> class.
        /// </summary>
        public ParameterDataGridView()
        {
        }

        #region Init method list

        /// <summary>
        /// 初期化
        /// </summary>
        /// <param name="p">Point値(展開するAttribute画面の初期位置)</param>
        /// <param name="tb">TabControl</param>
        /// <param name="cBox">ComboBox</param>
        /// <param name="prmgrp">ParameterGroup</param>
        /// <param name="objstr">ObjectStore</param>
        /// <param name="transactionDomain">TransactionDomain</param>
        /// <param name="dev">Device</param>
        public void Init(Point p,
                         TabControl tb,
                         ComboBox cBox,
                         ParameterDataGridView.parameterGroup prmgrp,
                         IObjectStore objstr,
                         ITransactionDomain transactionDomain,
                         IDevice dev)
        {
            // Cleared first so that a validation fired while the fields are being swapped writes
            // nothing to the device.
            this.initFlag = false;

            offsetP = p;
            ClassificationTab = tb;
            comboBox = cBox;
            parametergroup = prmgrp;
            mObjectStore = objstr;
            mTransactionDomain = transactionDomain;
            mDevice = dev;

            // OnCellValidating acts only after this point, so edits made before Init are never
            // sent to the device.
            this.initFlag = true;
        }
        #endregion

        /// <summary>
        /// Displays the combo box.
        /// </summary>
        public void DisplayComboBox()
        {
            this.DisplayComboBox(false);
        }

        #region function DisplayComboBox

        /// <summary>
        /// ComboBox表示処理
        /// </summary>
        /// <param name="setMode">モード</param>
        public virtual void DisplayComboBox(bool setMode)
        {
            // For間、座標設定用変数
            // ************
            int i, y;
            // ************

            ParameterDataGridView dgv = this;
            // ComboBoxの表示がされている時のみ実行
            if ((dgv.Created == true) && (dgv.CurrentCell != null) && (comboBox != null))
            {
                // 表示するComboBoxの位置を探す。
                // ********************************
                int col = dgv.CurrentCell.ColumnIndex;
                // The grid row index is used directly as an index into parametergroup.parameters,
                // so rows must match that list one-to-one and in the same order.
                int row = dgv.CurrentCell.RowIndex;

                // ********************************
                Point basis_point = new Point();

                // ComboBoxの表示が出来ない場合非表示にして終了
                // ********************************
                if (parametergroup.parameters[row].ValueWriteAccess == false)
                {
                    // A parameter without write access never shows the drop-down, even if it has
                    // standard values.
                    comboBox.Visible = false;
                    return;
                }

                // ********************************
                //  項目内選択肢があれば処理続行
                // ********************************
                if ((parametergroup.parameters[row].StandardValues != null)
                    && (0 < parametergroup.parameters[row].StandardValues.Count))
                {
                    // combo box初期化
                    // ********************************
                    if (setMode == true)
                    {
                        // ********************************
                        // ComboBoxの項目に項目内名称をセット
                        // ********************************
                        comboBox.Items.Clear();
                        // The list is rebuilt only when setMode is true, which happens on a
                        // current-cell change. Scroll and resize calls just move the combo and
                        // keep whatever the user has typed or picked.
                        for (int j = 0; j < parametergroup.parameters[row].StandardValues.Count; j++)
                        {
                            comboBox.Items.Add(parametergroup.parameters[row].StandardValues[j]);
                        }

                        // ********************************
                        // currentValueをComboBoxに表示
                        // ********************************
                        if (parametergroup.parameters[row].ValueString != null)
                        {
                            // The device's current text wins. The first standard value is used
                            // only when ValueString is null.
                            comboBox.Text = parametergroup.parameters[row].ValueString;
                        }
                        else if (comboBox.Items.Count > 0)
                        {
                            comboBox.Text = comboBox.Items[0].ToString();
                        }
                        else
                        {
                            comboBox.Text = "";
                        }
                    }

                    // 座標設置
                    // ********************************
                    basis_point.X = dgv.Columns[0].Width + dgv.Columns[1].Width - dgv.HorizontalScrollingOffset;
                    // X is the left edge of column 2, found by adding the widths of columns 0 and
                    // 1 and subtracting the horizontal scroll. For example, widths 120 and 200
                    // with 50 px scrolled give X = 270. Y is the top of the first displayed row.
                    basis_point.Y = dgv.ColumnHeadersHeight;
                    // Grid client coordinates go to the screen and then to the tab control's
                    // parent. The combo's Left and Top below are set in that parent's client
                    // space.
                    basis_point = dgv.PointToScreen(basis_point);
                    basis_point = ClassificationTab.Parent.PointToClient(basis_point);

                    // One pixel below the header line.
                    y = basis_point.Y + 1;
                    // Positioning runs only when the current row and column are not scrolled off
                    // above or to the left. Otherwise the combo is hidden.
                    if ((dgv.FirstDisplayedScrollingRowIndex <= row)
                        && (dgv.FirstDisplayedScrollingColumnIndex <= col))
                    {
                        // Adds the heights of the rows from the first displayed row down to the
                        // one above the current row. Hidden rows add nothing. For example, with
                        // first row 3, current row 6, row 4 hidden and 22 px rows, rows 3 and 5
                        // add 44 px.
                        for (i = dgv.FirstDisplayedScrollingRowIndex; i < row; i++)
                        {
                            if (dgv.Rows[i].Visible == true)
                            { // 空白行は飛ばす
                                y = y + dgv[col, i].Size.Height;
                            }
                        }

                        // ComboboxがTabControl領域外か判定
                        // ********************************
                        if (y + dgv[col, row].Size.Height >= this.offsetP.Y + dgv.Top + dgv.Height + 6 + 16)
                        {
                            // ComboBoxを表示しない
                            // ********************************
                            comboBox.Visible = false;
                            // Hidden when the cell's bottom reaches offsetP.Y + Top + Height + 22
                            // (6 + 16). For example, 30 + 10 + 300 gives a limit of 362, and a 22
                            // px cell at y = 340 touches it.
                            return;

                        }
                        // ComboboxがTabPage４のDataGridView範囲内か
                        // ********************************
                        else if (this.offsetP.X + dgv.Left + 1 <= basis_point.X)
                        {
                            // ComboboxがTabPage４のDataGridView右端範囲内か
                            // ********************************
                            if (basis_point.X + dgv[2, row].Size.Width < dgv.Left + dgv.Width)
                            {
                                // Left and width come from column 2 whatever the current column
                                // is, so the combo always covers the value cell of this row.
                                comboBox.Left = basis_point.X + 1;
                                comboBox.Width = dgv[2, row].Size.Width;
                                comboBox.Top = y;
                                comboBox.Height = dgv[col, row].Size.Height;
                                comboBox.Visible = true;
                                return;
                            }
                        }
                        // Hidden when column 2's left edge is scrolled past the grid's left edge,
                        // or its right edge would pass the grid's right edge.
                        comboBox.Visible = false;
                        return;
                    }
                    comboBox.Visible = false;
                    return;
                }
                else
                { // CurrentCellにItemがなければ非表示にする
                    // With no standard values the list is emptied, so a stale list from the
                    // previous row cannot be reopened.
                    comboBox.Items.Clear();
                    if (comboBox != null)
                    {
                        comboBox.Visible = false;
                    }
                    return;
                }
            }
            else
            { // CtlComboBox非表示にして、終了
                if (comboBox != null)
                {
                    comboBox.Visible = false;
                }
            }
        }

        #endregion function DisplayComboBox

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Control.Paint"/> event.
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.Forms.PaintEventArgs"/> that contains the event data.</param>
        // 再描画(Drawエラーが起きてcomboBoxが表示されたままだと再描画しないので処理追加)
        protected override void OnPaint(PaintEventArgs e)
        {
            // Skipped while the grid is disabled, to match the repositioning handlers below, which
            // also do nothing when disabled.
            if (null != comboBox)
            {
                if (true == comboBox.Visible && this.Enabled)
                {
                    comboBox.Refresh();
                }
            }

            base.OnPaint(e);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.DataGridView.ColumnWidthChanged"/> event.
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.Forms.DataGridViewColumnEventArgs"/> that contains the event data.</param>
        protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e)
        {
            // Resizing only repositions the combo (setMode false). The item list and its text stay
            // as they are.
            if (this.Enabled)
            {
                // ComboBoxの再描画
                // **********
                this.DisplayComboBox();
            }

            base.OnColumnWidthChanged(e);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.DataGridView.CurrentCellChanged"/> event.
        /// </summary>
        /// <param name="e">An <see cref="T:System.EventArgs"/> that contains the event data.</param>
        protected override void OnCurrentCellChanged(EventArgs e)
        {
            // A new current cell reloads the items and text for that row, then positions the
            // combo.
            if (this.Enabled)
            {
                // CurrentCell移動時
                // ComboBoxの表示位置再設定
                this.DisplayComboBox(true);
            }

            base.OnCurrentCellChanged(e);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.DataGridView.RowHeightChanged"/> event.
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.Forms.DataGridViewRowEventArgs"/> that contains the event data.</param>
        protected override void OnRowHeightChanged(DataGridViewRowEventArgs e)
        {
            if (this.Enabled)
            {
                // ComboBoxの再描画
                // **********
                this.DisplayComboBox();
            }

            base.OnRowHeightChanged(e);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Control.Scroll"/> event.
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.Forms.ScrollEventArgs"/> that contains the event data.</param>
        protected override void OnScroll(ScrollEventArgs e)
        {
            if (this.Enabled)
            {
                // ComboBoxの再描画
                // **********
                this.DisplayComboBox();
            }
            base.OnScroll(e);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.DataGridView.ColumnHeadersHeightChanged"/> event.
        /// </summary>
        /// <param name="e">An <see cref="T:System.EventArgs"/> that contains the event data.</param>
        protected override void OnColumnHeadersHeightChanged(EventArgs e)
        {
            if (this.Enabled)
            {
                // ComboBoxの再描画
                // **********
                this.DisplayComboBox();
            }
            base.OnColumnHeadersHeightChanged(e);
        }

        /// <summary>
        /// <para>Hooks the cell value changed.</para>
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.Forms.DataGridViewCellValidatingEventArgs"/> that contains the event data.</param>
        protected override void OnCellValidating(DataGridViewCellValidatingEventArgs e)
        {
            ParameterDataGridView dgv = this;

            try
            {
                // Validation before Init, for example while the designer or the form is building
                // the grid, is passed straight to the base class.
                if (this.initFlag)
                {
                    // Currentセルの値が正しいか
                    // ********************************
                    if (e.RowIndex >= 0)
                    {
                        // 値の列なら変更処理

                        if (e.ColumnIndex == 2)
                        {
                            // CurrentCellの値を取得
                            // ********************************
                            string newValue = "";
                            // A null on either side counts as "", so null versus empty is not
                            // treated as a change and nothing is written.
                            string currentValue = "";

                            if (e.FormattedValue != null)
                            {
                                newValue = e.FormattedValue.ToString();
                            }

                            if (this[e.ColumnIndex, e.RowIndex].Value != null)
                            {
                                currentValue = this[e.ColumnIndex, e.RowIndex].Value.ToString();
                            }

                            // Only a real change in the string form updates the cell and sends a
                            // command. Re-entering the same value sends nothing.
                            if (newValue != currentValue)
                            {
                                // 新しい値をDeviceに登録
                                // ********************************
                                SetParameterValueCommand aCommand = new SetParameterValueCommand(mObjectStore, mDevice);

                                // The same row-to-parameter mapping as in DisplayComboBox. The new
                                // value goes to the device as the formatted text.
                                aCommand.AddParameterSettingValue(parametergroup.parameters[e.RowIndex],
                                                                  e.FormattedValue.ToString());
                                // Any exception from here on lands in the catch, which shows an
                                // error, cancels validation and ends the edit.
                                aCommand.Execute(mTransactionDomain);

                                // 新しい値をCurrentCellにセット
                                // ********************************
                                this[e.ColumnIndex, e.RowIndex].Value = e.FormattedValue;
                            }
                        }
                    }
                    // CurrentCell範囲外なら退避処理
                    // ********************************
                    else
                    {
                        // A negative row index is reported only in debug builds. In release builds
                        // it simply passes to the base class.
                        Debug.Assert(false, "CurrentCell範囲外");
                    }
                }
            }
            // 例外ダイアログ表示
            // ********************************
            catch (Exception ex)
            {
                CommonFunc.errorDispMessage(this, ex);

                // Cancel keeps focus in the cell, and CancelEdit puts the edit control's text back
                // to the cell value.
                e.Cancel = true;
                dgv.CancelEdit();
            }
            base.OnCellValidating(e);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.DataGridView.CellMouseClick"/> event.
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.Forms.DataGridViewCellMouseEventArgs"/> that contains the event data.</param>
        protected override void OnCellMouseClick(DataGridViewCellMouseEventArgs e)
        {
            // A right-click selects only the clicked cell, unless that cell is already selected.
            // In that case a multi-cell selection is kept.
            if ((e.Button == MouseButtons.Right) &&
                (0 <= e.ColumnIndex && 0 <= e.RowIndex))
            {
                DataGridViewCell newCell = this[e.ColumnIndex, e.RowIndex];
                if (!newCell.Selected)
                {
                    this.ClearSelection();
                    newCell.Selected = true;
                }
            }

            base.OnCellMouseClick(e);
        }

        /// <summary>
        /// InitializeComponent
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Processes the dialog key.
        /// </summary>
        /// <param name="keyData">One of the <see cref="T:System.Windows.Forms.Keys"/> values that represents the key to process.</param>
        /// <returns>
        /// 	<c>true</c> if the key was processed by the control; otherwise, <c>false</c>.
        /// </returns>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            // Modifier bits are masked off, so Shift+Enter and Ctrl+Enter take the same path as
            // Enter.
            Keys key = (keyData & Keys.KeyCode);
            if (key == Keys.Enter)
            {
                if (this.comboBox.Visible == true)
                {
                    // With the drop-down shown, Enter moves focus to it instead of moving to the
                    // next row.
                    this.comboBox.Select();
                }
                else
                {
                    // C列が編集可能であれば、編集モードへ
                    if (this[2, this.CurrentCellAddress.Y].ReadOnly == false)
                    {
                        //	コンボボックスもEditControlも編集中でない時には、
                        // まず編集モードへ移行する
                        if (this.EditingControl == null)
                        {
                            // The first Enter jumps to column 2 of the current row and starts
                            // editing with the text selected.
                            CurrentCell = this[2, this.CurrentCellAddress.Y];
                            CurrentCell.Selected = true;
                            BeginEdit(true);
                        }
                        else
                        {
                            // 編集モード移行後は、前にフォーカスを移す。
                            Form f = this.FindForm();
                            if (f != null)
                            {
                                // The second Enter, while editing, validates the form, which
                                // commits the cell through OnCellValidating, and then lets the
                                // default Enter handling run.
                                f.Validate();
                                return base.ProcessDialogKey(keyData);
                            }
                        }
                    }
                }
                // In every other case Enter is consumed, so the grid never moves down a row on its
                // own.
                return true;
            }

            return base.ProcessDialogKey(keyData);
        }

        /// <summary>
        /// <para>Opens the ComboBox when the Enter key is pressed to the cell.</para>
        /// <para>カーソルがセル上で Enter を入力されたらComboBoxか編集モードへ</para>
        /// </summary>
        /// <param name="e">Keyイベント引数</param>
        /// <returns>
        /// 	<c>true</c> if [process data grid view key] [the specified e]; otherwise, <c>false</c>.
        /// </returns>
        protected override bool ProcessDataGridViewKey(KeyEventArgs e)
        {
            //	カーソルがセル上で Enter を入力された時の処理
            if (e.KeyCode == Keys.Enter)
            {
                // Mirrors ProcessDialogKey for keys handled while the grid has focus. Both must be
                // changed together so Enter behaves the same on either path.
                if (this.comboBox != null && this.comboBox.Visible == true)
                {
                    // コンボボックス表示中であれば、
                    // コンボボックスにフォーカスをセット
                    this.comboBox.Select();
                }
                else
                {
                    // C列が編集可能であれば、編集モードへ
                    if (this[2, this.CurrentCellAddress.Y].ReadOnly == false)
                    {
                        //	コンボボックスもEditControlも編集中でない時には、
                        // まず編集モードへ移行する
                        if (this.EditingControl == null)
                        {
                            CurrentCell = this[2, this.CurrentCellAddress.Y];
                            CurrentCell.Selected = true;
                            BeginEdit(true);
                        }
                        else
                        {
                            // 編集モード移行後は、前にフォーカスを移す。
                            Form f = this.FindForm();
                            if (f != null)
                            {
                                f.Validate();
                                return base.ProcessDataGridViewKey(e);
                            }
                        }
                    }
                }
                return true;
            }

            return base.ProcessDataGridViewKey(e);
        }

        #endregion

    }

    #endregion ParameterDataGridView Class
}
