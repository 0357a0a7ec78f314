/*
 * Reads a comma-separated program file into an ImportInfo, checks it against the data tab grids,
 * writes the program out as text, and implements the grid edit commands (cut, copy, paste, insert,
 * delete, find) for the task tab that is selected inside the selected program tab. Import is done
 * in two steps: GetImportProgrammingCode parses header lines, task rows and data rows, and
 * ImportProgrammingCodeCheck then compares the result with what the data tabs hold. Every edit
 * command resolves its grid the same way, through GetTabControl on programTabControl.SelectedTab
 * and then the selected task page. Each edit command ends by calling EndLineUpdate for
 * TaskTabControl.SelectedIndex and clearing programGridView.EditStatus, and all but copy then call
 * currentCellChanged. Each GetCommandState reports Enabled only while the resolved grid has focus,
 * and insert also needs program tab 0. The find part resets per-tab search state before it opens a
 * modeless search dialog.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.FileIO;

using Syritia.ObjectStore;
using Syritia.Components;
using Syritia.UIFramework;
using Syritia.ObjectStore.Transactions;
using Draviria.IntegrationUI;
using Draviria.IntegrationUI.Properties;
using Draviria.IntegrationData;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.IntegrationViews.Transactions;

using Draviria.DeviceContainer;
using Draviria.MotorProgrammingData;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingUI.FindReplace;

namespace Draviria.MotorProgrammingUI
{
    public partial class ProgrammingEditor : UserControl, IToolboxCategoryProvider, IProgramEditorControl
                                    , IEditorControl, ITransactionProvider, IEditCommand
                                    , IEditCutCommand, IEditCopyCommand, IEditPasteCommand
                                    , IEditInsertCommand, IEditDeleteCommand, IEditFindCommand, IEditReplaceCommand
                                    , IFilePrintCommand, IProgramCommand, IProgramCompileCommand
                                    , IProgramDownloadCommand, IProgramUploadCommand, IProgramCompileDownloadCommand
                                    , IProgramPasswordSetCommand, IProgramSaveCommand, IProgramLoadCommand
                                    , IProgramClearCommand, IProgramRunCommand, IProgramContinueCommand
                                    , IProgramStopCommand, IProgramNewCommand, IProgramAddCommand
                                    , IProgramDelCommand, IProgramImportCommand, IProgramExportCommand
                                    , IJumpableUri
    {
        #region 【プログラム ファイル インポート】

        /// <summary>
        /// 【プログラム ファイル インポート】
        /// プログラム ファイルを入力 インポート情報に格納します。
        /// </summary>
        /// <param name="filePath">入力ファイルパス。</param>
        /// <param name="import">プログラム ファイル インポート情報。</param>
        /// <returns>
        /// True：正常に入力した。
        /// False：入力エラー。
        /// </returns>
        private bool GetImportProgrammingCode(string filePath, bool md, out ImportInfo import)
        {
            //【プログラム ファイル インポート】のコーディングは「Microsoft.VisualBasic;Microsoft.VisualBasic.FileIO」を参照しています。
            int ii;
            // Holds the text before '(' in the first field of the current data group's rows; a
            // different prefix on a later data row starts a new ImportDataTbl.
            string vStrBuf;
            // Fields of the row just read by ReadFields, with quoting already handled by the
            // parser.
            string[] vStrSplitBuf;
            // Receives the number parsed by CheckCDbl; only its value after a successful parse is
            // used.
            double vDblBuf;
            // Declared outside the try block so the catch block can close the parser if reading
            // throws.
            TextFieldParser vFileObj = null;
            import = null;

            // A null path returns false at once, and import stays null.
            if (filePath != null)
            {
                // Any exception while reading returns false, and import may then be left partly
                // filled.
                try
                {
                    import = new ImportInfo();
                    // Set by a row that is neither a task row, a data row nor a two-field marker;
                    // it makes the method fail only when a task row is read after it.
                    bool inError = false;          // プログラム ファイル インポート エラー状態フラグ（エラーならtrue）
                    ImportProgramTbl impProgram = null;		// プログラム ファイル インポート プログラムタスク情報格納テーブル
                    ImportDataTbl impData = null;			// プログラム ファイル インポート データテーブル
                    ImportProgramInfo impPrgTbl = null;       // プログラム ファイル インポート プログラムタスク情報格納テーブル
                    ImportDataInfo impDataTbl = null;         // プログラム ファイル インポート データテーブル
                    // Reads with Encoding.Default, so the file must be in the encoding that
                    // Encoding.Default gives on this machine.
                    vFileObj = new TextFieldParser(filePath, Encoding.Default);

                    // Delimited mode with a comma delimiter lets ReadFields split each row and
                    // handle quoted fields.
                    vFileObj.TextFieldType = FieldType.Delimited;
                    vFileObj.SetDelimiters(",");

                    // With md false the header is fixed: name, tool name, tool version, edit start
                    // time, edit renew time, device type, size, line count, data sum and code sum,
                    // one per line in that order, then one blank line. The two sums are hex text:
                    // "&H" is put in front before strToShort, and the result is cast to ushort.
                    if (md == false)
                    {
                        //プログラムファイル情報読込
                        import.PrgName = parserReadLine(vFileObj);

                        //プログラム名が16バイトを超える場合16バイト分で切る
                        if (prgCommon.LenB(import.PrgName) > 16)
                        {
                            import.PrgName = prgCommon.MidB(import.PrgName, 1, 16);
                        }

                        import.ToolName = parserReadLine(vFileObj);
                        import.ToolVer = parserReadLine(vFileObj);
                        import.EdStartTime = parserReadLine(vFileObj);
                        import.EdRenewTime = parserReadLine(vFileObj);
                        import.DeviceType = parserReadLine(vFileObj);
                        import.prgSize = prgCommon.strToInt(parserReadLine(vFileObj));
                        import.PrgLine = prgCommon.strToShort(parserReadLine(vFileObj));
                        import.DataSum = (ushort)prgCommon.strToShort("&H" + parserReadLine(vFileObj));
                        import.CodeSum = (ushort)prgCommon.strToShort("&H" + parserReadLine(vFileObj));

                        //空行読み飛ばし
                        parserReadLine(vFileObj);
                    }
                    else
                    {
                        //プログラムファイル情報読込
                        if (prgCommon.programmingTbl.ProgramSettingTbl.prgName.csvFlag)
                        {
                            import.PrgName = parserReadLine(vFileObj);
                            #region 【プログラム ファイル インポート】

                            //プログラム名が16バイトを超える場合16バイト分で切る
                            if (prgCommon.LenB(import.PrgName) > 16)
                            {
                                import.PrgName = prgCommon.MidB(import.PrgName, 1, 16);
                            }

                            #endregion
                        }
                        else
                        {
                            import.PrgName = "";
                        }
                        // With md true each header line is read only when its csvFlag in
                        // ProgramSettingTbl is set; otherwise the field gets "" or 0 and no line
                        // is used. The flags must match the file exactly, since one missing line
                        // shifts every later field.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.monitorNo.csvFlag)
                        {
                            import.PrgNum = parserReadLine(vFileObj);
                        }
                        else
                        {
                            import.PrgNum = "";
                        }
                        // Same pattern for the tool name: read when the flag is set, otherwise "".
                        if (prgCommon.programmingTbl.ProgramSettingTbl.sftName.csvFlag)
                        {
                            import.ToolName = parserReadLine(vFileObj);
                        }
                        else
                        {
                            import.ToolName = "";
                        }
                        // Same pattern for the tool version.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.sftVersion.csvFlag)
                        {
                            import.ToolVer = parserReadLine(vFileObj);
                        }
                        else
                        {
                            import.ToolVer = "";
                        }
                        // Same pattern for the edit start time.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.startDate.csvFlag)
                        {
                            import.EdStartTime = parserReadLine(vFileObj);
                        }
                        else
                        {
                            import.EdStartTime = "";
                        }
                        // Same pattern for the edit renew time.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.changeDate.csvFlag)
                        {
                            import.EdRenewTime = parserReadLine(vFileObj);
                        }
                        else
                        {
                            import.EdRenewTime = "";
                        }
                        // Same pattern for the device type.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.typeName.csvFlag)
                        {
                            import.DeviceType = parserReadLine(vFileObj);
                        }
                        else
                        {
                            import.DeviceType = "";
                        }
                        // The size is parsed by strToInt when present, otherwise 0.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.prgSize.csvFlag)
                        {
                            import.prgSize = prgCommon.strToInt(parserReadLine(vFileObj));
                        }
                        else
                        {
                            import.prgSize = 0;
                        }
                        // The line count is parsed by strToShort when present, otherwise 0.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.prgLine.csvFlag)
                        {
                            import.PrgLine = prgCommon.strToShort(parserReadLine(vFileObj));
                        }
                        else
                        {
                            import.PrgLine = 0;
                        }
                        // When present, the data sum is read as hex through the "&H" prefix, as in
                        // the fixed header; otherwise it is 0.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.dataSUM.csvFlag)
                        {
                            import.DataSum = (ushort)prgCommon.strToShort("&H" + parserReadLine(vFileObj));
                        }
                        else
                        {
                            import.DataSum = 0;
                        }
                        // When present, the code sum is read as hex in the same way; otherwise it
                        // is 0.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.prgSUM.csvFlag)
                        {
                            import.CodeSum = (ushort)prgCommon.strToShort("&H" + parserReadLine(vFileObj));
                        }
                        else
                        {
                            import.CodeSum = 0;
                        }

                        //空行読み飛ばし
                        parserReadLine(vFileObj);
                        // When saveDate is flagged, one more line after the blank line is read and
                        // thrown away, so reading of rows starts after it.
                        if (prgCommon.programmingTbl.ProgramSettingTbl.saveDate.csvFlag)
                        {
                            // The value is not kept; the call only moves the parser past the line.
                            parserReadLine(vFileObj);
                        }
                    }
                    //プログラムとデータ編集情報読込
                    vStrBuf = "";
                    // Parser state: 0 before any section, 1 while task rows are read, 2 once data
                    // rows start. Task rows are only accepted while the state is not 2, so after
                    // the first data row every later row is read as data.
                    int vState = 0;
                    // Row number from the first field of the latest numeric row with more than two
                    // fields.
                    short vDataNo = 0;
                    // The row number seen before vDataNo. Task rows are accepted only while the
                    // numbers rise, or while both numbers are still 0.
                    short vDataNoNext = 0;

                    // Header lines were read raw with parserReadLine; from here on each row is
                    // read as fields until the parser reports no more data.
                    while (vFileObj.EndOfData == false)
                    {
                        // ReadFields returns the fields of the next row; a null result is ignored
                        // below.
                        vStrSplitBuf = vFileObj.ReadFields();
                        // Only rows that the parser returned are handled; a null row is skipped.
                        if (vStrSplitBuf != null)
                        {

                            #region 【プログラム ファイル インポート】
                            #region aciiファイルプログラムにDataST記載がない場合対応

                            //フィールド数が３つ以上で「&8〜の16進数」「16進数→10進数」→DataNO
                            if (2 < vStrSplitBuf.Length && prgCommon.CheckCDbl(vStrSplitBuf[0].ToString(), out vDblBuf))
                            {
                                // The old number is kept before the new one is read. For example,
                                // rows numbered 4 then 5 give vDataNoNext 4 and vDataNo 5, so the
                                // task test below passes; a row numbered 1 after 5 gives 5 and 1,
                                // so it fails.
                                vDataNoNext = vDataNo;
                                // strToShort parses the same first field that CheckCDbl has just
                                // accepted as a number.
                                vDataNo = prgCommon.strToShort(vStrSplitBuf[0]);
                            }

                            //プログラムタスク情報読込
                            if (vState != 2 && 10 <= vStrSplitBuf.Length)
                            {
                                // A wide row is a task row only when numbering is still at its
                                // start (both 0) or has risen. A wide row that fails this test is
                                // not dropped: it has at least 4 fields, so it falls through to
                                // the data branch and switches the state to 2.
                                if ((vDataNo == 0 && vDataNoNext == 0) || vDataNoNext < vDataNo)
                                {
                                    // Marks that task rows have begun, so a later two-field marker
                                    // row with value 4 can switch to the data section.
                                    vState = 1;
                                    // An error row seen before this task row makes the whole
                                    // import fail here.
                                    if (inError == true)
                                    {
                                        // The parser is closed and cleared before the early
                                        // return, so the catch block has nothing left to close.
                                        vFileObj.Close();
                                        vFileObj = null;
                                        // Returns false while import may already hold tasks parsed
                                        // before the error.
                                        return false;
                                    }

                                    // A task-width row whose first field is not numeric is skipped
                                    // by the continue below and is not stored.
                                    if (prgCommon.CheckCDbl(vStrSplitBuf[0], out vDblBuf))
                                    {
                                        // A row numbered 1 opens a new task. After a marker with
                                        // value 10 or more resets numbering to 0, the next row
                                        // numbered 1 passes the rising-number test and starts the
                                        // next task.
                                        if (vDblBuf == 1d)
                                        {
                                            // The new task table is added to import.impPrg at
                                            // once, so its rows are appended in file order.
                                            impProgram = new ImportProgramTbl();
                                            import.impPrg.Add(impProgram);
                                        }
                                        // A task row that comes before any row numbered 1 has no
                                        // task to join, so the import fails.
                                        if (impProgram == null)
                                        {
                                            // The parser is closed and cleared before returning
                                            // false.
                                            vFileObj.Close();
                                            vFileObj = null;
                                            // Returns false; import may already hold parts parsed
                                            // earlier.
                                            return false;

                                        }

                                        // A new ImportProgramInfo is made for each task row, so no
                                        // row shares field storage with another.
                                        impPrgTbl = new ImportProgramInfo();	// インポート【プログラムタスク情報格納】メモリ確保

                                        // Copies fields by position up to the length of prg. Extra
                                        // fields are dropped, and slots beyond the row's field
                                        // count keep what ImportProgramInfo sets them to.
                                        for (ii = 0; ii < impPrgTbl.prg.Length; ii++)
                                        {
                                            // Stops at the row's last field, so a row narrower
                                            // than prg does not index past its end.
                                            if (vStrSplitBuf.Length <= ii)
                                                break;

                                            // Field ii of the row goes into slot ii of the task
                                            // row.
                                            impPrgTbl.prg[ii] = vStrSplitBuf[ii];
                                        }

                                        // The row is added to the task opened by the last row
                                        // numbered 1.
                                        impProgram.impPrgTbl.Add(impPrgTbl);
                                    }

                                    // Skips the data branch, so a task row is never stored as data
                                    // too.
                                    continue;
                                }
                            }
                            #endregion
                            #endregion

                            #region 【プログラム ファイル インポート】 forループがintiのため修正
                            //データエリア情報読込
                            if (vState == 2 || 4 <= vStrSplitBuf.Length)
                            {
                                // Once set, state 2 sends every later row here, even rows with
                                // fewer than 4 fields.
                                vState = 2;

                                // Splits the first field at '(' so rows that share the text before
                                // it form one group. For example "A(1)" gives "A" and "1)", and a
                                // field with no '(' gives a single part.
                                string[] vStrWriteSplitBuf = vStrSplitBuf[0].Split(new char[] { '(' });	//データNo.での分割

                                //データ編集情報読込（ファイルインポートの１回目はベースを作る）
                                if ((vStrBuf == "" || vStrBuf != vStrWriteSplitBuf[0]))
                                {
                                    // When a new group would start, a first field without '('
                                    // marks a row with nothing written, and the row is skipped
                                    // without starting a group.
                                    if (1 >= vStrWriteSplitBuf.Length)
                                    {
                                        // Existing comment holds the reason; the skipped row is
                                        // not stored in any group.
                                        continue;				// 配列数が1つしかない場合は書込み無し行なので、次行へ処理を移す【⇒プログラムの未書込データ行】
                                    }
                                    // A new group is added to import.impData in the order it
                                    // appears in the file, which is the order the check compares
                                    // with the data tabs.
                                    impData = new ImportDataTbl();
                                    import.impData.Add(impData);
                                    // The new prefix is remembered, so later rows with the same
                                    // prefix join this group.
                                    vStrBuf = vStrWriteSplitBuf[0];
                                }

                                // A data row that comes before any group was started has nowhere
                                // to go, so the import fails.
                                if (impData == null)
                                {
                                    // The parser is closed and cleared before the early return.
                                    vFileObj.Close();
                                    vFileObj = null;
                                    // Returns false; import keeps whatever it had gathered.
                                    return false;

                                }

                                // A new ImportDataInfo is made for each data row.
                                impDataTbl = new ImportDataInfo();	// インポート【データ編集情報格納】メモリ確保


                                // Copies fields by position up to the length of data; extra fields
                                // are dropped.
                                for (ii = 0; ii < impDataTbl.data.Length; ii++)
                                {
                                    // Stops at the row's last field for rows narrower than data.
                                    if (vStrSplitBuf.Length <= ii)
                                        break;
                                    // Field ii of the row goes into slot ii of the data row.
                                    impDataTbl.data[ii] = vStrSplitBuf[ii];
                                }

                                // The row is added to the group currently open.
                                impData.impDataTbl.Add(impDataTbl);
                                #endregion 
                            }
                            else
                            {
                                // Rows narrower than 4 fields, read outside the data section, are
                                // handled here. Only two-field rows whose second field is numeric
                                // are accepted, as section markers.
                                if (vStrSplitBuf.Length == 2)
                                {
                                    // A marker whose second field is not numeric is ignored and
                                    // does not set the error flag.
                                    if (prgCommon.CheckCDbl(vStrSplitBuf[1], out vDblBuf))
                                    {
                                        // The first marker moves the state from 0 to 1 whatever
                                        // its value is.
                                        if (vState == 0)
                                        {
                                            // State 1 means task rows are now expected.
                                            vState = 1;

                                        }
                                        else if (vState == 1 && vDblBuf == 4)
                                        {
                                            // In state 1, a marker with value 4 opens the data
                                            // section.
                                            vState = 2;
                                        }
                                        else if (vState == 1 && vDblBuf >= 10)
                                        {
                                            // In state 1, a marker with value 10 or more resets
                                            // numbering to 0, so the next task row numbered 1 is
                                            // accepted.
                                            vDataNo = 0;
                                            // Both counters are cleared together, which makes the
                                            // test (0 and 0) true for the next task row.
                                            vDataNoNext = 0;
                                        }
                                    }
                                }
                                else
                                {
                                    // Any other narrow row, such as one with one or three fields,
                                    // sets the flag. It only causes failure if a task row follows;
                                    // otherwise the import still returns true.
                                    inError = true;		// インポートエラー状態のフラグを立てる
                                }
                            }
                        }
                    }
                    // Normal end: the parser is closed here because the try block has no finally.
                    vFileObj.Close();
                    // Cleared so no later code can use the closed parser.
                    vFileObj = null;
                }
                catch (Exception)
                {
                    // The parser may still be null if the exception came before it was created.
                    if (vFileObj != null)
                    {
                        // Closes the file after a failure part way through.
                        vFileObj.Close();
                    }
                    // Any exception ends as a plain false; its details are not passed on.
                    return false;
                }
            }
            else
            {
                // Only a null path reaches here.
                return false;
            }

            // True means the parse finished; task count and group counts are checked later by
            // ImportProgrammingCodeCheck.
            return true;
        }

        /// <summary>
        /// Reads one raw line, not split at commas, and removes one pair of surrounding double
        /// quotes when the line is at least 2 characters long. For example the line "ABC" in quotes
        /// gives ABC, while a line with a quote at only one end is returned as it is. Doubled
        /// quotes inside are left alone, and at end of file it returns null.
        /// </summary>
        private string parserReadLine(TextFieldParser parser)
        {
            // ReadLine gives the line without field parsing, so commas inside a header value stay
            // in the value.
            string buffer = parser.ReadLine();
            // A null result at end of input is returned as it is.
            if (buffer != null)
            {
                // A lone quote character is too short to count as a quoted pair and is kept as it
                // is.
                if (2 <= buffer.Length)
                {
                    // Both ends must be quotes; only the outermost pair is removed.
                    if (buffer.StartsWith("\"") && buffer.EndsWith("\""))
                    {
                        // Keeps the text between the two quotes.
                        buffer = buffer.Substring(1, buffer.Length - 2);
                    }
                }
            }
            // Callers store this string directly in ImportInfo header fields.
            return buffer;
        }

        /// <summary>
        /// Checks an ImportInfo against the open data tabs and returns a sum of error codes, where
        /// 0 means every check passed. 1 means the task count is 0 or above TaskMax. 2 means the
        /// group count differs from the data tab count. 4 means a group's row count differs from
        /// its grid and stops the check. 8 is added for each group whose first-column values differ
        /// from its grid.
        /// </summary>
        private int ImportProgrammingCodeCheck(ImportInfo import)
        {
            // Index of the data group and of its matching data tab page.
            int i;

            // 戻り値用変数
            int retByte = 0;

            // プログラムタスク情報・データ編集情報エリア数チェック
            if (import.impPrg.Count <= 0 || prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax < import.impPrg.Count)
            {
                // エラー時の情報を格納
                retByte++;            // プログラムタスク情報のタスク数エラー
            }
            // The file must hold exactly one data group per data tab; a mismatch adds 2 to the
            // result and the loop below compares only the groups that have a tab page.
            if (import.impData.Count != DataTabControl.TabCount)
            {
                // エラー時の情報を格納
                retByte = retByte + 2;   // データ編集情報のデータグループエリア数エラー
            }

            //データ編集情報読込
            for (i = 0; i < import.impData.Count && i < DataTabControl.TabCount; i++)
            {
                // Group i is compared with the grid on data tab page i, so the groups' order in
                // the file must match the order of the tabs.
                DataGridView vGridObj = GetDataGridView(DataTabControl.TabPages[i]);
                // Row counts must match exactly before any first-column values are compared.
                if (import.impData[i].impDataTbl.Count != vGridObj.RowCount)
                {
                    // エラー時の情報を格納
                    retByte = retByte + 4;   // データ編集情報の行数エラー
                    // After a row-count mismatch, the later groups are not checked.
                    break;
                }
                // Compares each imported row's first field with the same row of the grid's first
                // column.
                for (int ii = 0; ii < import.impData[i].impDataTbl.Count; ii++)
                {
                    // The comparison is an exact string match against the cell's text, so "1" and
                    // "01" count as different.
                    if (import.impData[i].impDataTbl[ii].data[0] != vGridObj[0, ii].Value.ToString())
                    {
                        // エラー時の情報を格納
                        retByte = retByte + 8;   // データ編集情報のデータNo.エラー
                        // Only the first mismatch in a group is counted; checking goes on with the
                        // next group.
                        break;
                    }
                }
            }
            // The caller decides what each code means; this method shows no message.
            return retByte;
        }
        #endregion
        #region 【プログラム ファイル エキスポート】

        /// <summary>
        /// 【プログラム ファイル エキスポート】
        /// CSV出力用に文字列中のダブルクォートをエスケープします。
        /// </summary>
        /// <param name="orgstring">変換元の文字列。</param>
        /// <returns>変換後の文字列。</returns>
        private string ChangeExportCsvString(string orgstring)
        {
            // Doubles every double quote in the string, for example a"b becomes a""b. It does not
            // put quotes around the result, and an empty string is returned as it is.
            string convstring = orgstring;
            // An empty input skips the split and is returned unchanged.
            if (orgstring.Length > 0)
            {
                // Index of the piece being joined back.
                int jj;
                // Splitting at each quote gives one more piece than there are quotes, so a
                // trailing quote yields an empty last piece, which still gets its doubled quote.
                string[] vCsvFormatSplitBuf = convstring.Split(new char[] { '"' });
                // The result is rebuilt from the pieces.
                convstring = "";

                // Joins the pieces back, putting two quotes where each original quote was.
                for (jj = 0; jj < vCsvFormatSplitBuf.Length; jj++)
                {
                    // The first piece has no quote before it.
                    if (jj == 0)
                    {
                        // Starts the result with the text before the first quote.
                        convstring = vCsvFormatSplitBuf[jj];
                    }
                    else
                    {
                        // Every later piece follows a removed quote, so two quotes are inserted
                        // before it.
                        convstring = convstring + "\"\"" + vCsvFormatSplitBuf[jj];
                    }
                }
            }
            // With no quotes in the input, the single piece is returned unchanged.
            return convstring;
        }

        #region # プログラム / ファイル / エキスポート処理

        /// <summary>
        /// Writes the program text from GenerateProgramSource to filePath as UTF-8, overwriting the
        /// file. Before writing it stores a program name taken from the file name in
        /// prgCommon.PrgCodeInfo.PrgName, so that name is set before the text is generated. Errors
        /// are shown in a message box and are not passed to the caller.
        /// </summary>
        private void ExportProgrammingCode(string filePath)
        {
            // Counter for the passes that shorten the name.
            int ii;
            // Declared outside the try block so the catch block can close a file that is already
            // open.
            StreamWriter vFileObj = null;
            // Reused to hold the last path segment.
            string vLineData;
            // The caption stays empty, so the error box has no title.
            string vCaptionBuf = "";
            // A null path does nothing at all: no file, no cursor change, no message.
            if (filePath != null)
            {
                // Any exception, from opening the file to writing it, is caught below.
                try
                {
                    // The wait cursor is put back to the default on both the normal path and the
                    // error path.
                    Cursor = Cursors.WaitCursor;
                    // The export encoding is UTF-8, while import reads with Encoding.Default.
                    Encoding enc = Encoding.GetEncoding("utf-8");
                    // The false argument replaces any file that is already there rather than
                    // appending to it.
                    vFileObj = new StreamWriter(filePath, false, enc);

                    //プログラム名の作成
                    //プログラム名が16バイトを超える場合16バイト分で切る

                    string prgName = "";
                    // The program name is the file name after the last backslash (or this system's directory separator), without the part
                    // from the last dot. A name with no dot, or one that starts with its only dot,
                    // leaves prgName empty.
                    string[] splitFileName = filePath.Split(new char[] { '\\', Path.DirectorySeparatorChar });
                    // Takes the last segment of the split path as the file name.
                    if (splitFileName != null && splitFileName.Length > 0)
                    {
                        // For example C:\work\prog.txt gives prog.txt.
                        vLineData = splitFileName[splitFileName.Length - 1];
                        // The last dot is used, so a.b.txt gives the name a.b.
                        int index = vLineData.LastIndexOf(".");
                        // An index of 0 (a name that starts with its only dot) or -1 (no dot)
                        // leaves prgName empty.
                        if (index > 0)
                        {
                            // Keeps the text before the last dot.
                            prgName = vLineData.Substring(0, index);//ext抜きのプログラムファイルネームをゲット
                        }
                    }

                    // Limits the name to 16 characters first; the byte check below may shorten it
                    // further.
                    if (prgName.Length > 16)
                    {
                        // Keeps the first 16 characters.
                        prgName = prgName.Substring(0, 16);
                    }

                    // Removes one trailing character per pass, for at most nine passes, and stops
                    // as soon as LenB reports 16 or less. If LenB counted 2 for each of 16
                    // characters (32), eight removals would leave 8 characters (16), and the ninth
                    // pass would stop at the check.
                    for (ii = 0; ii <= 8; ii++)
                    {//指定バイトanalysis
                        // The check runs before each removal, so a name that already fits is never
                        // shortened.
                        if (prgCommon.LenB(prgName) <= 16)
                            break;
                        // Drops the last character and checks again on the next pass.
                        prgName = prgName.Substring(0, prgName.Length - 1);

                    }

                    // The name is stored in shared prgCommon state before GenerateProgramSource
                    // runs.
                    prgCommon.PrgCodeInfo.PrgName = prgName;

                    // The whole program text is produced in one string and written in one call.
                    vFileObj.Write(GenerateProgramSource());
                    // Closing here flushes the text to disk.
                    vFileObj.Close();
                    // Puts the cursor back after a successful export.
                    Cursor = Cursors.Default;
                }
                catch (System.Exception e)
                {
                    // The writer is null if the exception came while the file was being opened.
                    if (vFileObj != null)
                    {
                        // Closes the partly written file.
                        vFileObj.Close();
                    }
                    // Puts the cursor back before the message box so it does not stay a wait
                    // cursor.
                    Cursor = Cursors.Default;
                    // The exception message is the only error shown; no result goes back to the
                    // caller.
                    MessageBox.Show(e.Message, vCaptionBuf
                                                     , MessageBoxButtons.OK);
                    // Ends the export after the message.
                    return;
                }
            }
        }
        #endregion # プログラム / ファイル / エキスポート処理

        #endregion

        #region【クリップボードカット】

        //クリップボードカットコマンドの実装

        /// <summary>
        /// クリップボードカットコマンドの実行.
        /// </summary>
        void IEditCutCommand.Execute()
        {
            // The command interface delegates to the private method, which does the work.
            editCutCommand();
        }



        /// <summary>
        /// クリップボードカットを実行します.
        /// </summary>
        private void editCutCommand()
        {
            // Original row index used in the selection scan.
            int rr;
            // Column index; columns from 1 up are edited, and column 0 is kept as it is.
            int cc;
            // Destination row while later rows are moved up.
            int endline;
            // First row of the current run of selected visible rows.
            int firstline = 0;
            // Number of rows scanned and moved.
            int endrows = 0;
            // True while inside a run of selected visible rows.
            bool firstflg = false;

            // The program tab holds a task TabControl, and its selected page holds the grid.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // The ProgrammingEditorGridView type is needed for getValue, which is used for the ';'
            // colour check.
            ProgrammingEditorGridView pgGrid = GetProgrammingEditorGridView(SelectTab.SelectedTab);

            //全体のクリップボード取得
            pgGrid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText;

            // Gets the text of the selected cells before any values are moved or cleared.
            DataObject objData = pgGrid.GetClipboardContent();

            // Only the plain text form is placed on the clipboard, as text.
            string tbMiscs = objData.GetData(DataFormats.Text).ToString();
            // The clipboard gets the text before the grid changes, so what is cut can be pasted
            // back.
            Clipboard.SetText(tbMiscs);
            // All grid rows is the starting limit; the program tab lowers it below.
            endrows = pgGrid.RowCount;		// 2006/07/06 パフォーマンス向上対応
            // On program tab 0, cut removes rows by moving the rows below them up; on other tabs
            // it only clears the cells.
            if (programTabControl.SelectedIndex == 0)
            {
                // Rows already removed by earlier runs, used to map an original row index to its
                // row after the moves.
                int tas = 0;
                // The scan and the moves stop at prgCommon.Last_CNT rows, so rows past it are
                // neither scanned nor moved.
                if (endrows > prgCommon.Last_CNT)	// 2006/07/06 パフォーマンス向上対応
                    endrows = prgCommon.Last_CNT;	// 2006/07/06 パフォーマンス向上対応

                // Finds each run of selected visible rows. When a run ends, every row from the
                // run's start to endrows moves up by the run's length.
                for (rr = 0; rr < endrows; rr++)
                {
                    // A selected visible row starts a run when none is open.
                    if (pgGrid.Rows[rr].Selected == true && pgGrid.Rows[rr].Visible == true && firstflg == false)
                    {
                        // firstline is an original index; tas is subtracted later to find its
                        // current position.
                        firstline = rr;
                        // Marks that a run is open.
                        firstflg = true;
                    }

                    // Checks whether the open run ends at this row.
                    if (firstflg == true)
                    {
                        // A run ends at the first unselected or hidden row, or at the last scanned
                        // row.
                        if (pgGrid.Rows[rr].Selected == false || pgGrid.Rows[rr].Visible == false || rr == (endrows - 1))
                        {
                            // Run length. For example, a run opened at row 2 and closed by row 4
                            // gives RowSub 2.
                            int RowSub = rr - firstline;
                            // A run that reaches a selected visible last row includes that row, so
                            // its length grows by one.
                            if (rr == (endrows - 1) && pgGrid.Rows[rr].Selected == true && pgGrid.Rows[rr].Visible == true)
                            {
                                // Counts the last row as part of the run.
                                RowSub = RowSub + 1;
                            }
                            // Example with endrows 10, rows 2 and 3 selected, and row 6 selected.
                            // The first run moves rows 4..9 to 2..7 and blanks rows 8 and 9, then
                            // tas becomes 2. The second run starts at original row 6, which is now
                            // row 4, so the moves start at 6 - 2 = 4.
                            for (endline = (firstline - tas); endline < (endrows - tas); endline++)
                            {

                                //データを一つずつ取得して行間を計算し、表示Lineの一つ先の行情報を上書きする

                                for (cc = 1; cc < pgGrid.ColumnCount; cc++)
                                {
                                    // When a source row lies within the moved range, its values
                                    // move up and the source is blanked. Otherwise the destination
                                    // is blanked, which empties the rows freed at the bottom.
                                    if ((endline + RowSub) < endrows)
                                    {
                                        // Moves the value up by RowSub rows.
                                        pgGrid[cc, endline].Value = pgGrid[cc, endline + RowSub].Value;
                                        // Blanks the source so it is not left duplicated when no
                                        // later row moves into it.
                                        pgGrid[cc, endline + RowSub].Value = "";
                                    }
                                    else
                                    {
                                        // No source row is left, so this row becomes empty.
                                        pgGrid[cc, endline].Value = "";
                                    }
                                }
                                // A row whose column 1 text starts with ';' after trimming gets
                                // ForestGreen in columns 1 and up; any other row takes the colour
                                // of its column 0 cell. Colours are set here because moving values
                                // does not move cell styles.
                                if (pgGrid.getValue(1, endline).ToString().Trim().StartsWith(";"))
                                {
                                    // Colours every edited column of this row.
                                    for (cc = 1; cc < pgGrid.ColumnCount; cc++)
                                    {
                                        // Sets the green used for rows that start with ';'.
                                        pgGrid[cc, endline].Style.ForeColor = Color.ForestGreen;
                                    }
                                }
                                else
                                {
                                    // For a normal row, every edited column gets the colour of
                                    // column 0.
                                    for (cc = 1; cc < pgGrid.ColumnCount; cc++)
                                    {
                                        // Takes the colour of column 0 in the same row.
                                        pgGrid[cc, endline].Style.ForeColor = pgGrid[0, endline].Style.ForeColor;
                                    }
                                }
                            }
                            // Later runs are found by original index, so the rows removed so far
                            // must be counted.
                            tas = tas + RowSub;
                            // Closes the run so the next selected row can start a new one.
                            firstflg = false;
                        }
                    }
                }
            }
            else
            {
                // Other tabs keep their row count; only columns 1 and up of each selected row are
                // cleared.
                for (rr = 0; rr < pgGrid.SelectedRows.Count; rr++)
                {
                    // Column 0 is skipped, so it keeps its value.
                    for (cc = 1; cc < pgGrid.ColumnCount; cc++)
                    {
                        // Rows are reached through SelectedRows, whatever order that collection
                        // has.
                        pgGrid[cc, pgGrid.SelectedRows[rr].Index].Value = "";
                    }
                }
            }

            // After a cut of several rows, the selection shrinks to the topmost selected row.
            if (pgGrid.SelectedRows.Count > 1)
            {
                // Starts above any real index so the first selected row replaces it.
                int selectrow = pgGrid.RowCount;
                // Finds the smallest selected index.
                for (rr = 0; rr < pgGrid.SelectedRows.Count; rr++)
                {
                    // A smaller index replaces the current one.
                    if (selectrow > pgGrid.SelectedRows[rr].Index)
                    {
                        // Keeps the topmost row found so far.
                        selectrow = pgGrid.SelectedRows[rr].Index;
                    }
                }
                // Clears the old selection before selecting the single row.
                pgGrid.ClearSelection();
                // The grid's selection flags were never moved, so this is the original topmost
                // index.
                pgGrid.Rows[selectrow].Selected = true;

            }
            // Runs after the grid values have changed.
            EndLineUpdate(TaskTabControl.SelectedIndex);		// 最終行の更新

            //アイドルコマンド抑圧処置
            programGridView.EditStatus = false;
            // Runs after EditStatus is cleared.
            currentCellChanged();
        }

        /// <summary>
        ///クリップボードカットコマンドが有効か無効かを決定します.
        /// </summary>
        /// <returns>コマンド状態</returns>
        CommandStates IEditCutCommand.GetCommandState()
        {
            // Finds the grid the same way the edit command does.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // Uses the DataGridView type, since only focus is checked here.
            DataGridView pgGrid = GetDataGridView(SelectTab.SelectedTab);
            // Without grid focus, the command reports None rather than Enabled.
            if (!pgGrid.Focused)
            {
                // No focus: None.
                return (CommandStates.None);
            }
            else
            {
                // Focus: the command is offered.
                return (CommandStates.Enabled);
            }
        }
        #endregion
        #region【クリップボードコピー】
        /// <summary>
        /// クリップボードコピーコマンドの実行
        /// </summary>
        void IEditCopyCommand.Execute()
        {
            // Delegates to the private copy method.
            editCopyCommand();
        }

        /// <summary>
        /// クリップボードコピー実行
        /// </summary>
        private void editCopyCommand()
        {
            // Finds the selected task grid inside the selected program tab.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // Copy only reads cell text, so the plain DataGridView type is enough.
            DataGridView pgGrid = GetDataGridView(SelectTab.SelectedTab);

            //全体のクリップボード取得
            pgGrid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            // Gets the text of the selected cells without header text.
            DataObject objData = pgGrid.GetClipboardContent();

            // Only the plain text form is kept.
            string tbMiscs = objData.GetData(DataFormats.Text).ToString();
            // Copy changes no cell values; it only replaces the clipboard text.
            Clipboard.SetText(tbMiscs);

            // Called even though no rows changed, which keeps this command in line with the other
            // edit commands.
            EndLineUpdate(TaskTabControl.SelectedIndex);		// 最終行の更新

            //アイドルコマンド抑圧処置
            programGridView.EditStatus = false;

        }

        /// <summary>
        ///クリップボードコピーコマンドが有効か無効かを決定.
        /// </summary>
        /// <returns>コマンド状態</returns>

        CommandStates IEditCopyCommand.GetCommandState()
        {
            // Same focus rule as cut.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // Finds the grid of the selected task page.
            DataGridView pgGrid = GetDataGridView(SelectTab.SelectedTab);
            // Without focus the copy command is not offered.
            if (!pgGrid.Focused)
            {
                // No focus: None.
                return (CommandStates.None);
            }
            else
            {
                // Focus: the command is offered.
                return (CommandStates.Enabled);
            }
        }

        #endregion
        #region【クリップボードペースト】

        /// <summary>
        /// クリップボードペーストコマンドの実行
        /// </summary>
        void IEditPasteCommand.Execute()
        {
            // Delegates to the private paste method.
            editPasteCommand();
        }

        /// <summary>
        /// クリップボードペーストを実行します.
        /// </summary>
        private void editPasteCommand()
        {
            // Clipboard contents, used to check for a text form.
            IDataObject iData;
            // The clipboard text as one string.
            string strClip;
            // The clipboard text split into lines.
            string[] splitCrLf;
            // One line's fields.
            string[] splitTab;
            // Line breaks may be CR LF, CR alone or LF alone; "\r\n" is listed first so a CR LF
            // pair counts as one break.
            string[] splitCrLfTab = { "\r\n", Convert.ToChar(13).ToString(), Convert.ToChar(10).ToString() };
            // Fields are split at tabs; CR and LF are included, although line splitting has
            // already removed them.
            char[] splitTabCrLf = { Convert.ToChar(9), Convert.ToChar(13), Convert.ToChar(10) };
            // An empty caption, so the message boxes have no title.
            string caption = "";

            // Finds the grid of the selected task page.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // The ProgrammingEditorGridView type is needed for getValue in the colour check.
            ProgrammingEditorGridView pgGrid = GetProgrammingEditorGridView(SelectTab.SelectedTab);

            // Gets the clipboard data to check that a text form is there.
            iData = Clipboard.GetDataObject();

            //検閲処理
            if (!(iData.GetDataPresent(DataFormats.Text)))
            {
                // A clipboard with no text form is refused and nothing in the grid changes.
                MessageBox.Show(Properties.Messages.InvalidData, caption
                                                               , MessageBoxButtons.OK);
                // Returns before the end-line update.
                return;
            }

            // Text from the clipboard, in the same form that cut and copy put there.
            strClip = Clipboard.GetText();

            //行配列に格納
            splitCrLf = strClip.Split(splitCrLfTab, System.StringSplitOptions.None);
            // Line and field indexes.
            int ii, jj;
            // Number of fields in the widest line.
            int maxColumn = 0;

            // Finds the widest line; it must match the grid's column count.
            for (ii = 0; ii < splitCrLf.Length; ii++)
            {
                //タブで分解
                splitTab = splitCrLf[ii].Split(splitTabCrLf);
                // A wider line replaces the current maximum.
                if (maxColumn < splitTab.Length)
                {
                    // Keeps the new widest count.
                    maxColumn = splitTab.Length;
                }
            }
            // Start row for the paste.
            int vPasteStRowNo = 0;
            // Nothing is pasted unless at least one row is selected, but EndLineUpdate still runs.
            if (pgGrid.SelectedRows.Count > 0)
            {
                // Starts from the last row so the smallest selected index replaces it.
                vPasteStRowNo = pgGrid.RowCount - 1;
                //上記ペーストポジション取得
                for (ii = 0; ii < pgGrid.SelectedRows.Count; ii++)
                {
                    // Finds the topmost selected row.
                    if (vPasteStRowNo > pgGrid.SelectedRows[ii].Index)
                    {
                        // Keeps the smallest selected index so far.
                        vPasteStRowNo = pgGrid.SelectedRows[ii].Index;
                    }
                }
                // Refuses the paste when the widest line's field count differs from ColumnCount,
                // or when several rows are selected and their number differs from the number of
                // lines. For example, with 3 columns, one selected row and two lines "1\tA\tB" and
                // "2\tC\tD", the rows from the start row downward get A,B and then C,D.
                if ((pgGrid.SelectedRows.Count != splitCrLf.Length && pgGrid.SelectedRows.Count != 1) || pgGrid.ColumnCount != maxColumn)
                {
                    // A shape mismatch shows a message and changes no cells.
                    MessageBox.Show(Properties.Messages.PuttingAreaDifferent, caption, MessageBoxButtons.OK);
                }
                else
                {
                    // Pastes line by line from the start row.
                    for (ii = 0; ii < splitCrLf.Length; ii++)
                    {
                        // Lines past the last grid row are dropped.
                        if (vPasteStRowNo + ii >= pgGrid.RowCount)
                            break;
                        // Splits this line into its fields.
                        splitTab = splitCrLf[ii].Split(splitTabCrLf);
                        // Value written into the current column.
                        string wrstr;
                        // Shorter lines are padded with "", so the missing trailing columns become
                        // empty.
                        for (jj = 0; jj < maxColumn; jj++)
                        {
                            // A missing field is written as "".
                            if (jj >= splitTab.Length)
                            {
                                // Empty string for a missing field.
                                wrstr = "";
                            }
                            else
                            {
                                // Takes field jj of the line.
                                wrstr = splitTab[jj];
                            }
                            // The first field of each line is skipped, so column 0 keeps its
                            // value.
                            if (jj != 0)
                            {
                                // Writes the field into column jj of the target row.
                                pgGrid[jj, vPasteStRowNo + ii].Value = wrstr;
                            }

                        }

                        // Colours the pasted row in the same way as cut: ForestGreen when column 1
                        // starts with ';', otherwise the colour of column 0.
                        if (pgGrid.getValue(1, vPasteStRowNo + ii).ToString().Trim().StartsWith(";"))
                        {
                            // Rows that start with ';' are coloured in every edited column.
                            for (jj = 1; jj < pgGrid.ColumnCount; jj++)
                            {
                                // Sets the green colour.
                                pgGrid[jj, vPasteStRowNo + ii].Style.ForeColor = Color.ForestGreen;
                            }
                        }
                        else
                        {
                            // Other rows take their colour from column 0.
                            for (jj = 1; jj < pgGrid.ColumnCount; jj++)
                            {
                                // Takes the colour of column 0 in the same row.
                                pgGrid[jj, vPasteStRowNo + ii].Style.ForeColor = pgGrid[0, vPasteStRowNo + ii].Style.ForeColor;
                            }
                        }
                    }
                }
            }

            // Runs after every paste attempt that gets past the clipboard check.
            EndLineUpdate(TaskTabControl.SelectedIndex);		// 最終行の更新

            //アイドルコマンド抑圧処置
            programGridView.EditStatus = false;
            // Runs after EditStatus is cleared.
            currentCellChanged();
        }

        /// <summary>
        ///クリップボードペーストコマンドの有効状態
        /// </summary>
        /// <returns>コマンド状態</returns>
        CommandStates IEditPasteCommand.GetCommandState()
        {
            // Same focus rule as cut and copy.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // Finds the grid of the selected task page.
            DataGridView pgGrid = GetDataGridView(SelectTab.SelectedTab);
            // Without focus the paste command is not offered.
            if (!pgGrid.Focused)
            {
                // No focus: None.
                return (CommandStates.None);
            }
            else
            {
                // Focus: the command is offered.
                return (CommandStates.Enabled);
            }
        }
        #endregion
        #region【データ編集挿入】
        /// <summary>
        /// プログラム挿入コマンドの実践
        /// </summary>
        void IEditInsertCommand.Execute()
        {
            // Delegates to the private insert method.
            editInsertCommand();
        }

        /// <summary>
        /// プログラム挿入コマンドの実践 
        /// </summary>
        private void editInsertCommand()
        {
            // Finds the selected task grid.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // The ProgrammingEditorGridView type is needed for getValue.
            ProgrammingEditorGridView pgGrid = GetProgrammingEditorGridView(SelectTab.SelectedTab);

            // Source row while rows are moved down.
            int jj;
            // Column index; columns from 1 up are moved.
            int kk;
            // An empty caption for the full-grid message.
            string caption = "";

            // getEndLine gives the end row of the used rows. When it is at or past RowCount there
            // is no free row to move into, so the insert is refused.
            int endline = getEndLine();
            if (endline >= pgGrid.RowCount)
            {
                // The message names the selected task page.
                string msg = string.Format(Properties.Messages.InsertOver, SelectTab.SelectedTab.Text);

                // Shows the message; the grid is not changed.
                MessageBox.Show(msg, caption
                                           , MessageBoxButtons.OK);
                // Returns before the end-line update.
                return;
            }

            // Inserts at the current cell's row, or at the topmost selected row when several rows
            // are selected.
            int irow = pgGrid.CurrentCell.RowIndex;
            // With several rows selected, the topmost selected row wins.
            if (pgGrid.SelectedRows.Count > 1)
            {
                // Looks for a smaller selected index.
                for (jj = 0; jj < pgGrid.SelectedRows.Count; jj++)
                {
                    // A smaller index replaces the current row.
                    if (irow > pgGrid.SelectedRows[jj].Index)
                    {
                        // Keeps the topmost selected row.
                        irow = pgGrid.SelectedRows[jj].Index;
                    }
                }
            }

            // ##### 挿入処理 #####
            int cContRow = 1;			// 変更行数
            // Moves rows irow..endline-1 down by one, starting from the bottom so each row is
            // copied before it is overwritten. For example, with endline 5 and irow 2, rows 4, 3
            // and 2 move to 5, 4 and 3.
            for (jj = endline - 1; jj >= irow; jj--)
            {
                // Column 0 is not moved, so it stays with its grid row.
                for (kk = 1; kk < pgGrid.ColumnCount; kk++)
                {
                    // Copies the value one row down.
                    pgGrid[kk, jj + cContRow].Value = pgGrid[kk, jj].Value;
                }
                // jj + 1 is the row just written, since cContRow is 1, so its new column 1 text
                // decides its colour.
                if (pgGrid.getValue(1, jj + 1).ToString().Trim().StartsWith(";"))
                {
                    // Colours every edited column of the moved row.
                    for (kk = 1; kk < pgGrid.ColumnCount; kk++)
                    {
                        // ForestGreen for rows that start with ';'.
                        pgGrid[kk, jj + cContRow].Style.ForeColor = Color.ForestGreen;
                    }
                }
                else
                {
                    // Other rows take the colour of column 0.
                    for (kk = 1; kk < pgGrid.ColumnCount; kk++)
                    {
                        // Takes the colour of column 0 in the same row.
                        pgGrid[kk, jj + cContRow].Style.ForeColor = pgGrid[0, jj + cContRow].Style.ForeColor;
                    }
                }
            }

            // ##### 挿入された行を空にする ##### 
            for (kk = 1; kk < pgGrid.ColumnCount; kk++)
            {
                // The row at irow still holds its old values after the move, so it is blanked to
                // make the new empty row.
                pgGrid[kk, irow].Value = "";
                // The new empty row takes the colour of column 0.
                pgGrid[kk, irow].Style.ForeColor = pgGrid[0, irow].Style.ForeColor;
            }
            // Puts the cursor in column 2 of the new row, so the grid needs at least three
            // columns.
            pgGrid.CurrentCell = pgGrid[2, irow];
            // Clears the selection so only the new row is selected.
            pgGrid.ClearSelection();
            // Selects the new row.
            pgGrid.Rows[irow].Selected = true;

            // Runs after the rows have moved.
            EndLineUpdate(TaskTabControl.SelectedIndex);		// 最終行の更新

            //アイドルコマンド抑圧処置
            programGridView.EditStatus = false;
            // Runs after EditStatus is cleared.
            currentCellChanged();
        }

        /// <summary>
        ///プログラムコマンドの有効状態
        /// </summary>
        CommandStates IEditInsertCommand.GetCommandState()
        {
            // Finds the selected task grid.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // Only focus and the program tab index are checked.
            DataGridView pgGrid = GetDataGridView(SelectTab.SelectedTab);
            // Insert is offered only on program tab 0 and only while its grid has focus.
            if (!pgGrid.Focused || programTabControl.SelectedIndex != 0)
            {
                // Not on tab 0, or no focus: None.
                return (CommandStates.None);
            }
            else
            {
                // Tab 0 with focus: the command is offered.
                return (CommandStates.Enabled);
            }
        }
        #endregion
        #region【データ編集削除】
        //データ編集削除コマンドの実践

        void IEditDeleteCommand.Execute()
        {
            // Delegates to the private delete method.
            editDeleteCommand();
        }



        /// <summary>
        /// データ編集削除を実行.
        /// </summary>
        private void editDeleteCommand()
        {
            // Original row index used in the selection scan.
            int rr;
            // Column index; columns from 1 up are edited.
            int cc;
            // Destination row while rows are moved up.
            int endline;
            // First row of the current run of selected visible rows.
            int firstline = 0;
            // Number of rows scanned and moved.
            int endrows = 0;
            // True while inside a run.
            bool firstflg = false;

            // Finds the task TabControl of the selected program tab.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);

            // Delete works like cut without the clipboard: it removes rows on program tab 0 and
            // clears cells on other tabs.
            if (programTabControl.SelectedIndex == 0)
            {
                // The ProgrammingEditorGridView type is needed for getValue.
                ProgrammingEditorGridView pgGrid = GetProgrammingEditorGridView(SelectTab.SelectedTab);
                pgGrid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
                // All grid rows is the starting limit.
                endrows = pgGrid.RowCount;		// 2006/07/06 パフォーマンス向上対応
                // Rows removed by earlier runs, used to map original indexes to their rows after
                // the moves.
                int tas = 0;
                // Unlike cut, the limit here is the selected task's PrgLine in
                // prgCommon.PrgEditTask, not Last_CNT.
                if (endrows > prgCommon.PrgEditTask[TaskTabControl.SelectedIndex].PrgLine)	// 2006/07/06 パフォーマンス向上対応
                    endrows = prgCommon.PrgEditTask[TaskTabControl.SelectedIndex].PrgLine;		// 2006/07/06 パフォーマンス向上対応

                // Same run scan as cut: each run of selected visible rows is removed by moving the
                // rows below it up by the run's length.
                for (rr = 0; rr < endrows; rr++)	// 2006/07/06 パフォーマンス向上対応
                {

                    // A selected visible row starts a run when none is open.
                    if (pgGrid.Rows[rr].Selected == true && pgGrid.Rows[rr].Visible == true && firstflg == false)
                    {
                        // Stores the run start as an original index.
                        firstline = rr;
                        // Marks that a run is open.
                        firstflg = true;
                    }


                    // Checks whether the open run ends at this row.
                    if (firstflg == true)
                    {
                        // The run ends at an unselected or hidden row, or at the last scanned row.
                        if (pgGrid.Rows[rr].Selected == false || pgGrid.Rows[rr].Visible == false || rr == endrows - 1)
                        {
                            // Run length; for rows 2 and 3 closed by row 4 it is 2.
                            int RowSub = rr - firstline;
                            // A selected visible last row belongs to the run.
                            if (rr == endrows - 1 && pgGrid.Rows[rr].Selected == true && pgGrid.Rows[rr].Visible == true)
                            {
                                // Counts that last row in the run.
                                RowSub = RowSub + 1;
                            }
                            // tas moves the start from the original index to its current position
                            // after earlier removals.
                            for (endline = firstline - tas; endline < endrows - tas; endline++)
                            {

                                //データを一つずつ取得して行間を計算し、表示Lineの一つ先の行情報を上書きする
                                for (cc = 1; cc < pgGrid.ColumnCount; cc++)
                                {
                                    // Moves a value up when its source is in range; otherwise
                                    // blanks the destination at the bottom.
                                    if ((endline + RowSub) < endrows)
                                    {
                                        // Moves the value up by RowSub rows.
                                        pgGrid[cc, endline].Value = pgGrid[cc, endline + RowSub].Value;
                                        // Blanks the source in case no later row moves into it.
                                        pgGrid[cc, endline + RowSub].Value = "";
                                    }
                                    else
                                    {
                                        // No source row is left, so this row becomes empty.
                                        pgGrid[cc, endline].Value = "";
                                    }
                                }

                                // Styles do not move with values, so the colour is set again:
                                // ForestGreen for ';' rows, otherwise the colour of column 0.
                                if (pgGrid.getValue(1, endline).ToString().Trim().StartsWith(";"))
                                {
                                    // Colours every edited column.
                                    for (cc = 1; cc < pgGrid.ColumnCount; cc++)
                                    {
                                        // Green for rows that start with ';'.
                                        pgGrid[cc, endline].Style.ForeColor = Color.ForestGreen;
                                    }
                                }
                                else
                                {
                                    // Other rows take the colour of column 0.
                                    for (cc = 1; cc < pgGrid.ColumnCount; cc++)
                                    {
                                        // Takes the colour of column 0 in the same row.
                                        pgGrid[cc, endline].Style.ForeColor = pgGrid[0, endline].Style.ForeColor;
                                    }
                                }
                            }
                            // Adds this run's length to the rows removed so far.
                            tas = tas + RowSub;
                            // Closes the run.
                            firstflg = false;
                        }
                    }
                }

                // Several selected rows shrink to the topmost one.
                if (pgGrid.SelectedRows.Count > 1)
                {
                    // Starts above any real index.
                    int selectrow = pgGrid.RowCount;
                    // Finds the smallest selected index.
                    for (rr = 0; rr < pgGrid.SelectedRows.Count; rr++)
                    {
                        // A smaller index replaces the current one.
                        if (selectrow > pgGrid.SelectedRows[rr].Index)
                        {
                            // Keeps the topmost row.
                            selectrow = pgGrid.SelectedRows[rr].Index;
                        }
                    }
                    // Clears the selection first.
                    pgGrid.ClearSelection();
                    // Selects the topmost original row.
                    pgGrid.Rows[selectrow].Selected = true;

                }
            }
            else
            {
                // On other tabs the plain grid type is enough, since rows are not moved.
                DataGridView pgGrid = GetDataGridView(SelectTab.SelectedTab);
                pgGrid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
                endrows = pgGrid.RowCount;      //  2006/07/06 パフォーマンス向上対応
                // Clears columns 1 and up of each selected row; the row count and column 0 stay as
                // they are.
                for (rr = 0; rr < pgGrid.SelectedRows.Count; rr++)
                {
                    // Column 0 is skipped.
                    for (cc = 1; cc < pgGrid.ColumnCount; cc++)
                    {
                        // Blanks this cell of the selected row.
                        pgGrid[cc, pgGrid.SelectedRows[rr].Index].Value = "";
                    }
                }

                // As on tab 0, the selection shrinks to the topmost row.
                if (pgGrid.SelectedRows.Count > 1)
                {
                    // Starts above any real index.
                    int selectrow = pgGrid.RowCount;
                    // Finds the smallest selected index.
                    for (rr = 0; rr < pgGrid.SelectedRows.Count; rr++)
                    {
                        // A smaller index replaces the current one.
                        if (selectrow > pgGrid.SelectedRows[rr].Index)
                        {
                            // Keeps the topmost row.
                            selectrow = pgGrid.SelectedRows[rr].Index;
                        }
                    }
                    // Clears the selection first.
                    pgGrid.ClearSelection();
                    // Selects the single row.
                    pgGrid.Rows[selectrow].Selected = true;

                }
            }

            // Runs for both branches after the cells have changed.
            EndLineUpdate(TaskTabControl.SelectedIndex);		// 最終行の更新

            //アイドルコマンド抑圧処置
            programGridView.EditStatus = false;
            // Runs after EditStatus is cleared.
            currentCellChanged();
        }

        /// <summary>
        ///データ編集削除コマンドが有効か無効かを決定する
        /// </summary>
        CommandStates IEditDeleteCommand.GetCommandState()
        {
            // Same focus rule as the other edit commands.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // Finds the grid of the selected task page.
            DataGridView pgGrid = GetDataGridView(SelectTab.SelectedTab);
            // Without focus the delete command is not offered.
            if (!pgGrid.Focused)
            {
                // No focus: None.
                return (CommandStates.None);
            }
            else
            {
                // Focus: the command is offered.
                return (CommandStates.Enabled);
            }
        }
        #endregion

        #region【検索】

        /// <summary>
        /// 検索コマンドの実行
        /// </summary>
        void IEditFindCommand.Execute()
        {
            // Delegates to the private find method.
            editFindCommand();
        }

        /// <summary>
        /// 検索開始
        /// </summary>
        private void editFindCommand()
        {
            // Resets the last found position of every task tab to (-1, -1) with empty text, so a
            // new search starts from the beginning.
            InitializeLastFindedPositionDictionary();
            // The true argument goes to CreateSearchDialogCreateInfo, which builds the dialog's
            // settings.
            SearchDialogCreateInfo createInfo = CreateSearchDialogCreateInfo(true);

            // The dialog is kept in searchDlg, so a new find command replaces the reference.
            searchDlg = SearchDialog.Create(createInfo);
            // Makes the dialog an owned form of the form that holds mMyControl, so it stays above
            // that form and is minimized and closed with it.
            mMyControl.FindForm().AddOwnedForm(searchDlg);
            // Show is modeless, so the editor can still be used while the dialog is open.
            searchDlg.Show();
        }
        /// <summary>
        ///検索コマンドの有効化状態設定による。
        /// </summary>
        CommandStates IEditFindCommand.GetCommandState()
        {
            // Find follows the same focus rule as the edit commands.
            TabControl SelectTab = GetTabControl(programTabControl.SelectedTab);
            // Finds the grid of the selected task page.
            DataGridView pgGrid = GetDataGridView(SelectTab.SelectedTab);
            // Without focus the find command is not offered.
            if (!pgGrid.Focused)
            {
                // No focus: None.
                return (CommandStates.None);
            }
            else
            {
                // Focus: the command is offered.
                return (CommandStates.Enabled);
            }
        }


        /// <summary>
        /// 検索位置を初期化します.
        /// </summary>
        private void InitializeLastFindedPositionDictionary()
        {
            // Diactionaryを新たに生成
            mLastFindedPositionDictionary = new Dictionary<string, FindedPositionCellInfo>();

            //プログラムエディタの全タブを走査する

            foreach (TabPage programTabPage in programTabControl.TabPages)
            {
                //プログラムエディタタブからタスクタブコントロールを抽出
                TabControl taskTabControl = GetTabControl(programTabPage);

                //タスクタブコントロールの全タブを走査
                foreach (TabPage taskTabPage in taskTabControl.TabPages)
                {
                    //検索位置情報をDictionaryに保持する
                    mLastFindedPositionDictionary[taskTabPage.Name] = new FindedPositionCellInfo("", new Point(-1, -1));
                }
            }
        }


        /// <summary>
        /// Replaces mIsUserOperationDictionary with a new dictionary that has one false entry for
        /// each task grid in each program tab, keyed by the grid's Name rather than the task page's
        /// name; grids that share a Name share one entry.
        /// </summary>
        private void InitializeIsUserOperationDictionary()
        {
            // Diactionaryを新たに生成
            mIsUserOperationDictionary = new Dictionary<string, bool>();


            //プログラムエディタの全タブを走査する
            foreach (TabPage programTabPage in programTabControl.TabPages)
            {
                //プログラムエディタタブからタスクタブコントロールを抽出
                TabControl taskTabControl = GetTabControl(programTabPage);

                //タスクタブコントロールの全タブを走査
                foreach (TabPage taskTabPage in taskTabControl.TabPages)
                {
                    //タスクGridを抽出
                    DataGridView dgv = GetDataGridView(taskTabPage);

                    //ユーザー操作フラグをDictionaryに保持する
                    mIsUserOperationDictionary[dgv.Name] = false;
                }
            }
        }


        /// <summary>
        /// Rebuilds mFindResultInfoList with one FindResultInfo per program tab, in tab order, each
        /// holding one empty TaskFindResultInfo per task tab. Entry [p].InfoList[t] therefore
        /// belongs to program tab p and task tab t, and tabs added later have no entry until this
        /// runs again.
        /// </summary>
        private void InitializeFindResultInfoList()
        {
            // A new list replaces the old one, so earlier results are dropped.
            mFindResultInfoList = new List<FindResultInfo>();
            // One result entry is made for each program tab, in tab order.
            foreach (TabPage programTabPage in programTabControl.TabPages)
            {
                // Result holder for the task tabs of this program tab.
                FindResultInfo resultInfo = new FindResultInfo();
                // Finds the task tab control of this program tab.
                TabControl taskTabControl = GetTabControl(programTabPage);
                // One entry is added for each task tab, in tab order.
                foreach (TabPage taskTabPage in taskTabControl.TabPages)
                {
                    // Each task tab starts with an empty result.
                    resultInfo.InfoList.Add(new TaskFindResultInfo());
                }

                // Added after its task entries are filled, so its index matches the program tab
                // index.
                mFindResultInfoList.Add(resultInfo);
            }
        }

        #endregion
    }
}
