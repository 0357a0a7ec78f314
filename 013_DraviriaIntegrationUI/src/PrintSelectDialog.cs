/*
 * A dialog that lets the user pick which parameter tabs to print and the print mode. On load it
 * builds one checkbox row per tab page, with row i standing for tabPages[i], sizes the grid and
 * form, and attaches the change handlers. OK clears parameterSet.PrntTabs and refills it with the
 * indices of the checked tabs. In the two difference modes a checked tab is kept only if some
 * visible row of its grid differs between two columns. The chosen mode is stored in the flags,
 * which the caller reads through the properties after the dialog closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Draviria.DeviceContainer;
using Draviria.DeviceSchema;
using Draviria.Integration;
using Draviria.IntegrationDomain;
using Draviria.IntegrationImpl;
using Draviria.IntegrationViews;
using Draviria.MotorProgrammingInfo;
using Draviria.MotorProgrammingCommon;

namespace Draviria.IntegrationUI
{
/// <summary> 印字対象選択ダイアログクラス </summary>
    public class PrintSelectDialog : FormAccessingCommonResources
    {

    #region メンバ定義
        /// <summary> ▼ パラメータタブ </summary>
        private TabControl.TabPageCollection tabPages;
        
        /// <summary> パラメータ編集クラス</summary>
        private ParameterSet parameterSet;
        
        /// <summary> 差分印刷がされているか否か</summary>
        private bool changePartFlag;
        /// <summary>
        /// Set only when OK is pressed, and exposed read-only through ChangePart2Flag.
        /// </summary>
        private bool changePart2Flag;

        private IContainer components;
        private DataGridView printSelectList;
        private Button OK_Btn;
        private Button Cancel_Btn;
        private Label PrintSelectComment;
        private GroupBox ModeSelectGrp;
        private RadioButton ChangePartRdobtn;
        private RadioButton AllSelectRdobtn;
        private RadioButton ChangePart2Rdobtn;
        private Label label1;
        private DataGridViewCheckBoxColumn SelectGrpClm;
        private DataGridViewTextBoxColumn GrpNameClm;

    #endregion

    #region プロパティ定義
        /// <summary> 差分印刷がされているか否かを取得または設定する </summary>
        public bool ChangePartFlag
        {
            get { return changePartFlag; }
            // OK_Btn_Click overwrites this from the radio button, so a value set before the dialog
            // is shown does not survive OK.
            set { changePartFlag = value; }
        }

        /// <summary> 差分印刷2がされているか否かを取得する </summary>
        public bool ChangePart2Flag
        {
            get { return changePart2Flag; }
        }
    #endregion

    #region メソッド定義
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="prmSet">パラメータ編集オブジェクトの参照</param>
        /// <param name="pages">パラメータタブの参照</param>
        public PrintSelectDialog(ParameterSet prmSet, TabControl.TabPageCollection pages)
        {
            // Only the references are kept; the tab collection is read later, in Load and in OK.
            this.parameterSet = prmSet;
            this.tabPages = pages;
            this.changePartFlag = false;

            // Wires the Load handler; the grid's value-change handlers are attached in Load
            // instead.
            InitializeComponent();
        }

        /// <summary>
        /// 印字対象選択ダイアログのロード時ハンドラ
        /// </summary>
        /// <param name="sender">イベント処理関数の呼出し親オブジェクトの参照</param> 
        /// <param name="e">イベント情報の参照</param>
        private void PrintSelectDialog_Load(object sender, EventArgs e)
        {
            // Every load starts in the all-tabs mode, whatever mode was chosen last time.
            AllSelectRdobtn.Checked = true;
            ChangePartRdobtn.Checked = false;
            ChangePart2Rdobtn.Checked = false;

            // 行数を設定する
            printSelectList.RowCount = tabPages.Count;

            int i, h1, h2;

            // h1 is the height for all rows and h2 the height for four rows, so the grid never
            // shrinks below four rows. With a 23 header and 21 rows: 2 tabs gives h1=67 and
            // h2=109, so 109 is used; 6 tabs gives 151. Reading Rows[0] needs at least one tab
            // page.
            h1 = printSelectList.ColumnHeadersHeight + printSelectList.Rows[0].Height * tabPages.Count + 2;
            h2 = printSelectList.ColumnHeadersHeight + printSelectList.Rows[0].Height * 4 + 2;
            if (h1 < h2) {
            h1 = h2;
            }
            
            // The buttons sit 20 below the grid and the form extends 100 below it, so the layout
            // grows with the tab count.
            this.Height = printSelectList.Top + h1 + 100;
            OK_Btn.Top  = printSelectList.Top + h1 + 20;
            Cancel_Btn.Top = printSelectList.Top + h1 + 20;
            
            printSelectList.Height = h1;

            // Every row starts unchecked, and its name is copied from the tab text.
            for (i = 0; i < tabPages.Count; i++)
            {
                printSelectList[0, i].Value = false;
                printSelectList[1, i].Value  = tabPages[i].Text;
            }

            // データグリッドビューのイベントハンドラを追加
            this.printSelectList.CurrentCellDirtyStateChanged += new EventHandler(printSelectList_CurrentCellDirtyStateChanged);
            // Attached after the rows are filled, so the initial values do not run
            // CellValueChanged; until the first change, OK keeps its designer state.
            this.printSelectList.CellValueChanged += new DataGridViewCellEventHandler(printSelectList_CellValueChanged);
        }

        /// <summary>
        /// OKボタンのクリック時ハンドラ
        /// </summary>
        /// <param name="sender">イベント処理関数の呼出し親オブジェクトの参照</param> 
        /// <param name="e">イベント情報の参照</param>
        private void OK_Btn_Click(object sender, EventArgs e)
        {
            try
            {
                // The radio buttons share one group, so at most one of the two flags is true, and
                // changePartFlag is tested first.
                changePartFlag = ChangePartRdobtn.Checked;
                changePart2Flag = ChangePart2Rdobtn.Checked;

                // Cleared first so the list holds only this selection.
                parameterSet.PrntTabs.Clear();
                for (int i = 0; i < tabPages.Count; i++)
                {
                    if ((bool)printSelectList[0, i].Value == true)
                    {
                        if (changePartFlag == true)
                        {
                            int k;
                            bool flg = false;
                            // The first control of each tab page must be a ParameterDataGridView;
                            // otherwise the cast throws and the catch below reports it.
                            ParameterDataGridView pDataGridView = (ParameterDataGridView)tabPages[i].Controls[0];
                            for (k = 0; k < pDataGridView.RowCount; k++)
                            {
                                // Hidden rows are ignored, and the first visible row whose value
                                // text differs from its upload text marks the tab. The comparison
                                // is an exact, case-sensitive string match, so "10" and "10.0"
                                // count as different. A null cell Value throws here.
                                if (pDataGridView.Rows[k].Visible && !pDataGridView[(int)ParameterDataGridView.ColumnIndex.ValueText, k].Value.ToString().Equals
                                            (pDataGridView[(int)ParameterDataGridView.ColumnIndex.UploadText, k].Value.ToString())) {
                                    flg = true;
                                    break;
                                }
                            }
                            if (flg == true)
                            {
                                parameterSet.PrntTabs.Add(i);
                            }
                        } else if(changePart2Flag == true) {
                            int k;
                            bool flg = false;
                            ParameterDataGridView pDataGridView = (ParameterDataGridView)tabPages[i].Controls[0];
                            for (k = 0; k < pDataGridView.RowCount; k++)
                            {
                                // Same scan as above, but compared against the discrepancy column
                                // instead of the upload column.
                                if (pDataGridView.Rows[k].Visible && !pDataGridView[(int)ParameterDataGridView.ColumnIndex.ValueText, k].Value.ToString().Equals
                                            (pDataGridView[(int)ParameterDataGridView.ColumnIndex.DiscrepancyText, k].Value.ToString())) {
                                    flg = true;
                                    break;
                                }
                            }
                            if (flg == true)
                            {
                                parameterSet.PrntTabs.Add(i);
                            }
                        } else {
                            // All-tabs mode keeps every checked tab without inspecting its grid.
                            parameterSet.PrntTabs.Add(i);
                        }
                    }
                }

                // Reached only if the loop finishes. On an exception the dialog stays open, the
                // flags are already updated and PrntTabs may hold part of the selection.
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                // エラートレース出力
                Tracing.TraceEventError(Traces.IntegrationUI, ex.Message);

                // The error box is titled with the application name from the shared resources.
                string message = this.CommonResources.ApplicationName;
                MessageBox.Show(
                    ex.Message,
                    message,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error
                );
            }
        }

        /// <summary>
        /// 取消ボタンのクリック時ハンドラ
        /// </summary>
        /// <param name="sender">イベント処理関数の呼出し親オブジェクトの参照</param> 
        /// <param name="e">イベント情報の参照</param>
        private void Cancel_Btn_Click(object sender, EventArgs e)
        {
            // PrntTabs and the flags are left as they were.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// CurrentCellDirtyStateChanged時のハンドラ
        /// </summary>
        /// <param name="sender">イベント処理関数の呼出し親オブジェクトの参照</param> 
        /// <param name="e">イベント情報の参照</param>        
        private void printSelectList_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            // A checkbox cell otherwise stays in edit until focus leaves it, so CellValueChanged
            // would not fire on the click itself. Committing here makes OK's state update
            // immediately.
            if (((DataGridView)sender).IsCurrentCellDirty)
            {
                // チェックボックスの変更をグリッドビューにコミットする
                ((DataGridView)sender).CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// グリッドビューのCellValueChanged時のハンドラ
        /// </summary>
        /// <param name="sender">イベント処理関数の呼出し親オブジェクトの参照</param> 
        /// <param name="e">イベント情報の参照</param>
        private void printSelectList_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            bool ck = false;

            // OKボタンが使用できるかをチェックする
            for (int i = 0; i < tabPages.Count && i < printSelectList.RowCount; i++)
            {
                // Enables OK when at least one row is checked. The loop is bounded by both counts
                // so it never indexes past the rows.
                ck = ck || (bool)printSelectList[0, i].Value;
            }

            if (ck)
            {
                OK_Btn.Enabled = true;
            }
            else
            {
                OK_Btn.Enabled = false;
            }

        }

        /// <summary>
        /// グリッドビューのキー操作時のハンドラ
        /// </summary>
        /// <remarks>Returnキー押下時に、選択している行のチェックボックスの
        /// 状態を変更する</remarks>
        /// <param name="sender">イベント処理関数の呼出し親オブジェクトの参照</param> 
        /// <param name="e">イベント情報の参照</param>
        private void printSelectList_KeyDown(object sender, KeyEventArgs e)
        {
            // Return toggles every selected row, which with full-row selection means whole rows.
            // Setting Value raises CellValueChanged, so OK's state follows.
            if (e.KeyCode == Keys.Return)
            {
                DataGridView dgv = sender as DataGridView;
                foreach (DataGridViewRow tmp in dgv.SelectedRows)
                {
                    bool ck = (bool)tmp.Cells[0].Value;

                    // チェック状態の変更を行う(押下前がチェック状態の場合は空白、空白の場合はチェック状態とする)
                    tmp.Cells[0].Value = !ck;
                }
            }
        }

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップする
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false</param>
        protected override void Dispose(bool disposing)
        {
            // components holds any designer-created components that need disposing together with
            // the form.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// 画面部品の初期化
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(PrintSelectDialog));
            this.printSelectList = new DataGridView();
            this.SelectGrpClm = new DataGridViewCheckBoxColumn();
            this.GrpNameClm = new DataGridViewTextBoxColumn();
            this.OK_Btn = new Button();
            this.Cancel_Btn = new Button();
            this.PrintSelectComment = new Label();
            this.ModeSelectGrp = new GroupBox();
            this.ChangePart2Rdobtn = new RadioButton();
            this.ChangePartRdobtn = new RadioButton();
            this.AllSelectRdobtn = new RadioButton();
            this.label1 = new Label();
            ((ISupportInitialize)(this.printSelectList)).BeginInit();
            this.ModeSelectGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // printSelectList
            // 
            this.printSelectList.AccessibleDescription = null;
            this.printSelectList.AccessibleName = null;
            this.printSelectList.AllowUserToAddRows = false;
            this.printSelectList.AllowUserToDeleteRows = false;
            this.printSelectList.AllowUserToResizeColumns = false;
            this.printSelectList.AllowUserToResizeRows = false;
            resources.ApplyResources(this.printSelectList, "printSelectList");
            this.printSelectList.BackgroundImage = null;
            this.printSelectList.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.printSelectList.Columns.AddRange(new DataGridViewColumn[] {
            this.SelectGrpClm,
            this.GrpNameClm});
            this.printSelectList.Font = null;
            this.printSelectList.Name = "printSelectList";
            this.printSelectList.RowHeadersVisible = false;
            this.printSelectList.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.printSelectList.RowTemplate.Height = 21;
            this.printSelectList.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.printSelectList.StandardTab = true;
            this.printSelectList.KeyDown += new KeyEventHandler(this.printSelectList_KeyDown);
            // 
            // SelectGrpClm
            // 
            this.SelectGrpClm.FillWeight = 60F;
            resources.ApplyResources(this.SelectGrpClm, "SelectGrpClm");
            this.SelectGrpClm.Name = "SelectGrpClm";
            this.SelectGrpClm.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // GrpNameClm
            // 
            this.GrpNameClm.FillWeight = 250F;
            resources.ApplyResources(this.GrpNameClm, "GrpNameClm");
            this.GrpNameClm.Name = "GrpNameClm";
            this.GrpNameClm.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // OK_Btn
            // 
            this.OK_Btn.AccessibleDescription = null;
            this.OK_Btn.AccessibleName = null;
            resources.ApplyResources(this.OK_Btn, "OK_Btn");
            this.OK_Btn.AutoEllipsis = true;
            this.OK_Btn.BackgroundImage = null;
            this.OK_Btn.Font = null;
            this.OK_Btn.Name = "OK_Btn";
            this.OK_Btn.UseVisualStyleBackColor = true;
            this.OK_Btn.Click += new EventHandler(this.OK_Btn_Click);
            // 
            // Cancel_Btn
            // 
            this.Cancel_Btn.AccessibleDescription = null;
            this.Cancel_Btn.AccessibleName = null;
            resources.ApplyResources(this.Cancel_Btn, "Cancel_Btn");
            this.Cancel_Btn.AutoEllipsis = true;
            this.Cancel_Btn.BackgroundImage = null;
            this.Cancel_Btn.Font = null;
            this.Cancel_Btn.Name = "Cancel_Btn";
            this.Cancel_Btn.UseVisualStyleBackColor = true;
            this.Cancel_Btn.Click += new EventHandler(this.Cancel_Btn_Click);
            // 
            // PrintSelectComment
            // 
            this.PrintSelectComment.AccessibleDescription = null;
            this.PrintSelectComment.AccessibleName = null;
            resources.ApplyResources(this.PrintSelectComment, "PrintSelectComment");
            this.PrintSelectComment.AutoEllipsis = true;
            this.PrintSelectComment.Font = null;
            this.PrintSelectComment.Name = "PrintSelectComment";
            // 
            // ModeSelectGrp
            // 
            this.ModeSelectGrp.AccessibleDescription = null;
            this.ModeSelectGrp.AccessibleName = null;
            resources.ApplyResources(this.ModeSelectGrp, "ModeSelectGrp");
            this.ModeSelectGrp.BackgroundImage = null;
            this.ModeSelectGrp.Controls.Add(this.ChangePart2Rdobtn);
            this.ModeSelectGrp.Controls.Add(this.ChangePartRdobtn);
            this.ModeSelectGrp.Controls.Add(this.AllSelectRdobtn);
            this.ModeSelectGrp.Cursor = Cursors.Default;
            this.ModeSelectGrp.Font = null;
            this.ModeSelectGrp.Name = "ModeSelectGrp";
            this.ModeSelectGrp.TabStop = false;
            // 
            // ChangePart2Rdobtn
            // 
            this.ChangePart2Rdobtn.AccessibleDescription = null;
            this.ChangePart2Rdobtn.AccessibleName = null;
            resources.ApplyResources(this.ChangePart2Rdobtn, "ChangePart2Rdobtn");
            this.ChangePart2Rdobtn.AutoEllipsis = true;
            this.ChangePart2Rdobtn.BackgroundImage = null;
            this.ChangePart2Rdobtn.Font = null;
            this.ChangePart2Rdobtn.Name = "ChangePart2Rdobtn";
            this.ChangePart2Rdobtn.UseVisualStyleBackColor = true;
            // 
            // ChangePartRdobtn
            // 
            this.ChangePartRdobtn.AccessibleDescription = null;
            this.ChangePartRdobtn.AccessibleName = null;
            resources.ApplyResources(this.ChangePartRdobtn, "ChangePartRdobtn");
            this.ChangePartRdobtn.AutoEllipsis = true;
            this.ChangePartRdobtn.BackgroundImage = null;
            this.ChangePartRdobtn.Font = null;
            this.ChangePartRdobtn.Name = "ChangePartRdobtn";
            this.ChangePartRdobtn.UseVisualStyleBackColor = true;
            // 
            // AllSelectRdobtn
            // 
            this.AllSelectRdobtn.AccessibleDescription = null;
            this.AllSelectRdobtn.AccessibleName = null;
            resources.ApplyResources(this.AllSelectRdobtn, "AllSelectRdobtn");
            this.AllSelectRdobtn.AutoEllipsis = true;
            this.AllSelectRdobtn.BackgroundImage = null;
            this.AllSelectRdobtn.Checked = true;
            this.AllSelectRdobtn.Cursor = Cursors.Default;
            this.AllSelectRdobtn.Font = null;
            this.AllSelectRdobtn.Name = "AllSelectRdobtn";
            this.AllSelectRdobtn.TabStop = true;
            this.AllSelectRdobtn.UseVisualStyleBackColor = true;
            // 
            // label1
            // 
            this.label1.AccessibleDescription = null;
            this.label1.AccessibleName = null;
            resources.ApplyResources(this.label1, "label1");
            this.label1.AutoEllipsis = true;
            this.label1.Font = null;
            this.label1.ForeColor = SystemColors.ActiveCaption;
            this.label1.Name = "label1";
            // 
            // PrintSelectDialog
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.label1);
            this.Controls.Add(this.ModeSelectGrp);
            this.Controls.Add(this.PrintSelectComment);
            this.Controls.Add(this.Cancel_Btn);
            this.Controls.Add(this.OK_Btn);
            this.Controls.Add(this.printSelectList);
            this.Font = null;
            this.Icon = null;
            this.Name = "PrintSelectDialog";
            this.Load += new EventHandler(this.PrintSelectDialog_Load);
            ((ISupportInitialize)(this.printSelectList)).EndInit();
            this.ModeSelectGrp.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    #endregion
    }
}
