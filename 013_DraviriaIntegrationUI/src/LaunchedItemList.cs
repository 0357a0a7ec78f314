/*
 * Keeps an ordered list of external launch entries, each with a display name, executable path,
 * argument and initial directory, shown one per row in a read-only grid. On load, the list is read
 * from the configuration service under the key "Draviria.IntegrationUI.Launcher" into grid rows.
 * Add, Edit, Delete, Up and Down change only the grid, and Set writes every row back under the
 * same key, or resets that user section when the grid is empty. While the form is open, the grid
 * cells are the only store of the entries: GetGridRowData and SetGridRowData convert between a row
 * and a LauncherConfigrationListItem, and SetGridRowData also writes the 1-based row number into
 * the row header. Editing goes through OpenLauncherConfigForm, which places a copy of the row in
 * launcherConfig for a modal dialog and then lets the Activated handler copy the result back into
 * the selected row, while FormUpdate sets which buttons are enabled from the row count and the
 * selected row.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Draviria.Integration;
using Syritia.Components;
using Draviria.IntegrationImpl;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// 外部起動設定画面クラスです。
    /// </summary>
    public partial class LaunchedItemList : FormAccessingCommonResources
    {
        /// <summary>
        /// Static, so every instance of this form shares one configuration service; the first
        /// constructor whose provider returns one fills it, and it is not replaced afterwards.
        /// </summary>
        static ISyritiaConfigurationService mConfigurationService = null;      // コンフィグレーションインターフェースを保持する変数

        //外部起動設定
        LauncherConfigrationListItem launcherConfig;

        /// <summary>
        /// イニシャライザです。
        /// </summary>
        /// <param name="serviceProvider"></param>
        public LaunchedItemList(IServiceProvider serviceProvider)
            : base(serviceProvider)
        {
            InitializeComponent();
            // The returned service is ignored here; the call is made to fill the static field,
            // which Load and Set then read. A null provider leaves the field null, and both
            // handlers then skip the configuration service.
            GetCommonResourceService(serviceProvider);
        }

        /// <summary>
        /// 共通資源抽出処理
        /// </summary>
        /// <param name="serviceProvider"></param>
        /// <returns></returns>
        static ISyritiaConfigurationService GetCommonResourceService(IServiceProvider serviceProvider)
        {
            // Only the first successful lookup is kept: once the field is non-null, later
            // providers are not asked, even if they would return a different service.
            if (mConfigurationService == null)
            {
                if (serviceProvider != null)
                {
                    // The cast throws if the provider returns an object of another type; a null
                    // result just leaves the field null, so the next instance tries again.
                    mConfigurationService = (ISyritiaConfigurationService)serviceProvider.GetService(typeof(ISyritiaConfigurationService));
                }
            }
            return mConfigurationService;
        }

        /// <summary>
        /// 起動イベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LaunchedItemList_Load(object sender, EventArgs e)
        {
            try
            {
                // Without a service the grid starts empty, and FormUpdate leaves only Add enabled.
                if (mConfigurationService != null)
                {
                    // The "as" cast yields null when nothing is stored or the stored value is not
                    // an array of this item type, and in that case no rows are added.
                    LauncherConfigrationListItem[] arrayLauncherConfig = mConfigurationService.ReadConfiguration("Draviria.IntegrationUI.Launcher") as LauncherConfigrationListItem[];
                    if (arrayLauncherConfig != null)
                    {
                        for (int i = 0; i < arrayLauncherConfig.Length; i++)
                        {
                            LauncherConfigrationListItem lci = arrayLauncherConfig[i];
                            // Null entries in the stored array add no row.
                            if (lci != null)
                            {
                                // A row must exist before SetGridRowData can index it;
                                // SetGridRowData then fills the cells and sets the header to i +
                                // 1.
                                this.dataGridViewLaunchedItem.Rows.Add();

                                SetGridRowData(lci, i);
                            }
                        }
                    }
                }

                // Runs even when no rows were loaded, so the button states match the grid from the
                // start.
                FormUpdate();
            }

            catch (Exception ex)
            {
                // Every handler in this form ends the same way: the exception message is traced
                // and shown in an error box titled with the application name, and the form stays
                // open.
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// アクティベイトイベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LaunchedItemList_Activated(object sender, EventArgs e)
        {
            try
            {
                // launcherConfig is non-null only between OpenLauncherConfigForm and the first
                // Activated call after it, so ordinary re-activations of the form do nothing here.
                if (launcherConfig != null)
                {
                    // An empty display name after the dialog means there is nothing to keep: the
                    // selected row is left unchanged, or removed if it was never filled.
                    if (launcherConfig.DisplayName == string.Empty)
                    {
                        launcherConfig = null;
                        foreach (DataGridViewRow item in this.dataGridViewLaunchedItem.SelectedRows)
                        {
                            // A null header marks a row that SetGridRowData never wrote, such as
                            // the blank row Add appends; rows that already held an entry keep
                            // their old values.
                            if (item.HeaderCell.Value == null)
                            {
                                this.dataGridViewLaunchedItem.Rows.Remove(item);
                            }
                        }
                        return;
                    }
                    // The result goes into the row of the first selected cell, which is the row
                    // the dialog was opened for while the selection has not moved. SetGridRowData
                    // also gives that row its header number, so an added row stops counting as
                    // unfilled.
                    int row = dataGridViewLaunchedItem.SelectedCells[0].RowIndex;
                    SetGridRowData(this.launcherConfig, row);
                    launcherConfig = null;
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 外部起動設定の一覧データグリッド列選択変更イベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LaunchedItemList_SelectionChanged(object sender, EventArgs e)
        {
            try
            {
                FormUpdate();
            }

            catch (Exception ex)
            {
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 追加ボタンのクリックイベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonAdd_Click(object sender, EventArgs e)
        {
            try
            {
                this.dataGridViewLaunchedItem.Rows.Add();
                // The new row has null cells and no header value; making its first cell current
                // selects it, which is how the Activated handler finds it afterwards.
                dataGridViewLaunchedItem.CurrentCell = dataGridViewLaunchedItem.Rows[dataGridViewLaunchedItem.Rows.Count - 1].Cells[0];

                // Count + 1 lies past the last row, so GetGridRowData skips the new row's null
                // cells and returns a freshly constructed item for the dialog; for example, with 3
                // rows after the add, index 4 fails the check 4 <= 3.
                OpenLauncherConfigForm(this.dataGridViewLaunchedItem.Rows.Count + 1);
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 編集ボタンのクリックイベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonEdit_Click(object sender, EventArgs e)
        {
            try
            {
                // MultiSelect is off and selection is by full row, so at most one row is selected
                // and SelectedCells[0] lies in that row.
                if (this.dataGridViewLaunchedItem.SelectedRows.Count > 0)
                {
                    int selectIndex = this.dataGridViewLaunchedItem.SelectedCells[0].RowIndex;
                    OpenLauncherConfigForm(selectIndex);
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 削除ボタンのクリックイベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonDelete_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (DataGridViewRow item in this.dataGridViewLaunchedItem.SelectedRows)
                {
                    if (!item.IsNewRow)
                    {
                        this.dataGridViewLaunchedItem.Rows.Remove(item);
                    }
                }
                // Headers are renumbered from 1 because removing a row shifts every row below it
                // up; for example, deleting row 2 of 4 turns headers 1, 3, 4 into 1, 2, 3.
                for (int i = 0; i < this.dataGridViewLaunchedItem.Rows.Count; i++)
                {
                    this.dataGridViewLaunchedItem.Rows[i].HeaderCell.Value = (i + 1).ToString();
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 設定ボタンのクリックイベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonSet_Click(object sender, EventArgs e)
        {
            try
            {
                // The array has one element per grid row, in grid order, so the saved order is the
                // order shown after any Up or Down moves.
                LauncherConfigrationListItem[] arrayLauncherConfig = new LauncherConfigrationListItem[this.dataGridViewLaunchedItem.Rows.Count];
                for (int i = 0; i < this.dataGridViewLaunchedItem.Rows.Count; i++)
                {
                    // GetGridRowData calls ToString on every cell, so each row needs all four
                    // cells set before saving.
                    arrayLauncherConfig[i] = GetGridRowData(i);
                }

                if (mConfigurationService != null)
                {
                    // An empty list is not written as an empty array; the user section for the key
                    // is reset instead.
                    if (arrayLauncherConfig.Length > 0)
                    {
                        // Array covariance lets the same array be passed as the base item type
                        // without copying it.
                        SyritiaComponentConfigurationListItem[] arrayLaunchConfig = arrayLauncherConfig;

                        mConfigurationService.WriteConfiguration("Draviria.IntegrationUI.Launcher", arrayLaunchConfig);
                    }
                    else
                    {
                        mConfigurationService.ResetUserSection("Draviria.IntegrationUI.Launcher");
                    }
                }

                // Setting DialogResult closes the form when it was shown with ShowDialog, with Yes
                // reported for a saved list. If anything above throws, the catch runs instead and
                // the form stays open.
                this.DialogResult = DialogResult.Yes;
            }

            catch (Exception ex)
            {
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// キャンセルボタンのクリックイベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            try
            {
                // The designer also gives this button DialogResult.Cancel and makes it the form's
                // CancelButton, so pressing Escape ends the dialog the same way.
                this.DialogResult = DialogResult.Cancel;
            }

            catch (Exception ex)
            {
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 上ボタンのクリックイベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonUp_Click(object sender, EventArgs e)
        {
            try
            {
                // The first selected cell gives the row to move; at row 0 nothing happens.
                int index = this.dataGridViewLaunchedItem.SelectedCells[0].RowIndex;
                if (index > 0)
                {
                    // 列を入れ替える
                    LauncherConfigrationListItem one = GetGridRowData(index);
                    LauncherConfigrationListItem two = GetGridRowData(index - 1);
                    // Swap example: with index 2, the data in row 2 moves to row 1 and the data in
                    // row 1 moves to row 2, and the headers are rewritten as "2" and "3", because
                    // they follow the row position, not the entry.
                    SetGridRowData(one, index - 1);
                    SetGridRowData(two, index);
                    // Moving the current cell keeps the moved entry selected, so repeated clicks
                    // keep moving it, and the selection change refreshes the buttons.
                    dataGridViewLaunchedItem.CurrentCell = dataGridViewLaunchedItem.Rows[index - 1].Cells[0];
                }
            }

            catch (Exception ex)
            {
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 下ボタンのクリックイベントハンドラです。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonDown_Click(object sender, EventArgs e)
        {
            try
            {
                int rowCount = dataGridViewLaunchedItem.Rows.Count;
                int index = dataGridViewLaunchedItem.SelectedCells[0].RowIndex;
                // The last row, Count - 1, cannot move down; for example, with 4 rows only indexes
                // 0 to 2 swap with the row below.
                if (index < (rowCount - 1))
                {
                    // 列を入れ替える
                    LauncherConfigrationListItem one = GetGridRowData(index + 1);
                    LauncherConfigrationListItem two = GetGridRowData(index);
                    SetGridRowData(one, index);
                    SetGridRowData(two, index + 1);
                    // The selection follows the entry to its new row, as in the Up handler.
                    dataGridViewLaunchedItem.CurrentCell = dataGridViewLaunchedItem.Rows[index + 1].Cells[0];
                }
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError (0, ex.Message);
                string appName = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, appName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// データの取得
        /// </summary>
        LauncherConfigrationListItem GetGridRowData(int row)
        {
            // Returns a new item filled from the cells rather than a reference into the grid, so
            // later grid changes do not alter it.
            LauncherConfigrationListItem launcherData = new LauncherConfigrationListItem();

            // When the index is past the row count, no cell is read and the item is returned as
            // constructed, which Add depends on. Otherwise each of the four cells must hold a
            // value, because ToString is called on each.
            if (row <= this.dataGridViewLaunchedItem.Rows.Count)
            {
                launcherData.DisplayName = dataGridViewLaunchedItem.Rows[row].Cells[this.DisplayNameCol.Index].Value.ToString();
                launcherData.FilePath = dataGridViewLaunchedItem.Rows[row].Cells[this.ExepathCol.Index].Value.ToString();
                launcherData.Argument = dataGridViewLaunchedItem.Rows[row].Cells[this.ArgumentCol.Index].Value.ToString();
                launcherData.InitialDirectory = dataGridViewLaunchedItem.Rows[row].Cells[this.DefaultDirectoryCol.Index].Value.ToString();
            }

            return launcherData;
        }

        /// <summary>
        /// データの設定
        /// </summary>
        void SetGridRowData(LauncherConfigrationListItem launcherData, int row)
        {
            // The header holds the 1-based position; besides being displayed, it marks the row as
            // filled for the Activated handler.
            this.dataGridViewLaunchedItem.Rows[row].HeaderCell.Value = (row + 1).ToString();
            this.dataGridViewLaunchedItem.Rows[row].Cells[this.DisplayNameCol.Index].Value = launcherData.DisplayName;
            this.dataGridViewLaunchedItem.Rows[row].Cells[this.ExepathCol.Index].Value = launcherData.FilePath;
            this.dataGridViewLaunchedItem.Rows[row].Cells[this.ArgumentCol.Index].Value = launcherData.Argument;
            this.dataGridViewLaunchedItem.Rows[row].Cells[this.DefaultDirectoryCol.Index].Value = launcherData.InitialDirectory;
        }

        /// <summary>
        /// Opens the modal settings dialog for one row. A negative index does nothing. The edited
        /// result is applied by the Activated handler.
        /// </summary>
        public void OpenLauncherConfigForm(int selectIndex)
        {
            if (selectIndex >= 0)
            {
                // The row data is copied into the field and passed by ref, so the dialog can
                // change or replace the object that the Activated handler reads back.
                this.launcherConfig = GetGridRowData(selectIndex);
                LaunchedItemSettings lis = new LaunchedItemSettings(this.CommonResources, ref this.launcherConfig);
                // ShowDialog blocks until the settings dialog closes, so the result is ready when
                // the next line runs.
                lis.ShowDialog();
                // Mono raises no Activated when the dialog closes; the handler applies the result once.
                LaunchedItemList_Activated(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// 表示切替関数
        /// </summary>
        void FormUpdate()
        {
            // With no rows only Add stays enabled; returning early skips the SelectedCells read
            // below, which would have nothing to index.
            if (this.dataGridViewLaunchedItem.Rows.Count == 0)
            {
                this.buttonUp.Enabled = false;
                this.buttonDown.Enabled = false;
                this.buttonAdd.Enabled = true;
                this.buttonEdit.Enabled = false;
                this.buttonDelete.Enabled = false;

                return;
            }
            else if (this.dataGridViewLaunchedItem.Rows.Count == 1)
            {
                // A single row can move neither up nor down.
                this.buttonUp.Enabled = false;
                this.buttonDown.Enabled = false;
            }
            else
            {
                this.buttonUp.Enabled = true;
                this.buttonDown.Enabled = true;

                // With two or more rows a selected cell is expected; for example, with 3 rows and
                // row 2 selected, Up is on and Down off, while row 0 selected leaves Down on and
                // Up off.
                int index = this.dataGridViewLaunchedItem.SelectedCells[0].RowIndex;

                if (index == 0)
                {
                    this.buttonUp.Enabled = false;
                }
                else if (index == (this.dataGridViewLaunchedItem.Rows.Count - 1))
                {
                    this.buttonDown.Enabled = false;
                }
            }

            // Reached when there is at least one row, so Edit and Delete have a row to act on.
            this.buttonAdd.Enabled = true;
            this.buttonEdit.Enabled = true;
            this.buttonDelete.Enabled = true;
        }
    }
}
