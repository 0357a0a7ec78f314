/*
 * Prints the editor's program and data grids, and loads program code into those grids from an
 * import file or from uploaded code. Printing runs as a PrintDocument job. BeginPrint resets the
 * page cursors. Each PrintPage call then hands the current selected top-level tab to a callback,
 * which draws a header, a ruled table and as many visible rows as fit, and saves its task-tab and
 * row position in fields so the next page resumes there. Import reads the file, rewrites cells
 * listed in the string conversion table, asks the user to confirm each problem the check reports,
 * then writes the code into the task and data grids. Import and upload both resize the task tabs
 * to the incoming task count and clear the compiled flag.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.UIFramework;
using Draviria.IntegrationDomain;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.IntegrationUI;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingUI.Properties;
using Jigfdt;

namespace Draviria.MotorProgrammingUI {
    /// <summary>
    /// プログラムエディタ
    /// </summary>
    public partial class ProgrammingEditor : UserControl ,
                                                IToolboxCategoryProvider,
                                                IProgramEditorControl,
                                                IEditorControl,
                                                ITransactionProvider,
                                                IEditCommand,
                                                IEditCutCommand,
                                                IEditCopyCommand,
                                                IEditPasteCommand,
                                                IEditInsertCommand,
                                                IEditDeleteCommand,
                                                IEditFindCommand,
                                                IEditReplaceCommand,
                                                IFilePrintCommand,
                                                IProgramCommand,
                                                IProgramCompileCommand,
                                                IProgramDownloadCommand,
                                                IProgramUploadCommand,
                                                IProgramCompileDownloadCommand,
                                                IProgramPasswordSetCommand,
                                                IProgramSaveCommand,
                                                IProgramLoadCommand,
                                                IProgramClearCommand,
                                                IProgramRunCommand,
                                                IProgramContinueCommand,
                                                IProgramStopCommand,
                                                IProgramNewCommand,
                                                IProgramAddCommand,
                                                IProgramDelCommand,
                                                IProgramImportCommand,
                                                IProgramExportCommand,
                                                IJumpableUri
    {
        #region IFilePrintCommand メンバ
        // Print is shown only while the grid in the selected inner tab of the selected top-level
        // tab has keyboard focus; otherwise the command is hidden rather than disabled.
        CommandStates IFilePrintCommand.GetCommandState () {
            TabControl functionTabControl = GetTabControl(programTabControl.SelectedTab);
            DataGridView dataGridView = GetDataGridView(functionTabControl.SelectedTab);
            if (!dataGridView.Focused) {
                return CommandStates.Invisible;
            }
            return CommandStates.Enabled;
        }

        // Runs once per print job before the first page, so every job starts again from the first
        // top-level tab, the first task tab and row zero of both tables.
        private void printDocumentProgram_BeginPrint (object sender, System.Drawing.Printing.PrintEventArgs e) {
            mPrintExecuteInfos = new List<KeyValuePair<bool, PrintPageCallback>> ();

            // Entry index matches the top-level tab index used in PrintPage: entry 0 pairs the
            // first selection flag with the program printer, entry 1 pairs the second flag with
            // the data printer.
            mPrintExecuteInfos.Add (new KeyValuePair<bool, PrintPageCallback>(mPrintSelectedList[0], ProgramPrintPageCallback));
            mPrintExecuteInfos.Add (new KeyValuePair<bool, PrintPageCallback>(mPrintSelectedList[1], DataPrintPageCallback));
            
            // These five counters are the only state carried between PrintPage calls; the two
            // callbacks read and advance their own task-tab and row counters.
            mFunctionPrintTabNo = 0;
            mProgramPrntLine = 0;
            mProgramTaskTabNo = 0;
            mDataPrntLine = 0;
            mDataTaskTabNo = 0;
        }

        private void printDocumentProgram_PrintPage (object sender, System.Drawing.Printing.PrintPageEventArgs e) {
            // mFunctionPrintTabNo indexes both this list and programTabControl.TabPages, so the
            // two must stay in the same order.
            KeyValuePair<bool, PrintPageCallback> executeInfo = mPrintExecuteInfos[mFunctionPrintTabNo];
            // Skips unselected entries by moving to the next index; the loop stops as soon as the
            // index is still inside the tab count, even if that entry is also unselected, and the
            // Key check below then prints nothing on this page.
            while (executeInfo.Key == false) {
                mFunctionPrintTabNo ++;
                if (mFunctionPrintTabNo < programTabControl.TabCount) {
                    executeInfo = mPrintExecuteInfos[mFunctionPrintTabNo];
                    break;
                }
            }

            if (executeInfo.Key) {
                int prntSize = 8;
                // The font is created and disposed on every page; its point size of 8 also serves
                // as the spacing unit, so table rows are 16 units apart.
                using (System.Drawing.Font prntFnt = new System.Drawing.Font ("ＭＳ Ｐゴシック", prntSize, System.Drawing.FontStyle.Regular)) {
                    TabPage functionTabPage = programTabControl.TabPages[mFunctionPrintTabNo];
                    // The callback returns false when it has queued another page for the same
                    // top-level tab (it sets HasMorePages itself), and true when that tab is
                    // finished.
                    bool res = executeInfo.Value (e, prntFnt, prntSize, functionTabPage);
                    if (res) {
                        //プログラムを終了して次のプログラムを印刷
                        mFunctionPrintTabNo ++;
                        // After a finished tab, another page is requested only if the next tab
                        // exists and is selected; otherwise HasMorePages stays false and the job
                        // ends.
                        if (mFunctionPrintTabNo < programTabControl.TabCount) {
                            if (mPrintExecuteInfos[mFunctionPrintTabNo].Key) {
                                //データ設定画面を印刷する
                                e.HasMorePages = true;
                            }
                        }
                    }
                }
            }
        }

        // Prints one page of the program table for the task tab in mProgramTaskTabNo, starting at
        // row mProgramPrntLine. It returns false after filling a page or moving to the next task
        // tab, and true once the last task tab is done or no inner tab control or grid is found.
        private bool ProgramPrintPageCallback (System.Drawing.Printing.PrintPageEventArgs e, System.Drawing.Font prntFnt, int prntSize, TabPage functionTabPage) {
            string strOut = "";
            string buffer;
            int prntMaxLine;
            //プログラム設定
            int prntStarPos = 30;
            // x1 holds the pad width in characters passed to PadRight and x2 the column width in
            // page units; there are ten columns.
            int[] x1 = new int[10];
            int[] x2 = new int[10];
            x1[0] = 20; x2[0] =  50;
            x1[1] = 20; x2[1] =  50;
            x1[2] = 20; x2[2] =  75;
            x1[3] = 20; x2[3] =  75;
            x1[4] = 20; x2[4] =  75;
            x1[5] = 20; x2[5] =  75;
            x1[6] = 20; x2[6] =  75;
            x1[7] = 20; x2[7] =  75;
            x1[8] = 20; x2[8] =  75;
            x1[9] = 20; x2[9] = 100;

            int y1;
            int dy1 = 0;
            // dy1 is the table width: 50 + 50 + 7 × 75 + 100 = 725, so with the start position 30
            // the right border y1tmp lands at 755.
            foreach (int tmp in x2) {
                dy1 += tmp;
            }
            y1 = 50;
            int y2, y3, x1tmp, x1main, y1tmp, y2tmp;
            Brush brs = Brushes.Black;

            // Despite its name, y1tmp holds the right border x coordinate, and y2tmp holds the
            // running x position of the current column.
            TabControl functionTabControl = GetTabControl (functionTabPage);
            if (functionTabControl == null) {
                return true;
            }

            TabPage prgtbpg = functionTabControl.TabPages[mProgramTaskTabNo];
            DataGridView dgv = GetDataGridView (prgtbpg);
            if (dgv == null) {
                return true;
            }

            // Row zero means a fresh task tab: the page gets the device name, the current time
            // right-aligned, the program name, count and number, and the task tab title before the
            // table.
            if (mProgramPrntLine == 0) {
                //ページ開始
                strOut = DeviceNameLbl.Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, 50, 50);
                strOut = System.DateTime.Now.ToString ();
                // The time string is positioned so its right edge sits at 750, matching the
                // right-aligned program number at 755 below.
                e.Graphics.DrawString (strOut, prntFnt, brs, GetKeepRightX (e.Graphics, strOut, prntFnt, 750), 50);
                strOut = ProgramNameLbl.Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, 50, 64);
                strOut = ProgramNameTxt.Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, ProgramNameLbl.Size.Width + 50, 64);
                strOut = ProgramNumTxt.Text + ProgramNumUnitLbl.Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, 550, 64);
                strOut = ProgramNoLbl.Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, 630, 64);
                strOut = ProgramNoTxt.Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, GetKeepRightX (e.Graphics, strOut, prntFnt, 755), 64);
                strOut = functionTabControl.TabPages[mProgramTaskTabNo].Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, 50, 78);
                // Three 16-unit steps move the table header from y 50 to y 98, clearing the three
                // header lines printed at 50, 64 and 78.
                y1 += prntSize * 2;
                y1 += prntSize * 2;
                y1 += prntSize * 2;

                // A page that starts with the header block allows 63 rows; continuation pages skip
                // the header and allow 66.
                prntMaxLine = 63;

            } else {
               // ページ途中
                prntMaxLine = 66;
            }

            // Each row's box spans from half a unit above the text baseline to one and a half
            // units below: for y1 98 the lines are at 94 and 110, and x1main is 30 − 4 = 26.
            y2 = y1 - prntSize / 2;
            y3 = y1 + prntSize + prntSize / 2;
            x1main = prntStarPos - prntSize / 2;
            y1tmp = prntStarPos + dy1;
            x1tmp = x1main;

            e.Graphics.DrawLine (Pens.Black, x1main, y2, y1tmp, y2);

            y2tmp = prntStarPos;

            // The header row walks the grid's columns while data rows walk x2.Length, so both rows
            // use the same fixed widths from x1 and x2.
            for (int i = 0; i < dgv.Columns.Count; i++) {
                DataGridViewColumn column = dgv.Columns[i];
                strOut = column.HeaderText;
                // PadRight only adds trailing spaces for layout; the x position from x2 decides
                // where each column starts.
                buffer = strOut.PadRight (x1[i]);
                e.Graphics.DrawLine (Pens.Black, x1tmp, y2, x1tmp, y3);
                e.Graphics.DrawString (buffer, prntFnt, brs, y2tmp, y1);
                y2tmp += x2[i];
                x1tmp = y2tmp - prntSize / 2;
            }

            e.Graphics.DrawLine (Pens.Black, y1tmp, y2, y1tmp, y3);
            e.Graphics.DrawLine (Pens.Black, x1main, y3, y1tmp, y3);

            int gyocount = 0;

            if (dgv != null) {
                // The row limit is the program count typed in the editor, parsed as an integer,
                // not the grid's row count.
                int row = int.Parse (ProgramNumTxt.Text);
                for (int i = mProgramPrntLine; i < row; i++) {
                    // The counter advances for hidden rows too, so when a page fills, the next
                    // page resumes at the following row index and not the following visible row.
                    mProgramPrntLine ++;
                    if (dgv.Rows[i].Visible) {
                        y1 += prntSize * 2;
                        y2 = y1 - prntSize / 2;
                        y3 = y1 + prntSize + prntSize / 2;
                        x1main = prntStarPos - prntSize / 2;
                        y1tmp = prntStarPos + dy1;
                        x1tmp = x1main;
                        y2tmp = prntStarPos;

                        for (int j = 0; j < x2.Length; j++) {
                            e.Graphics.DrawLine (Pens.Black, x1tmp, y2, x1tmp, y3);
                            strOut = "" + dgv[j, i].Value;
                            buffer = strOut.PadRight (x1[j]);
                            e.Graphics.DrawString (buffer, prntFnt, brs, y2tmp, y1);
                            y2tmp += x2[j];
                            x1tmp = y2tmp - prntSize / 2;
                        }

                        e.Graphics.DrawLine (Pens.Black, y1tmp, y2, y1tmp, y3);
                        e.Graphics.DrawLine (Pens.Black, x1main, y3, y1tmp, y3);

                        gyocount ++;

                        // gyocount counts only printed rows; reaching the page limit requests
                        // another page and returns false with this task tab still current.
                        if (gyocount >= prntMaxLine) {
                            e.HasMorePages = true;
                            return false;
                        }
                    }
                }

                // When a task tab is exhausted and more task tabs remain, the next task tab starts
                // on a new page with its own header block, and the top-level tab is not yet
                // reported finished.
                if (mProgramTaskTabNo < functionTabControl.TabPages.Count - 1) {
                    mProgramTaskTabNo++;
                    mProgramPrntLine = 0;
                    e.HasMorePages = true;
                    return false;
                }
            }
            // Only the last task tab, or a missing tab control or grid, reports the top-level tab
            // as finished.
            return true;
        }

        // Prints one page of the data table in the same way as the program printer, but with four
        // columns, a 50-unit left margin, its own counters mDataTaskTabNo and mDataPrntLine, and
        // the grid's row count as the limit.
        private bool DataPrintPageCallback (System.Drawing.Printing.PrintPageEventArgs e, System.Drawing.Font prntFnt, int prntSize, TabPage functionTabPage) {
            string strOut = "";
            string buffer;
            int prntMaxLine;
            //データ設定
            int prntStarPos = 50;
            // Column widths 100, 240, 100 and 240 give a table width of 680, so the right border
            // is at 50 + 680 = 730 and the left border at 46.
            int[] x1 = new int[4];
            int[] x2 = new int[4];
            x1[0] = 20; x2[0] = 100;
            x1[1] = 20; x2[1] = 240;
            x1[2] = 20; x2[2] = 100;
            x1[3] = 20; x2[3] = 240;

            int y1;
            int dy1 = 0;
            foreach (int tmp in x2) {
                dy1 += tmp;
            }
            y1 = 50;
            int y2, y3, x1tmp, x1main, y1tmp, y2tmp;
            Brush brs = Brushes.Black;

            TabControl functionTabControl = GetTabControl (functionTabPage);
            if (functionTabControl == null) {
                return true;
            }

            TabPage prgtbpg = functionTabControl.TabPages[mDataTaskTabNo];
            DataGridView dgv = GetDataGridView (prgtbpg);
            if (dgv == null) {
                return true;
            }

            // The data header has two lines, at y 50 and 64, so the table header moves down by 32
            // units to y 82.
            if (mDataPrntLine == 0) {
                //ページ開始
                strOut = DeviceNameLbl.Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, 50, 50);
                strOut = System.DateTime.Now.ToString ();
                e.Graphics.DrawString (strOut, prntFnt, brs, GetKeepRightX (e.Graphics, strOut, prntFnt, 750), 50);
                strOut = functionTabControl.TabPages[mDataTaskTabNo].Text;
                e.Graphics.DrawString (strOut, prntFnt, brs, 50, 64);
                y1 += prntSize * 2;
                y1 += prntSize * 2;

                // One header line fewer than the program page leaves room for 64 rows on a first
                // page; continuation pages again allow 66.
                prntMaxLine = 64;

            } else {
               // ページ途中
                prntMaxLine = 66;
            }

            y2 = y1 - prntSize / 2;
            y3 = y1 + prntSize + prntSize / 2;
            x1main = prntStarPos - prntSize / 2;
            y1tmp = prntStarPos + dy1;
            x1tmp = x1main;

            e.Graphics.DrawLine (Pens.Black, x1main, y2, y1tmp, y2);

            y2tmp = prntStarPos;

            for (int i = 0; i < dgv.Columns.Count; i++) {
                DataGridViewColumn column = dgv.Columns[i];
                strOut = column.HeaderText;
                buffer = strOut.PadRight (x1[i]);
                e.Graphics.DrawLine (Pens.Black, x1tmp, y2, x1tmp, y3);
                e.Graphics.DrawString (buffer, prntFnt, brs, y2tmp, y1);
                y2tmp += x2[i];
                x1tmp = y2tmp - prntSize / 2;
            }

            e.Graphics.DrawLine (Pens.Black, y1tmp, y2, y1tmp, y3);
            e.Graphics.DrawLine (Pens.Black, x1main, y3, y1tmp, y3);

            int gyocount = 0;

            if (dgv != null) {
                // Here every grid row is a candidate, but hidden rows are skipped while still
                // advancing mDataPrntLine.
                for (int i = mDataPrntLine; i < dgv.Rows.Count; i++) {
                    mDataPrntLine ++;
                    if (dgv.Rows[i].Visible) {
                        y1 += prntSize * 2;
                        y2 = y1 - prntSize / 2;
                        y3 = y1 + prntSize + prntSize / 2;
                        x1main = prntStarPos - prntSize / 2;
                        y1tmp = prntStarPos + dy1;
                        x1tmp = x1main;
                        y2tmp = prntStarPos;

                        for (int j = 0; j < x2.Length; j++) {
                            e.Graphics.DrawLine (Pens.Black, x1tmp, y2, x1tmp, y3);
                            strOut = "" + dgv[j, i].Value;
                            buffer = strOut.PadRight (x1[j]);
                            e.Graphics.DrawString (buffer, prntFnt, brs, y2tmp, y1);
                            y2tmp += x2[j];
                            x1tmp = y2tmp - prntSize / 2;
                        }

                        e.Graphics.DrawLine (Pens.Black, y1tmp, y2, y1tmp, y3);
                        e.Graphics.DrawLine (Pens.Black, x1main, y3, y1tmp, y3);

                        gyocount ++;

                        if (gyocount >= prntMaxLine) {
                            e.HasMorePages = true;
                            return false;
                        }
                    }
                }

                // Same hand-over as the program printer: the next data task tab starts on a new
                // page at row zero.
                if (mDataTaskTabNo < functionTabControl.TabPages.Count - 1) {
                    mDataTaskTabNo++;
                    mDataPrntLine = 0;
                    e.HasMorePages = true;
                    return false;
                }

            }

            return true;
        }
        #endregion

        // Returns the first direct child of the page that is a TabControl, or null when there is
        // none; nested controls are not searched.
        private TabControl GetTabControl(TabPage tabPage) {
            TabControl tabControl = null;
            foreach (Control ctrl in tabPage.Controls) {
                tabControl = ctrl as TabControl;
                if (tabControl != null) {
                    break;
                }
            }
            return tabControl;
        }

        // Returns the first direct child of the page that is a DataGridView, or null; callers in
        // this file use it for both task and data tabs.
        private DataGridView GetDataGridView(TabPage tabPage) {
            DataGridView dataGridView = null;

            foreach (Control ctrl in tabPage.Controls) {
                dataGridView = ctrl as DataGridView;
                if (dataGridView != null) {
                    break;
                }
            }
            return dataGridView;
        }

        /// <summary>
        /// プログラムエディタグリッドビューを取得する。
        /// </summary>
        private ProgrammingEditorGridView GetProgrammingEditorGridView (TabPage tabPage) {
            // Same first-match search as GetDataGridView, but only for the
            // ProgrammingEditorGridView type.
            ProgrammingEditorGridView ret = null;

            foreach (Control ctrl in tabPage.Controls) {
                ret = ctrl as ProgrammingEditorGridView;
                if (ret != null) {
                    break;
                }
            }
            return ret;
        }

        // Returns the x at which the string must start so that its measured width ends exactly at
        // rightX, for example 750 − 120 = 630 for a 120-unit-wide string.
        private float GetKeepRightX (System.Drawing.Graphics graphics, string data, System.Drawing.Font font, float rightX) {
            return rightX - graphics.MeasureString (data, font).Width;
        }
        /// <summary>
        /// プログラムコードをインポートする
        /// </summary>
        private bool ImportProgrammingCode(string filePath) {
            // Imports a program file into the editor. It returns false if the file cannot be read,
            // if the path is null, or if the user declines any reported problem, and true after
            // the grids, names and tool version are updated.
            ImportInfo import;  // インポートするプログラムコードの情報
            string Caption = Strings.ProgramEditorCaption;

            if (filePath != null) {
                // The file is read first with the flag set to true and, only if that fails, again
                // with false; an error is shown only when both attempts fail.
                if (!this.GetImportProgrammingCode(filePath, true, out import)) {
                    if (!this.GetImportProgrammingCode(filePath, false, out import)) {
                        MessageBox.Show(Messages.EMsg_Check_NG, Caption, MessageBoxButtons.OK);
                        return false;
                    }    
                }

                // 座標変換文字列の変換
                this.ChangeImportProgramString(import);

                // プログラムメモリ不足、ローカル変数が範囲外、バージョン、タブ初期化チェック
                Int32 ret_value;
                // The check result is a bit mask; each set bit is shown as its own Yes/No
                // question, in the order 1, 2, 4, 8, and the first No aborts the import before any
                // grid is changed.
                ret_value = this.ImportProgrammingCodeCheck(import);
                if (ret_value != 0) {
                    DialogResult result;

                    // Bit 0x0001: after the user agrees, surplus tasks are dropped from the end so
                    // at most TaskMax remain.
                    if ((ret_value & 0x0001) == 0x0001) {
                        result = MessageBox.Show(Messages.EMsg_ProgramTab_NG + Messages.ImportCheck, Caption, MessageBoxButtons.YesNo);
                        if (result != DialogResult.Yes) {
                            return false;
                        }
                        //プログラムエリア分以上のtask分を削除する。
                        if (this.prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax < import.impPrg.Count) {
                            // For example, with TaskMax 8 and 10 imported tasks the loop removes
                            // indices 9 and 8, leaving tasks 0–7.
                            for (int cnt = import.impPrg.Count - 1; this.prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax <= cnt; cnt--) {
                                import.impPrg.RemoveAt(cnt);
                            }
                        }
                    }
                    // Bits 0x0002, 0x0004 and 0x0008 only ask for confirmation; the imported data
                    // is not changed for them.
                    if ((ret_value & 0x0002) == 0x0002) {
                        result = MessageBox.Show(Messages.EMsg_DataTab_NG + Messages.ImportCheck, Caption, MessageBoxButtons.YesNo);
                        if (result != DialogResult.Yes) {
                            return false;
                        }
                    }
                    if ((ret_value & 0x0004) == 0x0004) {
                        result = MessageBox.Show(Messages.EMsg_TabData_NG + Messages.ImportCheck, Caption, MessageBoxButtons.YesNo);
                        if (result != DialogResult.Yes) {
                            return false;
                        }
                    }
					if ((ret_value & 0x0008) == 0x0008)
					{
						result = MessageBox.Show(Messages.EMsg_Variable_NG + Messages.ImportCheck, Caption, MessageBoxButtons.YesNo);
						if (result != DialogResult.Yes)
						{
							return false;
						}
					}
                }
               
                // プログラムコードのディスプレイ反映
                this.DisplayImportProgrammingCode(import);

                //プログラム名、ラベル名、サブルーチン名を設定
                this.prgCommon.setLabelName();
                this.prgCommon.setSubName();
                // This call comes before PrgCodeInfo.ToolVer is overwritten, so at that moment the
                // stored version is still the one held before the import.
                this.CheckVersionAndDoNecessary(import.ToolVer);

                //ツールバージョン合わせ込み
                this.prgCommon.PrgCodeInfo.ToolVer = import.ToolVer;

            } else {
                // A null path is treated like an unreadable file.
                MessageBox.Show(Messages.EMsg_Check_NG, Caption, MessageBoxButtons.OK);
                return false;
            }
            return true;
        }

        /// <summary>
        /// インポートしたプログラムの「文字列変換テーブル」に該当する
        /// 文字列をツールバージョンに合うように変換する。
        /// </summary>
        /// <param name="import">インポート情報</param>
        private void ChangeImportProgramString(ImportInfo import) {
            // 文字列変換テーブルが存在しない場合は、なにもしない
            if (this.prgCommon.programmingTbl.ImpChangeStringTbl == null) {
                return;
            }
            // 文字列変換テーブルの長さが0以下の場合は、なにもしない
            if (this.prgCommon.programmingTbl.ImpChangeStringTbl.Count <= 0) {
                return;
            }
            // Visits every cell of every imported program row and tests it against each entry of
            // the conversion table.
            for(int i=0 ;i<import.impPrg.Count;i++) {
                for (int j = 0; j < import.impPrg[i].impPrgTbl.Count; j++) {
                    for (int k = 0; k < import.impPrg[i].impPrgTbl[j].prg.Length; k++) {
                        // 対象行かどうかを判定
                        for (int  m= 0; m < this.prgCommon.programmingTbl.ImpChangeStringTbl.Count; m++) {
                            // 念のため、ヘッダ部含めて揃え込む。
                            bool flg = false;
                            int n;
                            for (n = 0; n < this.prgCommon.programmingTbl.ImpChangeStringTbl[m].line.Count; n++)
                            {
                                // Each entry lists the row-text positions it applies to, and array
                                // column k matches a listed value plus 2; for example a listed
                                // value of 3 applies to column 5.
                                if (k == this.prgCommon.programmingTbl.ImpChangeStringTbl[m].line[n] + 2) {
                                    flg = true;
                                    break;
                                }
                            }
                            if (flg)
                            {
                                // Comparison ignores surrounding whitespace on both sides, and the
                                // stored replacement is trimmed as well.
                                if (import.impPrg[i].impPrgTbl[j].prg[k].Trim() == this.prgCommon.programmingTbl.ImpChangeStringTbl[m].TargetStr.Trim()) {
                                    import.impPrg[i].impPrgTbl[j].prg[k] = this.prgCommon.programmingTbl.ImpChangeStringTbl[m].ChangeStr.Trim();
                                    // Once a cell has been replaced no later table entry is tried
                                    // on it, so a replaced value is never converted a second time.
                                    break;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// プログラムコードのファイルを比較する
        /// </summary>
        private bool ImportProgrammingCodeSameCheck(string filePath, PrgCodeDataTbl prgcode) {
            // Compares the header of an import file with the given program code record, returning
            // true only when all seven fields match; a null path or an unreadable file gives
            // false.
            bool check = false;
            // The byte fields of the record are decoded with this encoding, then trimmed before
            // being compared with the trimmed strings from the file.
            System.Text.Encoding encoding = ProgrammingCommon.EncodingInv;

            if (filePath != null) {
                ImportInfo import;  // インポートするプログラムコードの情報
                if (!this.GetImportProgrammingCode(filePath, true, out import))
                {
                    if (!this.GetImportProgrammingCode(filePath, false, out import))
                    {
                        return false;
                    }
                }
                // prgSizeB is read as a 32-bit integer from its first four bytes using the
                // machine's byte order.
                if(encoding.GetString(prgcode.PrgNameB).Trim() == import.PrgName.Trim() &&
                    encoding.GetString(prgcode.PrgNumB).Trim() == import.PrgNum.Trim() &&
                    encoding.GetString(prgcode.ToolNameB).Trim() == import.ToolName.Trim() &&
                    encoding.GetString(prgcode.ToolVerB).Trim() == import.ToolVer.Trim() &&
                    encoding.GetString(prgcode.EdStartTimeB).Trim() == import.EdStartTime.Trim() &&
                    encoding.GetString(prgcode.EdRenewTimeB).Trim() == import.EdRenewTime.Trim() &&
                    BitConverter.ToInt32(prgcode.prgSizeB, 0) == import.prgSize) {
                    check = true;
                }
            } else {
                return false;
            }
            return check;
        }

        /// <summary>
        /// プログラムコードをディスプレイに反映する
        /// </summary>
        private void DisplayImportProgrammingCode(ImportInfo import) {
            // Writes imported code into the editor. The program number and name go first, the task
            // tabs are resized, each task grid is filled and padded, then the data grids are
            // filled and the compiled flag is cleared.
            ProgramNoTxt.Text = import.PrgNum;
            ProgramNameTxt.Text = import.PrgName;

            int i;
            //タブ数を取得し、合わせ込む
            if (TaskTabControl.TabCount < import.impPrg.Count) {
                //追加
                for (i = TaskTabControl.TabCount ; i < import.impPrg.Count; i++) {
                    // Tabs are added until the count matches the import; when there are too many,
                    // they are removed from the last one downwards.
                    programTaskAdd();
                }
            } else if (TaskTabControl.TabCount > import.impPrg.Count) {
                //削除
                for (i = TaskTabControl.TabCount -1; import.impPrg.Count <= i; i--) {
                    programTaskDel(i);
                }
            }
            DataGridView dgv;
            // After resizing, the task tab count equals import.impPrg.Count, so every imported
            // task has a tab with a grid.
            for (i = 0; i < import.impPrg.Count; i++) {
                dgv = this.GetDataGridView(this.TaskTabControl.TabPages[i]);
                // The current cell is moved to the top-left before any values are written to the
                // grid.
                dgv.CurrentCell = dgv[0, 0];
				//プログラム情報
				for (int j = 0; j < import.impPrg[i].impPrgTbl.Count; j++) {
					// 行番は表示しないので、2列目から表示する
					for (int h = 1; h < import.impPrg[i].impPrgTbl[0].prg.Length; h++) {
						// Column 0 holds the row number and is skipped. A cell is written only
						// when its value changes, and an empty imported string leaves a null cell
						// null, so unchanged cells are not touched.
						if (dgv[h, j].Value != null) {
							if (dgv[h, j].Value.ToString() != import.impPrg[i].impPrgTbl[j].prg[h]) {
								dgv[h, j].Value = import.impPrg[i].impPrgTbl[j].prg[h];
							}
						} else {
							if (import.impPrg[i].impPrgTbl[j].prg[h] != "") {
								dgv[h, j].Value = import.impPrg[i].impPrgTbl[j].prg[h];
							}
						}
					}
				}
                // If the editor previously had more lines in this task than the import provides,
                // the extra rows are blanked. For example, 20 imported rows against a PrgLine of
                // 25 clears rows 20–24.
                if (import.impPrg[i].impPrgTbl.Count < this.prgCommon.PrgEditTask[i].PrgLine) {
                    for (int j = import.impPrg[i].impPrgTbl.Count; j < this.prgCommon.PrgEditTask[i].PrgLine; j++) {
                        // The number of columns to clear is taken from the first imported row, so
                        // this step expects at least one imported row.
                        for (int s = 1; s < import.impPrg[i].impPrgTbl[0].prg.Length; s++) {
                            if (dgv[s, j].Value != null) {
                                if (dgv[s, j].Value.ToString() != "") {
                                    dgv[s, j].Value = "";
                                }
                            }
                        }
                    }
                }
				
                // Called once per task after all its cells are written, whether or not rows were
                // blanked.
                this.EndLineUpdate(i);
            }

            // 未編集状態にするためにタブを切り替える
            this.TaskTabControl.SelectedIndex = 0;
			// データ情報
			for (i = 0; i < DataTabControl.TabCount; i++) {
                // Data tabs are filled only up to the smaller of the tab count and the imported
                // data block count; tabs beyond that keep their values.
                if (i >= import.impData.Count) {
                    break;
                }
                dgv = this.GetDataGridView(this.DataTabControl.TabPages[i]);
               // 最大数を超えたデータも取得してしまうので、最大数で抑える
                for (int j = 0; j < import.impData[i].impDataTbl.Count; j++) {
                    // Rows beyond the configured maximum for this data table are ignored even if
                    // the file contains them.
                    if (j >= this.prgCommon.programmingTbl.DataTbl[i].num) {
                        break;
                    }

                    // As for program rows, column 0 is skipped and columns from 1 up are copied
                    // directly.
                    for (int k = 1; k < import.impData[i].impDataTbl[j].data.Length; k++) {
                        dgv[k, j].Value = import.impData[i].impDataTbl[j].data[k];
                    }
                }
            }
            //コンパイル状態をOFFする。
            C_Compile_OK = false;
        }

        /// <summary>
        /// ディスプレイにプログラムコードを表示する
        /// </summary>
        private bool DisplayUploadProgrammingCode() {
			// プログラムタスク数最大個数合わせ込み
			int i;
			// Shows uploaded code in the grids. Task tabs are first matched to the uploaded code
			// block count, removing from the end or adding as needed.
			if (prgCommon.ULPrgCodeData.CDatas.Count < TaskTabControl.TabCount) {
				//削除
				for (i = TaskTabControl.TabCount - 1; prgCommon.ULPrgCodeData.CDatas.Count <= i; i--) {
					programTaskDel(i);
				}
			} else if (prgCommon.ULPrgCodeData.CDatas.Count > TaskTabControl.TabCount) {
				//追加
                for (i = TaskTabControl.TabCount; i < prgCommon.ULPrgCodeData.CDatas.Count; i++) {
					programTaskAdd();
                }
            }

			// プログラムコードのデタブ
			for (i = 0; i < prgCommon.ULPrgCodeData.CDatas.Count; i++) {
				bool ret_value = this.prgCommon.DeCompileCode((DataGridView)this.programGridViews[i], i);
				if (ret_value) {
					this.EndLineUpdate(i);
				} else {
					// The first failing task stops the method. Earlier tasks have already been
					// rewritten and later ones are left as they were, and the compiled flag stays
					// unchanged.
					return false;
				}
			}

			// データ情報
			DataGridView dgv;
            for (i = 0; i < DataTabControl.TabCount; i++) {
                dgv = this.GetDataGridView(this.DataTabControl.TabPages[i]);
                // Every data tab reads the uploaded data block at the same index, so UDatas must
                // have an entry for each data tab.
                for (int j = 0; j < this.prgCommon.ULPrgCodeData.UDatas[i].dt.Count; j++) {
                    // Columns 1 and 2 both receive the uploaded value, and every column from 3
                    // onward is cleared to an empty string.
                    dgv[1, j].Value = this.prgCommon.ULPrgCodeData.UDatas[i].dt[j];
                    dgv[2, j].Value = this.prgCommon.ULPrgCodeData.UDatas[i].dt[j];
                    for (int k = 3; k < dgv.ColumnCount; k++) {
                        dgv[k, j].Value = "";
                    }
                }
            }

            //コンパイル状態をOFFする。
            C_Compile_OK = false;
			// Reached only when every task was rebuilt; the compiled flag has just been cleared so
			// the shown code must be compiled again.
			return true;
		}
  }
}
