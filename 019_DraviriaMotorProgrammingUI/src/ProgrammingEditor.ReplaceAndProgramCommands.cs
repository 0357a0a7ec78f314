/*
 * Writes find results to the message log, runs replace-all over the cells recorded by a find, and
 * implements the new, add, delete, compile and download commands for the program editor. Find
 * output turns each matching grid row into one padded text line with a link URI made from the
 * editor URI, program name, function tab, task tab and the row's first cell. Replace-all re-runs
 * the find, clears the log, rewrites every recorded cell with its CellValueChanged handler
 * detached, and then drops the replaced entries from the find results. Compile walks every task
 * grid in order, pointing the shared prgCommon.gridView at each one, and accumulates entry offsets
 * and code sizes. Download refuses to run unless the last Compile set C_Compile_OK.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.UIFramework;
using Draviria.Integration;
using Draviria.IntegrationUI;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingInfo;
using Jigfdt.Fdt100;
using Draviria.MotorProgrammingUI.Properties;
using System.Reflection;
using Draviria.MotorProgrammingData;
using Draviria.MotorProgrammingUI.FindReplace;

namespace Draviria.MotorProgrammingUI
{
    public partial class ProgrammingEditor 
        : UserControl
            , IToolboxCategoryProvider
            , IProgramEditorControl
            , IEditorControl
            , ITransactionProvider
            , IEditCommand
            , IEditCutCommand
            , IEditCopyCommand
            , IEditPasteCommand
            , IEditInsertCommand
            , IEditDeleteCommand
            , IEditFindCommand
            , IEditReplaceCommand
            , IFilePrintCommand
            , IProgramCommand
            , IProgramCompileCommand
            , IProgramDownloadCommand
            , IProgramUploadCommand
            , IProgramCompileDownloadCommand
            , IProgramPasswordSetCommand
            , IProgramSaveCommand
            , IProgramLoadCommand
            , IProgramClearCommand
            , IProgramRunCommand
            , IProgramContinueCommand
            , IProgramStopCommand
            , IProgramNewCommand
            , IProgramAddCommand
            , IProgramDelCommand
            , IProgramImportCommand
            , IProgramExportCommand
            , IJumpableUri
    {
        #region private method


        #region 検索結果出力

        /// <summary>
        /// 個様のタスク用の検索結果を出力する
        /// </summary>
        /// <param name="findReplaceDialogVO"></param>
        /// <param name="target"></param>
        private void IndividualTaskOutputFindResuts(FindReplaceDialogVO findReplaceDialogVO, string target)
        {
            // The function tab index picks the per-function entry in mFindResultInfoList, and the
            // task tab index then picks the task entry inside it, so both lists must line up with
            // the tab order.
            int functionTabIndex = GetBelongFunctionTabIndex(target);
            TabControl taskTabControl = GetTabControl(programTabControl.TabPages[functionTabIndex]);
            int taskTabIndex = GetBelongTaskTabIndex(target, taskTabControl);
            TaskFindResultInfo taskFindResultInfo = mFindResultInfoList[functionTabIndex].InfoList[taskTabIndex];
            TabPage taskTabPage = taskTabControl.TabPages[taskTabIndex];
            DataGridView gridView = GetDataGridView(taskTabPage);

            string deviceNameMessage = string.Format(Strings.DeviceName, DeviceNameLbl.Text);
            string findstringMessage = string.Format(Strings.FindString, findReplaceDialogVO.GetFindString());

            Message(deviceNameMessage);
            Message(findstringMessage);

            // The prefix ends with "/", so the row's first-cell text can be appended directly to
            // make each result link.
            StringBuilder builder = new StringBuilder(this.URI);
            builder.Append("/");
            builder.Append(ProgramData.DisplayName);
            builder.Append("/");
            builder.Append(programTabControl.TabPages[functionTabIndex].Text);
            builder.Append("/");
            builder.Append(taskTabControl.TabPages[taskTabIndex].Text);
            builder.Append("/");

            // The count returned is the number of distinct rows with a match, not the number of
            // matches, so it is what the total message reports.
            int findCount = OutputFindResutsOneLineStringList(gridView, functionTabIndex, builder.ToString(), taskFindResultInfo);

            string findResultMessage = string.Format(Strings.AllFindCount, findCount.ToString());
            Message(findResultMessage);
        }

        private int OutputFindResutsOneLineStringList(DataGridView gridView, int functionTabIndex, string uriString, TaskFindResultInfo taskFindResultInfo)
        {
            // Column pad widths: row 0 of this table is used for function tab 0 and row 1 for
            // function tab 1, and each grid column index must exist in the chosen row or the
            // indexing below throws.
            int[][] cellCharNumLists = new int[][]{
                new int[]{ 10, 10, 10, 10, 10, 10,10,10,10, 20},
                new int[]{ 10, 10, 10, 20}
            };

            int[] cellCharNumList = cellCharNumLists[functionTabIndex];


            string space = "  ";
            // Each row is printed once even if several of its cells matched.
            List<int> rowList = taskFindResultInfo.GetDistinctRowList();
            foreach (var row in rowList)
            {
                StringBuilder builder = new StringBuilder();

                string taskName = "";
                if (0 < uriString.Length)
                {
                    //先頭文字の　"/"　は無視するためSubstringを使わない
                    //最後の文字の　"/"　を無視するためSubString長さを二つ減らしている
                    int cutStartIndex = uriString.Substring(0, uriString.Length - 1).LastIndexOf("/") + 1;
                    // Example: for "a/b/Task1/" the search runs on "a/b/Task1", finds "/" at 3, so
                    // the start is 4 and the length is 10-4-1 = 5, giving "Task1"; with no inner
                    // "/" the start is 0.
                    taskName = uriString.Substring(cutStartIndex, uriString.Length - cutStartIndex - 1);
                }

                // The task name is right-aligned in a field of 10 characters, and longer names are
                // not cut.
                builder.Append(taskName.PadLeft(10, ' '));

                for (int i = 0; i < gridView.Columns.Count; i++)
                {
                    // The separator is added even for empty cells, so an empty cell still takes
                    // two characters but gets no padding.
                    builder.Append(space);
                    string cellValue = GetCellString(gridView, i, row);

                    if (false == string.IsNullOrEmpty(cellValue))
                    {
                        builder.Append(cellValue.PadLeft(cellCharNumList[i], ' '));
                    }
                }

                string lineString = GetCellString(gridView, 0, row);
                // The first cell's text is escaped so spaces or reserved characters in it become
                // valid URI data.
                string linkString = uriString + Uri.EscapeDataString(lineString);
                Uri uri = new Uri(linkString);

                Message(builder.ToString(), uri);
            }

            return rowList.Count;
        }

        /// <summary>
        /// gridRow[x, y] takes the column first and the row second. Both a null value and an empty
        /// string give "".
        /// </summary>
        private string GetCellString(DataGridView gridRow, int x, int y)
        {
            string returnString = "";

            DataGridViewCell cell = gridRow[x, y];
            if (null != cell.Value)
            {
                string value = cell.Value.ToString();
                if (false == string.IsNullOrEmpty(value))
                {
                    returnString = value;
                }
            }

            return returnString;
        }

        #endregion 検索結果出力

        #region 置換種類別メソッド

        /// <summary>
        /// ReadyFind and FindExecute rebuild mFindResultInfoList first, so the replace works on
        /// fresh matches rather than stale ones.
        /// </summary>
        private void AllReplaceExcuteCallback(FindReplaceDialogVO findReplaceDialogVO)
        {
            ReadyFind(findReplaceDialogVO);
            FindExecute(findReplaceDialogVO);

            // The log is cleared after the find, so only the replace messages written next remain.
            ClearMessageLog();  // 前回の検索結果、置換結果メッセージを削除する

            AllReplaceExcute(findReplaceDialogVO);

            // Resets the single-replace target to its default, which has a null key and a default
            // position, after a replace-all.
            mReplaceTargetCell = new KeyValuePair<string, FindedPositionCellInfo>();    // 初期化                        
        }

        /// <summary>
        /// すべて置換用の処理を実行する
        /// </summary>
        /// <param name="findReplaceDialogVO"></param>
        private void AllReplaceExcute(FindReplaceDialogVO findReplaceDialogVO)
        {
            string deviceNameMessage = string.Format(Strings.DeviceName, DeviceNameLbl.Text);
            string findstringMessage = string.Format(Strings.FindString, findReplaceDialogVO.GetFindString());
            string replaceStringMessage = string.Format(Strings.ReplaceString, findReplaceDialogVO.GetReplaceStirng());

            Message(deviceNameMessage);
            Message(findstringMessage);
            Message(replaceStringMessage);

            int replaceCount = 0;

            // "AllPrograms" and "AllDatas" mean every task tab of the function tab; any other
            // value names one task.
            string target = findReplaceDialogVO.GetFindTarget();
            if (target == "AllPrograms"
                || target == "AllDatas")
            {
                // すべてのタスクを検索
                int functionTabIndex = GetBelongFunctionTabIndex(target);
                TabControl taskTabControl = GetTabControl(programTabControl.TabPages[functionTabIndex]);
                FindResultInfo findResultInfo = mFindResultInfoList[functionTabIndex];

                // The total shown below is the number of cells replaced, reported with the same
                // count text that find uses.
                replaceCount = AllTaskReplaceExcute(findReplaceDialogVO, taskTabControl, findResultInfo);
            }
            else
            {
                // 対象となったタスクのみを検索
                int functionTabIndex = GetBelongFunctionTabIndex(target);
                TabControl taskTabControl = GetTabControl(programTabControl.TabPages[functionTabIndex]);
                int taskTabIndex = GetBelongTaskTabIndex(target, taskTabControl);
                TaskFindResultInfo taskFindResultInfo = mFindResultInfoList[functionTabIndex].InfoList[taskTabIndex];
                TabPage taskTabPage = taskTabControl.TabPages[taskTabIndex];
                DataGridView gridView = GetDataGridView(taskTabPage);

                replaceCount = IndividualTaskReplaceExcute(findReplaceDialogVO, gridView, taskFindResultInfo, taskTabPage.Name);
            }

            string findCountMessage = string.Format(Strings.AllFindCount, replaceCount.ToString());
            Message(findCountMessage);
        }

        /// <summary>
        /// Task entry taskIndex in findResultInfo.InfoList is matched to task tab page taskIndex,
        /// so both must have the same order and length.
        /// </summary>
        private int AllTaskReplaceExcute(FindReplaceDialogVO findReplaceDialogVO, TabControl taskTabControl, FindResultInfo findResultInfo)
        {
            int replaceCount = 0;

            //変換結果があるタスクの中で、一番右にあるタスクのインデックスを取得する
            //画面にフォーカスを充てるため
            int maxIndex = -1;
            for (int taskIndex = 0; taskIndex < findResultInfo.InfoList.Count; taskIndex++)
            {
                TaskFindResultInfo taskFindResultInfo = findResultInfo.InfoList[taskIndex];
                TabPage taskTabPage = taskTabControl.TabPages[taskIndex];
                DataGridView gridView = GetDataGridView(taskTabPage);

                int count = IndividualTaskReplaceExcute(findReplaceDialogVO, gridView, taskFindResultInfo, taskTabPage.Name);
                replaceCount += count;
                if (0 < count)
                {
                    // Example: if tasks 0 and 2 have replacements and task 1 has none, maxIndex
                    // ends as 2 and that tab is selected.
                    maxIndex = taskIndex;
                }
            }

            //最後に選択されたGridのタブにする
            if (-1 < maxIndex)
            {
                taskTabControl.SelectedIndex = maxIndex;
            }

            return replaceCount;
        }

        private int IndividualTaskReplaceExcute(FindReplaceDialogVO findReplaceDialogVO, DataGridView gridView, TaskFindResultInfo taskFindResultInfo, string taskTabPageName)
        {
            List<KeyValuePair<CellFindResultInfo, string>> findedReplaceCellInfoList = new List<KeyValuePair<CellFindResultInfo, string>>();
            var findString = findReplaceDialogVO.GetFindString();
            var replaceString = findReplaceDialogVO.GetReplaceStirng();
            // The count is taken before replacing and equals the number of recorded cells; a cell
            // with several occurrences counts once.
            var replaceCount = taskFindResultInfo.CellList.Count;

            //置換処理中にCELLのイベントが送られテンパレートが0だと例外が出るため
            //イベントを一時抑止する
            gridView.CellValueChanged -= DataGridView_CellValueChanged;

            // 置換実行                        
            foreach (CellFindResultInfo it in taskFindResultInfo.CellList)
            {
                // 置換
                string replacedValue = ExcuteReplaceOnTargetCell(findString, replaceString, gridView, it.Cell);
                // Each original result is kept with its new text, so the result list can be pruned
                // in a second pass.
                findedReplaceCellInfoList.Add(new KeyValuePair<CellFindResultInfo, string>(it, replacedValue));

                // 最後に置換したCellの位置を記録する
                mLastFindedPositionDictionary[taskTabPageName] = new FindedPositionCellInfo(replacedValue, gridView.CurrentCellAddress);
            }

            //Cellのイベント復帰
            gridView.CellValueChanged += DataGridView_CellValueChanged;

            //最後の検索結果をセル位置にする
            var cell = taskFindResultInfo.GetLastFindResultCell();
            // A negative coordinate means no result cell exists, so the current cell is left
            // unchanged.
            if (cell.X >= 0 && cell.Y >= 0)
            {
                gridView.CurrentCell = gridView[cell.X, cell.Y];
            }

            // Removal runs only after the foreach over CellList has finished, and it uses the
            // replaced text of each cell.
            foreach (KeyValuePair<CellFindResultInfo, string> it in findedReplaceCellInfoList)
            {
                // 置換したものをリストから除く
                DeleteTaskFindResultInfo(findString, it.Value, taskFindResultInfo, it.Key.Cell);
            }

            return replaceCount;
        }

        /// <summary>
        /// 置換対象のCellに置換処理を行う
        /// 置換された結果の文字列を返す
        /// </summary>
        /// <param name="findString"></param>
        /// <param name="replaceString"></param>
        /// <param name="gridView"></param>
        /// <param name="targetCell"></param>
        private string ExcuteReplaceOnTargetCell(string findString, string replaceString, DataGridView gridView, Point targetCell)
        {
            // The cell must hold a non-null value, since ToString is called on it directly.
            DataGridViewCell cell = gridView[targetCell.X, targetCell.Y];
            string fromValue = cell.Value.ToString();
            // string.Replace is ordinal and case-sensitive and replaces every occurrence: "ABAB"
            // with "AB" to "X" becomes "XX".
            string returnValue = fromValue.Replace(findString, replaceString);
            // Setting Value raises CellValueChanged unless the caller has detached the handler, as
            // IndividualTaskReplaceExcute does.
            cell.Value = returnValue;
            return returnValue;
        }

        /// <summary>
        /// 置換対象のCellに置換処理を行う
        /// 置換された結果の文字列を返す
        /// </summary>
        /// <param name="findString"></param>
        /// <param name="replaceString"></param>
        /// <param name="targetCell"></param>
        private string ExcuteReplaceOnTargetCell(string findString, string replaceString, KeyValuePair<string, FindedPositionCellInfo> targetCell)
        {
            // The pair's key is a task tab Name, so every function tab and its task tabs are
            // searched, and the first tab with that name wins.
            DataGridView targetGrid = null;

            foreach (TabPage funcKey in programTabControl.TabPages)
            {
                var findedTaskTab = false;
                TabControl tabControl = GetTabControl(funcKey);
                foreach (TabPage taskTab in tabControl.TabPages)
                {
                    if (targetCell.Key == taskTab.Name)
                    {
                        targetGrid = GetDataGridView(taskTab);
                        findedTaskTab = true;
                        break;  // 対象のgridが見つかったので抜ける
                    }
                }

                if (findedTaskTab)
                {
                    break;  // 対象のgridが見つかったので抜ける
                }
            }

            // If no tab has the name, nothing is changed and "" is returned.
            string returnValue = "";
            if (null != targetGrid)
            {
                var cell = targetCell.Value.CellPoint;
                DataGridViewCell targetCellInfo = targetGrid[cell.X, cell.Y];

                string fromValue = targetCellInfo.Value.ToString();
                returnValue = fromValue.Replace(findString, replaceString);
                targetCellInfo.Value = returnValue;
            }

            return returnValue;
        }

        #endregion 置換種類別メソッド

        #endregion Private Method (Main Menu)

        #region IProgramNewCommand メンバ
        /// <summary>
        /// Clears the program and data grids after confirmation. With several task tabs, the user
        /// first agrees to delete all but the first.
        /// </summary>
        void IProgramNewCommand.Execute()
        {
            int line;
            int task;
            int tabSel;
            bool firstFlag = false;

            // With no task tab there is nothing to reset, and the dirty and compile flags are left
            // as they are.
            if (TaskTabControl.TabCount < 1)
            {
                return;
            }
            if (1 < TaskTabControl.TabCount)
            {
                DialogResult result = MessageBox.Show(Messages.ProgramNewTargetCheck, Strings.DataTitle, MessageBoxButtons.OKCancel);
                if (result == DialogResult.OK)
                {
                    firstFlag = true;
                }
                else
                {
                    return;
                }
            }
            // If this second confirmation is cancelled, the method still clears C_Compile_OK and
            // marks the program dirty below.
            DialogResult ret = MessageBox.Show(Messages.ProgramChangeCheck, Strings.DataTitle, MessageBoxButtons.OKCancel);
            if (ret == DialogResult.OK)
            {
                if (firstFlag)
                {
                    //全タスク削除
                    for (tabSel = TaskTabControl.TabCount - 1; 1 <= tabSel; tabSel--)
                    {
                        programTaskDel(tabSel);
                    }
                    // After the deletions, the first task's grid becomes the active grid, and
                    // prgCommon is pointed at it as well.
                    programGridView = programGridViews[0];
                    prgCommon.gridView = programGridView;
                    TaskTabControl.SelectedIndex = 0;
                }

                // PGタブ初期化
                for (line = 0; line < programGridView.RowCount; line++)
                {
                    // AUTO列以外
                    for (task = 1; task < programGridView.ColumnCount; task++)
                    {
                        // Column 0 is left alone; its fore color is copied to the other cells so
                        // any highlighted text goes back to the row's base color.
                        programGridView[task, line].Style.ForeColor = programGridView[0, line].Style.ForeColor;
                        if (programGridView[task, line].Value != null && programGridView[task, line].Value.ToString() != "")
                        {
                            programGridView[task, line].Value = "";
                        }
                    }
                }
                // Rows 0 and 1 get the names from the first two ProgramTbl entries, and the cursor
                // is placed on row 1.
                programGridView[2, 0].Value = prgCommon.programmingTbl.ProgramTbl[0].PrgName;
                programGridView[2, 1].Value = prgCommon.programmingTbl.ProgramTbl[1].PrgName;
                programGridView.CurrentCell = programGridView[2, 1];

                // UDタブ初期化
                for (tabSel = 0; tabSel < DataTabControl.TabCount; tabSel++)
                {
                    // Every data tab is cleared from column 1 onward; column 0 keeps its contents.
                    DataGridView udataGridView = GetDataGridView(DataTabControl.TabPages[tabSel]);
                    for (line = 0; line < udataGridView.RowCount; line++)
                    {
                        for (task = 1; task < udataGridView.ColumnCount; task++)
                        {
                            udataGridView[task, line].Value = "";
                        }
                    }
                }
                // Recomputes the end line of the selected task after its cells were emptied.
                EndLineUpdate(TaskTabControl.SelectedIndex);

                // 全て更新
                if (1 == TaskTabControl.TabCount)
                {
                    ProgramNameTxt.Text = "NewFile";
                    ProgramNoTxt.Text = "0001";
                    prgCommon.PrgCodeInfo.PrgName = "NewFile";
                    prgCommon.PrgCodeInfo.PrgNum = "0001";
                    prgCommon.PrgCodeInfo.ToolName = "EzSQ";
                    prgCommon.PrgCodeInfo.ToolVer = Assembly.GetAssembly(typeof(ProgrammingEditor)).GetName().Version.ToString();
                    prgCommon.PrgCodeInfo.DeviceType = Device.Information.DisplayName;
                    DateTime dt = DateTime.Now;
                    // Start and renew times get the same timestamp in the 14-digit yyyyMMddHHmmss
                    // form.
                    prgCommon.PrgCodeInfo.EdStartTime = dt.ToString("yyyyMMddHHmmss");
                    prgCommon.PrgCodeInfo.EdRenewTime = dt.ToString("yyyyMMddHHmmss");
                }
            }
            C_Compile_OK = false;
            isProgramDirty = true;
        }

        CommandStates IProgramNewCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }
        #endregion

        #region IProgramAddCommand メンバ
        void IProgramAddCommand.Execute()
        {
            programTaskAdd();
        }

        /// <summary>
        /// A device whose TaskMax is 1 or less allows only one task, so adding is disabled.
        /// </summary>
        CommandStates IProgramAddCommand.GetCommandState()
        {
            if (prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax <= 1)
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }
        #endregion

        #region IProgramDelCommand メンバ
        void IProgramDelCommand.Execute()
        {
            // 確認
            string str = string.Format(Messages.DeleteEzSQProgram, Strings.Task);
            DialogResult dr = MessageBox.Show(
                str,
                Strings.ProgramEditorCaption,
                MessageBoxButtons.OKCancel, MessageBoxIcon.Question
                );

            if (dr == DialogResult.Cancel)
            {
                return;
            }

            // Deletes the task tab that is currently selected.
            programTaskDel(TaskTabControl.SelectedIndex);
        }

        /// <summary>
        /// Deleting is disabled for a single-task device or when only one task tab is left.
        /// </summary>
        CommandStates IProgramDelCommand.GetCommandState()
        {
            if (prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax <= 1
                || TaskTabControl.TabCount <= 1)
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }
        #endregion

        #region IProgramCompileCommand メンバ
        /// <summary>
        /// The sum of every grid's end line is passed to CompileDialog as the size of the work. The
        /// cursor is restored after the modal dialog closes.
        /// </summary>
        void IProgramCompileCommand.Execute()
        {
            Cursor cur = Cursor;
            Cursor = Cursors.WaitCursor;
            prgCommon.CompLineMax = 0;
            for (int task = 0; task < programGridViews.Count; task++)
            {
                prgCommon.CompLineMax += (short)programGridViews[task].getEndLine();
            }
            CompileDialog cd = new CompileDialog(this,Messages.ProgramCompiling, prgCommon.CompLineMax);
            cd.ShowDialog();
            Cursor = cur;
        }

        /// <summary>
        /// These properties forward to the counters in prgCommon, so code holding the editor can
        /// read and set them.
        /// </summary>
        public int CompLineMax
        {
            get { return prgCommon.CompLineMax; }
            set { prgCommon.CompLineMax = value; }
        }

        public int CompLineOffset
        {
            get { return prgCommon.CompLineOffset; }
            set { prgCommon.CompLineOffset = value; }
        }

        public int CompLineCount
        {
            get { return prgCommon.CompLineCount; }
            set { prgCommon.CompLineCount = value; }
        }

        public int Last_CNT
        {
            get { return prgCommon.Last_CNT; }
            set { prgCommon.Last_CNT = value; }
        }

        /// <summary>
        /// コンパイル(編集データをコンパイルして、保存用のデータを作る)
        /// </summary>
        /// <returns>true:正常,false:異常</returns>
        public bool Compile()
        {
            int task;
            bool ret = false;

            //算術式の編集内容を、算術式用テーブルに反映
            CalculationRun();

            string str = "";
            bool retCompile = false;

            // タスク数
            prgCommon.PrgCodeData.TaskNum = (ushort)TaskTabControl.TabCount;
            prgCommon.PrgCodeInfo.TaskNum = (ushort)TaskTabControl.TabCount;

            // コンパイル用クリア
            prgCommon.PrgCodeData.EntryPointDatas.Clear();
            int prgOffset = 0;
            int prgSizeAll = 0;

            prgCommon.PrgCodeInfo.PrgLine = 0;
            prgCommon.CompLineOffset = 0;
            for (task = 0; task < programGridViews.Count; task++)
            {
                // Each task's entry point is the running byte offset before it: with sizes 100 and
                // 60, the entry points are 0 and 100 and the total is 160.
                prgCommon.PrgCodeData.EntryPointDatas.Add((short)prgOffset);

                ProgrammingEditorGridView grid = programGridViews[task];

                // The shared prgCommon.gridView is set to this task's grid before
                // prgCommon.Compile(task) runs, and it stays on the last grid handled.
                prgCommon.gridView = grid;

                // The end line passes through a short cast, so only its low 16 bits are kept.
                prgCommon.PrgEditTask[task].PrgLine = (int)(short)grid.getEndLine();
                prgCommon.PrgEditTask[task].TaskName = TaskTabControl.TabPages[task].Text;
                prgCommon.PrgEditTask[task].PrgOffset = prgOffset;
                ret = prgCommon.Compile(task);
                // On failure the loop stops, so the offsets and sizes cover only the tasks
                // compiled before it, and ret stays false.
                if (ret == false)
                {
                    programTabControl.TabIndex = 0;
                    TaskTabControl.TabIndex = task;
                    break;
                }
                prgSizeAll += prgCommon.PrgEditTask[task].PrgSize;

                prgCommon.PrgCodeInfo.PrgLine += (short)prgCommon.PrgEditTask[task].PrgLine;

                prgOffset += prgCommon.PrgEditTask[task].PrgSize;

                str = str + "\r\n   "
                    + TaskTabControl.TabPages[task].Text + "     "
                    + prgCommon.PrgEditTask[task].PrgLine
                    + Messages.CompileResultParts
                    + " (" + prgCommon.PrgEditTask[task].PrgSize + " " + Strings.Byte + ")";
            }
            str = str + "\r\n\r\n" + Strings.TotalSize + prgSizeAll.ToString() + " " + Strings.Bytes;
            str = str + "\r\n" + Strings.MaxSize + prgCommon.programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax.ToString()
            + " " + Strings.Bytes;

            // A total equal to CodeDataSizeMax is still accepted; one byte more makes ret false
            // and shows the size error.
            if (prgSizeAll <= prgCommon.programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax)
            {
                prgCommon.PrgCodeInfo.prgSize = prgSizeAll;
            }
            else
            {
                ret = false;
                ShowMessageDialog(Messages.CompileSizeError, Messages.CompileResultTitle, MessageBoxIcon.Error);
            }

            // ret is also false when there are no task grids, since the loop never set it.
            if (ret)
            {
                // メッセージ
                prgCommon.PrgCodeInfo.ToolVer = Assembly.GetAssembly(typeof(ProgrammingEditor)).GetName().Version.ToString();
                prgCommon.setValue();
                // This flag gates IProgramDownloadCommand; it is set only here and is cleared on
                // any failure.
                C_Compile_OK = true;
                ShowMessageDialog(
                    Messages.CompileResultMessage + "\r\n" + str,
                    Messages.CompileResultTitle,
                    MessageBoxIcon.None
                    );
                retCompile = true;
            }
            else
            {
                C_Compile_OK = false;
            }
            return retCompile;
        }

        CommandStates IProgramCompileCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }
        #endregion

        #region IProgramDownloadCommand メンバ

        void IProgramDownloadCommand.Execute()
        {
            DownLoadDialog dd = new DownLoadDialog();

            DialogResult dr = DialogResult.OK;

            if (dr == DialogResult.OK)
            {
                // Without a successful compile since the last reset, the download stops here with
                // a message.
                if (C_Compile_OK == false)
                {
                    //ダウンロードするにはコンパイルを行ってくだい。
                    MessageBox.Show(Messages.CompileIsntExecuted, Strings.DataTitle);
                    return;
                }

                // A fresh GUID string tags this download request.
                Guid guid = Guid.NewGuid();
                string id = guid.ToString();

                // A copy of the compiled data is handed over, not prgCommon.PrgCodeData itself.
                bool resultBegin = mIMotorProgrammingInfo.DownloadProgram(id, prgCommon.copyPrgCodeData(prgCommon.PrgCodeData));
                if (resultBegin)
                {
                    // ダウンロード中です
                    var dialog = new ProgressDialog(Device, this, Messages.ProgramDownloading, 1);
                    DialogResult result = dialog.ShowDialog();
                    // Cancelling the progress dialog returns without calling
                    // DownloadProgramEnding.
                    if (result == DialogResult.Cancel)
                    {
                        return;
                    }

                    mIMotorProgrammingInfo.DownloadProgramEnding(result);
                }
                else
                {
                    MessageBox.Show(Messages.DownloadFailed, Strings.DataTitle);
                }
            }
        }

        CommandStates IProgramDownloadCommand.GetCommandState()
        {
            // Download is enabled only when the device is connected, its status is Ready, and it
            // reports program support.
            if (false == mDevice.IsConnected
                || Draviria.Integration.DeviceStatusTypes.Ready != mDevice.Status
                || false == mIMotorProgrammingInfo.CheckProgramSupport())
            {
                // 更新不可
                return CommandStates.Disabled;
            }
            // 更新可能
            return CommandStates.Enabled;
        }
        #endregion

        #region private メソッド

        /// <summary>
        /// Rebuilds PrgCodeData.UDatas from the data tabs, one UserData per tab in tab order, with
        /// tab i tied to DataTbl[i].
        /// </summary>
        private void UpdateUdata()
        {
            // UDATAを更新する
            //list クリア
            prgCommon.PrgCodeData.UDatas.Clear();

            string strparam;
            for (int i = 0; i < DataTabControl.TabCount; i++)         // タブの数
            {
                DataGridView grid = GetDataGridView(DataTabControl.TabPages[i]);
                UserData ud = new UserData();
                ud.name = DataTabControl.TabPages[i].Text;

                // Converts the variable's bit size to bytes, rounding up: 12 bits gives 12/8 = 1,
                // then 1*8 < 12 raises it to 2; 16 bits stays 2.
                prgCommon.programmingTbl.DataTbl[i].size
                    = (short)(prgCommon.programmingTbl.VariableTbl[prgCommon.programmingTbl.DataTbl[i].startCode].size / 8);
                if (prgCommon.programmingTbl.DataTbl[i].size * 8
                    < prgCommon.programmingTbl.VariableTbl[prgCommon.programmingTbl.DataTbl[i].startCode].size)
                {
                    prgCommon.programmingTbl.DataTbl[i].size++;
                }                
                // The signed flag is copied from the same variable entry that gives the size.
                prgCommon.programmingTbl.DataTbl[i].signedFlag
                    = prgCommon.programmingTbl.VariableTbl[prgCommon.programmingTbl.DataTbl[i].startCode].signedFlag;

                ud.size = prgCommon.programmingTbl.DataTbl[i].size;

                for (int cnt = 0; cnt < grid.RowCount; cnt++)        // 行
                {
                    // Column 2 holds each row's value; a null cell is treated as an empty string.
                    if (grid[2, cnt].Value != null)
                    {
                        strparam = grid[2, cnt].Value.ToString().Trim();
                    }
                    else
                    {
                        strparam = "";
                    }

                    double val;
                    // Text that CheckCDbl does not accept, including empty text, is stored as 0.0,
                    // so each grid row still adds one value.
                    bool ct = prgCommon.CheckCDbl(strparam, out val);
                    if (ct)
                    {
                        ud.dt.Add(val);
                    }
                    else
                    {
                        ud.dt.Add(0.0);
                    }
                }
                prgCommon.PrgCodeData.UDatas.Add(ud);
            }
        }


        /// <summary>
        /// プログラム行更新
        /// </summary>
        private void UpProgramLine()
        {
            // Recomputes the total line count the same way Compile does, without compiling, and
            // leaves prgCommon.gridView on the last task grid.
            prgCommon.PrgCodeInfo.PrgLine = 0;
            for (int task = 0; task < programGridViews.Count; task++)
            {
                ProgrammingEditorGridView grid = programGridViews[task];

                prgCommon.gridView = grid;

                prgCommon.PrgEditTask[task].PrgLine = (int)(short)grid.getEndLine();
                prgCommon.PrgCodeInfo.PrgLine += (short)prgCommon.PrgEditTask[task].PrgLine;
            }
        }

        #endregion private メソッド
    }
}
