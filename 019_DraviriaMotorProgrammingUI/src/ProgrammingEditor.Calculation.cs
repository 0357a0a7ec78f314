/*
 * Evaluates the arithmetic formulas typed into the editor's data grids, writes each result or an
 * error marker beside it, and rebuilds the program's user-data list from the results; it also
 * resizes the tab and grid controls and starts print preview. CalculationRun drives the work: for
 * each row it rewrites &H and &B literals to decimal with Hex2DEC and Bin2DEC, then calls eval.
 * eval replaces row names with their values, checks the formula's shape, collapses parenthesised
 * parts and hands the rest to the recursive calcSimpleFormula. Failure is signalled through the
 * shared FLG_DataCalAbend field, which CalculationRun sets to true and eval's helpers set to
 * false, together with message boxes shown where the failure is found. Grid column 0 holds a row's
 * name, column 1 its formula and column 2 the computed value.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Syritia.UIFramework;
using Draviria.IntegrationUI;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingUI.Properties;

namespace Draviria.MotorProgrammingUI
{
    /// <summary>
    /// マシン制御用プログラミングエディター
    /// </summary>
    /// <remarks>
    /// マシン制御用プログラミングエディターのビューコンポーネントです。
    /// </remarks>
    public partial class ProgrammingEditor : UserControl, IToolboxCategoryProvider, IProgramEditorControl, IEditorControl, ITransactionProvider,
        IEditCommand, IEditCutCommand, IEditCopyCommand, IEditPasteCommand, IEditInsertCommand, IEditDeleteCommand, IEditFindCommand, IEditReplaceCommand,
        IFilePrintCommand, IProgramCommand, IProgramCompileCommand, IProgramDownloadCommand, IProgramUploadCommand, IProgramCompileDownloadCommand,
        IProgramPasswordSetCommand, IProgramSaveCommand, IProgramLoadCommand, IProgramClearCommand, IProgramRunCommand, IProgramContinueCommand,
        IProgramStopCommand, IProgramNewCommand, IProgramAddCommand, IProgramDelCommand, IProgramImportCommand, IProgramExportCommand, IJumpableUri
    {
        #region 計算処理
        /// <summary>
        /// Runs in two passes. The first pass validates and evaluates every row of every data tab
        /// and stops at the first bad row, marking it red. The second pass runs only if all rows
        /// passed: it rebuilds prgCommon.PrgCodeData.UDatas from column 2 and marks the program as
        /// needing a new compile.
        /// </summary>
        public void CalculationRun()
        {
            short i;
            string Temp_Str;
            short[] Conv_Err = new short[2];
            string cal_Str;
            bool blRslt;        // 2011.08.30 Add
            short j, k;
            double lost;
            // Declared outside the row loop, so it keeps its last value between rows; it starts at
            // 0.
            long Calculation_Value = 0;
            // eval and its helpers only ever set this flag to false, so it must be true before the
            // first row is evaluated for a failure to be detectable.
            FLG_DataCalAbend = true;
            // データタブのRowCount分 For

            for (j = 0; j < this.DataTabControl.TabCount; j++)
            {
                // Tab index j is also used as the index into DataTbl, so tab order and table order
                // must match.
                DataGridView dataGridView = GetDataGridView(this.DataTabControl.TabPages[j]);

                // minVal and maxVal bound the allowed result for every row of this tab; result
                // holds each row's parsed value.
                double minVal = 0;
                double maxVal = 0;
                double result = 0;


                // サイズの下限、上限を設定
                if (prgCommon.programmingTbl.DataTbl[j].size == 1)
                {
                    // A one-byte entry is always treated as unsigned, whatever signedFlag says.
                    minVal = 0;
                    maxVal = 255;
                }
                else if (prgCommon.programmingTbl.DataTbl[j].size == 2)
                {
                    if (prgCommon.programmingTbl.DataTbl[j].signedFlag == true)
                    {
                        minVal = -32768;
                        maxVal = 32767;
                    }
                    else
                    {
                        minVal = 0;
                        maxVal = 65535;
                    }
                }
                else if (prgCommon.programmingTbl.DataTbl[j].size == 4)
                {
                    if (prgCommon.programmingTbl.DataTbl[j].signedFlag == true)
                    {
                        minVal = -2147483648;
                        maxVal = 2147483647;
                    }
                    else
                    {
                        minVal = 0;
                        maxVal = 4294967295;
                    }
                }
                else if (prgCommon.programmingTbl.DataTbl[j].size == 8)
                {
                    if (prgCommon.programmingTbl.DataTbl[j].signedFlag == true)
                    {
                        minVal = -9223372036854775808;
                        maxVal = 9223372036854775807;
                    }
                    else
                    {
                        minVal = 0;
                        maxVal = 18446744073709551615;
                    }
                }
                else
                {
                    //パラメータデータに対応できないため4バイト符号ありを既定値とする
                    if (prgCommon.programmingTbl.DataTbl[j].signedFlag == true)
                    {
                        // Any size other than 1, 2, 4 or 8 falls back to the 4-byte limits, still
                        // honouring signedFlag.
                        minVal = -2147483648;
                        maxVal = 2147483647;
                    }
                    else
                    {
                        minVal = 0;
                        maxVal = 4294967295;
                    }
                }

                // The limits above were read from DataTbl before the second pass refreshes size
                // and signedFlag, so they reflect the table as it stood when this run began.
                for (i = 0; i < dataGridView.RowCount; i++)
                {
                    // Reset for each row, because a nonzero code from one row would otherwise send
                    // the next row down the error branch.
                    Conv_Err[0] = 0;
                    Conv_Err[1] = 0;

                    // An empty cell becomes an empty formula, which eval returns as 0.
                    if (dataGridView[1, i].Value != null)
                    {
                        cal_Str = dataGridView[1, i].Value.ToString().Trim();
                    }
                    else
                    {
                        cal_Str = "";
                    }

                    // Hex literals are rewritten first, and binary literals only if that
                    // succeeded, so that the error code reported belongs to the first conversion
                    // that failed. For example "&HFF+1" becomes "255+1" before eval sees it. A
                    // data size of 4 is passed, so no sign extension is applied.
                    Hex2DEC(cal_Str, out cal_Str, out Conv_Err[0], 4);
                    if (Conv_Err[0] == 0)
                    {
                        Bin2DEC(cal_Str, out cal_Str, out Conv_Err[1], 4);
                    }

                    // Both codes are 0 only when every &H and &B literal was converted; the else
                    // branch below reports which one failed.
                    if (Conv_Err[0] == 0 && Conv_Err[1] == 0)
                    {
                        // eval returns 0 on any failure and signals it by clearing
                        // FLG_DataCalAbend, so the 0 alone cannot tell success from failure.
                        Temp_Str = eval(cal_Str).ToString();

                        // CheckCLng is skipped when eval failed; the flag is then handled by the
                        // block that follows.
                        if (FLG_DataCalAbend == true)
                        {
                            blRslt = prgCommon.CheckCLng((Temp_Str), out Calculation_Value);
                        }
                        else
                        {
                            blRslt = true;
                        }

                        // Checks the integer form of the result against the limits. A failed
                        // conversion or an out-of-range value marks column 2 red, shows a message,
                        // selects the cell and ends the whole run.
                        if (blRslt == false || Calculation_Value < minVal || maxVal < Calculation_Value)
                        {
                            FLG_DataCalAbend = true;
                            dataGridView[2, i].Value = Strings.IllegalRange;
                            dataGridView[2, i].Style.BackColor = Color.Red;
                            dataGridView[2, i].Style.SelectionBackColor = Color.Red;
                            MessageBox.Show(Strings.IllegalRangeMessage, Strings.DataTitle);
                            dataGridView[2, i].Selected = true;
                            // Returning here skips the second pass, so UDatas keeps what the last
                            // complete run produced.
                            return;
                        }

                        // eval failed. Each path that clears the flag has already shown its own
                        // message box, so only the cell is marked here before the run ends.
                        if (FLG_DataCalAbend == false)
                        {
                            FLG_DataCalAbend = true;
                            dataGridView[2, i].Value = "<" + Strings.CannotCalculate + ">";
                            dataGridView[2, i].Style.BackColor = Color.Red;
                            dataGridView[2, i].Style.SelectionBackColor = Color.Red;
                            dataGridView[2, i].Selected = true;
                            return;
                        }

                        // Parses the same text again as a double for a second range check with the
                        // same limits.
                        result = double.Parse(Temp_Str);
                        if (result <= maxVal && result >= minVal)
                        {
                            dataGridView[2, i].Value = Temp_Str;
                            // Copies the input cell's colours so that red marking left by an
                            // earlier failed run is cleared once the row evaluates.
                            dataGridView[2, i].Style.BackColor = dataGridView[1, i].Style.BackColor;
                            dataGridView[2, i].Style.SelectionBackColor = dataGridView[1, i].Style.SelectionBackColor;
                        }
                        else
                        {
                            // Sets the flag back to true before leaving, ready for the next run.
                            FLG_DataCalAbend = true;
                            dataGridView[2, i].Value = "<" + Strings.IllegalRange + ">";
                            dataGridView[2, i].Style.BackColor = Color.Red;
                            dataGridView[2, i].Style.SelectionBackColor = Color.Red;
                            MessageBox.Show(Strings.IllegalRangeMessage, Strings.DataTitle);
                            dataGridView[2, i].Selected = true;
                            return;
                        }
                    }
                    else
                    {
                        // When both conversions were attempted, a hex error takes priority because
                        // the binary pass only runs after hex succeeded.
                        if (Conv_Err[0] != 0)
                        {
                            dataGridView[2, i].Value = "<" + Strings.HexNumberInvalid + ">";
                        }
                        else
                        {
                            dataGridView[2, i].Value = "<" + Strings.BinaryNumberInvalid + ">";
                        }
                        dataGridView[2, i].Style.BackColor = Color.Red;
                        dataGridView[2, i].Style.SelectionBackColor = Color.Red;

                        // Code 1 means more digits than the data size allows (8 hex or 32 binary
                        // at size 4). Code 2 means an invalid character, or a marker with nothing
                        // after it.
                        if (Conv_Err[0] == 1 || Conv_Err[1] == 1)
                        {
                            if (Conv_Err[0] == 1)
                            {
                                MessageBox.Show(Strings.HexNumberDigitsOverMesssage, Strings.DataTitle);
                            }
                            else
                            {
                                MessageBox.Show(Strings.BinaryNumberDigitsOverMesssage, Strings.DataTitle);
                            }
                        }
                        else if (Conv_Err[0] == 2)
                        {
                            // On error cal_Str holds the converter's partial output, the digits
                            // read so far plus the bad character. For example "&H1G" yields "1G"
                            // in the message.
                            string msg = string.Format(Strings.IllegalRangeInputHexData, cal_Str);
                            MessageBox.Show(msg, Strings.DataTitle);
                        }
                        else
                        {
                            string msg = string.Format(Strings.IllegalRangeInputBinaryData, cal_Str);
                            MessageBox.Show(msg, Strings.DataTitle);
                        }

                        // Selects the input cell rather than the result cell, because the problem
                        // lies in the typed literal.
                        dataGridView[1, i].Selected = true;
                        return;
                    }
                }
            }

            // Delete Ready structure
            if (prgCommon.PrgCodeData.UDatas.Count > 0)
            {
                // The list is emptied and refilled so that it always holds exactly one entry per
                // data tab, in tab order.
                prgCommon.PrgCodeData.UDatas.Clear();
            }

            UserData UD;
            // Calculation Pass  Write ready structure
            for (j = 0; j < this.DataTabControl.TabCount; j++)
            {
                DataGridView dataGridView = GetDataGridView(this.DataTabControl.TabPages[j]);

                UD = new UserData();
                // The tab's caption becomes the entry's name.
                UD.name = this.DataTabControl.TabPages[j].Text;
                //サイズをカートリッジテーブルから取得
                prgCommon.programmingTbl.DataTbl[j].size = (short)(prgCommon.programmingTbl.VariableTbl[prgCommon.programmingTbl.DataTbl[j].startCode].size / 8);
                if ((prgCommon.programmingTbl.DataTbl[j].size * 8) < prgCommon.programmingTbl.VariableTbl[prgCommon.programmingTbl.DataTbl[j].startCode].size)
                    prgCommon.programmingTbl.DataTbl[j].size++;
                //符号有無をカートリッジテーブルから取得
                prgCommon.programmingTbl.DataTbl[j].signedFlag = prgCommon.programmingTbl.VariableTbl[prgCommon.programmingTbl.DataTbl[j].startCode].signedFlag;
                // The refreshed size is copied into the entry; the refreshed size and signedFlag
                // are what the next run's range checks will use.
                UD.size = prgCommon.programmingTbl.DataTbl[j].size;

                // Every row contributes one value, so dt has as many items as the grid has rows.
                for (k = 0; k < dataGridView.RowCount; k++)
                {
                    if (dataGridView[2, k].Value != null)
                    {
                        cal_Str = dataGridView[2, k].Value.ToString().Trim();
                    }
                    else
                    {
                        cal_Str = "";
                    }
                    // Column 2 was filled by the first pass; text that CheckCDbl cannot read, such
                    // as a blank cell, is stored as 0 on the next lines.
                    blRslt = prgCommon.CheckCDbl(cal_Str, out lost);
                    if (blRslt == true)
                    {
                        UD.dt.Add(lost);
                    }
                    else
                    {
                        UD.dt.Add(0);
                    }
                }

                prgCommon.PrgCodeData.UDatas.Add(UD); //データ用配列へ書きこむ
            }
            // New data invalidates the last compile, and the program is flagged as changed.
            C_Compile_OK = false;
            isProgramDirty = true;
        }
        #endregion 計算処理

        #region 計算処理 Sub

        /// <summary>
        /// Rewrites each "&amp;H" or "&amp;h" literal in InString as a decimal number and returns
        /// the rewritten formula in OutString. ErrFlg is 0 on success, 1 when a literal has more
        /// than DatSiz*2 digits, and 2 on an invalid character or a marker with nothing after it.
        /// Positions passed to prgCommon.Mid run from 1 up to the length.
        /// </summary>
        public void Hex2DEC(string InString, out string OutString, out short ErrFlg, short DatSiz)
        {
            string Chr1;
            string Chr2;
            string Temp = "";
            string Tmp_Hex;
            int Hex_Val;
            // RetFlg becomes 1 when a literal ended at an operator or parenthesis, and stays 0
            // when its digits ran to the end of the string.
            short RetFlg = 0;
            ErrFlg = 0;
            int si;
            int ci;
            int di;
            int DIG_Pos = 0;

            // StringLen is re-read on each pass because InString shrinks or grows as literals are
            // replaced.
            for (ci = 1; ci <= prgCommon.StringLen(InString); ci++)
            {
                if (prgCommon.Mid(InString, ci, 2) == "&H" || prgCommon.Mid(InString, ci, 2) == "&h")
                {
                    DIG_Pos = ci;
                    // Requires at least one character after the two-character marker; "&H" alone
                    // yields code 2 with an empty OutString.
                    if (prgCommon.StringLen(InString) - DIG_Pos < 2)
                    {
                        ErrFlg = 2;
                        OutString = Temp;
                        return;
                    }
                    // Collects hex digits in Temp until a terminator is reached.
                    for (si = ci + 2; si <= prgCommon.StringLen(InString); si++)
                    {
                        Chr1 = prgCommon.Mid(InString, si, 1);
                        Chr2 = Chr1.ToUpper();
                        RetFlg = 0;
                        if (Chr1 == "0" || Chr1 == "1" || Chr1 == "2" || Chr1 == "3" || Chr1 == "4" || Chr1 == "5" || Chr1 == "6" || Chr1 == "7" || Chr1 == "8" || Chr1 == "9" || Chr2 == "A" || Chr2 == "B" || Chr2 == "C" || Chr2 == "D" || Chr2 == "E" || Chr2 == "F")
                        {
                            Temp += Chr1;
                        }
                        else
                        {
                            // Only the operators + - * / and the parentheses may end a literal;
                            // any other character stops with code 2.
                            if (Chr1 != "(" && Chr1 != ")" && Chr1 != "*" && Chr1 != "/" && Chr1 != "+" && Chr1 != "-")
                            {
                                ErrFlg = 2;
                                OutString = Temp + Chr1;
                                return;
                            }
                            RetFlg = 1;
                            di = si;
                            // Pushing si to the end makes the inner loop stop after this
                            // replacement.
                            si = prgCommon.StringLen(InString);
                            if (prgCommon.StringLen(Temp) > DatSiz * 2)
                            {
                                ErrFlg = 1;
                                OutString = Temp;
                                return;
                            }
                            // Pads or sign-extends the digits to eight hex characters for the
                            // given size before converting them to a decimal value.
                            Tmp_Hex = ExtSgnHex(Temp, DatSiz);
                            Hex_Val = prgCommon.strToInt("&H" + Tmp_Hex);
                            string Tmp_Dec = ((Hex_Val).ToString());
                            Temp = "";
                            // Negative values are wrapped in parentheses so that the sign cannot
                            // be read as an operator joining the preceding text.
                            if (prgCommon.Left(Tmp_Dec, 1) == "-")
                            {
                                Tmp_Dec = "(" + Tmp_Dec + ")";
                            }

                            // Splices the decimal text over the marker and digits, keeping the
                            // terminator and everything after it. For "&HFF+1": DIG_Pos 1, di 5,
                            // so the result is "" + "255" + "+1" = "255+1".
                            InString = prgCommon.Mid(InString, 1, DIG_Pos - 1) + Tmp_Dec + prgCommon.Mid(InString, di, prgCommon.StringLen(InString) - di + 1);
                            // Moves the outer scan to the last character of the inserted number;
                            // the loop's increment then resumes just after it. For "255+1" ci
                            // becomes 3 and scanning resumes at position 4.
                            ci = DIG_Pos - 1 + prgCommon.StringLen(Tmp_Dec);
                        }
                    }
                    // Handles a literal that ends the string. Here si is one past the end, so di
                    // is the last position and nothing after the digits is appended.
                    if (RetFlg == 0)
                    {
                        di = si - 1;
                        //DataSizeチェック
                        if(prgCommon.StringLen(Temp) > DatSiz * 2)
                        {
                            ErrFlg = 1;
                            OutString = Temp;
                            return;
                        }
                        Tmp_Hex = ExtSgnHex(Temp, DatSiz);
                        Hex_Val = prgCommon.strToInt("&H" + Tmp_Hex);
                        string Tmp_Dec = ((Hex_Val).ToString());
                        Temp = "";
                        if (prgCommon.Left(Tmp_Dec, 1) == "-")
                        {
                            Tmp_Dec = "(" + Tmp_Dec + ")";
                        }

                        InString = prgCommon.Mid(InString, 1, DIG_Pos - 1) + Tmp_Dec + prgCommon.Mid(InString, di, prgCommon.StringLen(InString) - di);
                        ci = DIG_Pos - 1 + prgCommon.StringLen(Tmp_Dec);
                        // Stops scanning once the replaced literal reaches the end of the string.
                        if (ci >= prgCommon.StringLen(InString))
                        {
                            break;
                        }
                    }
                }
            }
            // Reached only when no error occurred; a string with no markers comes back unchanged.
            OutString = InString;
        }

        /// <summary>
        /// Same scan-and-splice scheme as Hex2DEC for "&amp;B" or "&amp;b" literals. The digits
        /// must be 0 or 1, the length limit is DatSiz*8 bits, and prgCommon.BinToDec does the
        /// conversion. For example "&amp;B101*2" becomes "5*2".
        /// </summary>
        public void Bin2DEC(string InString, out string OutString, out short ErrFlg, short DatSiz)
        {
            string Chr1;
            string Temp = "";
            short RetFlg = 0;
            ErrFlg = 0;
            int di;
            int si;
            int ci;
            string Tmp_Dec;
            int DIG_Pos = 0;
            int Dig_Val;

            for (si = 1; si <= prgCommon.StringLen(InString); si++)
            {
                if (prgCommon.Mid(InString, si, 2) == "&B" || prgCommon.Mid(InString, si, 2) == "&b")
                {
                    DIG_Pos = si;
                    if (prgCommon.StringLen(InString) - DIG_Pos < 2)
                    {
                        ErrFlg = 2;
                        OutString = Temp;
                        return;
                    }
                    // Here si is the outer index and ci the inner one, the opposite of Hex2DEC.
                    for (ci = si + 2; ci <= prgCommon.StringLen(InString); ci++)
                    {
                        Chr1 = prgCommon.Mid(InString, ci, 1);
                        RetFlg = 0;
                        if (Chr1 == "0" || Chr1 == "1")
                        {
                            Temp += Chr1;
                        }
                        else
                        {
                            if (Chr1 != "(" && Chr1 != ")" && Chr1 != "*" && Chr1 != "/" && Chr1 != "+" && Chr1 != "-")
                            {
                                ErrFlg = 2;
                                OutString = Temp + Chr1;
                                return;     // 2011.08.30 Add
                            }
                            RetFlg = 1;
                            di = ci;
                            ci = prgCommon.StringLen(InString);
                            // With a size of 4 more than 32 binary digits gives code 1.
                            if (prgCommon.StringLen(Temp) > DatSiz * 8)
                            {
                                ErrFlg = 1;
                                OutString = Temp;
                                return;
                            }
                            // @編集データを抽出する。
                            Temp = ExtSgnBin(Temp, DatSiz);
                            Dig_Val = prgCommon.BinToDec(Temp, DatSiz);
                            Tmp_Dec = (Dig_Val.ToString());
                            Temp = "";
                            if (prgCommon.Left(Tmp_Dec, 1) == "-")
                            {
                                Tmp_Dec = "(" + Tmp_Dec + ")";
                            }
                            // The terminator at di is kept, so "&B101*2" becomes "5*2"; si is then
                            // moved to the end of the inserted number.
                            InString = prgCommon.Mid(InString, 1, DIG_Pos - 1) + Tmp_Dec + prgCommon.Mid(InString, di, prgCommon.StringLen(InString) - di + 1);
                            si = (DIG_Pos - 1) + prgCommon.StringLen(Tmp_Dec);
                        }
                    }
                    if (RetFlg == 0)
                    {
                        // @編集データが指定されている場合
                        di = ci - 1;
                        if (prgCommon.StringLen(Temp) > DatSiz * 8)
                        {
                            ErrFlg = 1;
                            OutString = Temp;
                            return;
                        }
                        // @編集データを抽出する。
                        Temp = ExtSgnBin(Temp, DatSiz);
                        Dig_Val = prgCommon.BinToDec(Temp, DatSiz);
                        Tmp_Dec = (Dig_Val.ToString());
                        Temp = "";
                        if (prgCommon.Left(Tmp_Dec, 1) == "-")
                        {
                            Tmp_Dec = "(" + Tmp_Dec + ")";
                        }
                        // The literal ran to the end of the string, so no tail is appended.
                        InString = prgCommon.Mid(InString, 1, DIG_Pos - 1) + Tmp_Dec + prgCommon.Mid(InString, di, prgCommon.StringLen(InString) - di);
                        si = (DIG_Pos - 1) + prgCommon.StringLen(Tmp_Dec);
                        if (si >= prgCommon.StringLen(InString))
                        {
                            break;
                        }
                    }
                }
            }
            OutString = InString;
        }

        // ﾊﾟﾗﾒｰﾀ名 ： sz		        : Byte ： データサイズ
        //            str               : 16進数文字列
        // 戻り値    ： 符号拡張した16進数文字列
        // 機　能    ： 編集データからデータサイズを抜き、符号拡張して返す
        // 補　足    ： なし
        public string ExtSgnHex(string str, int sz)
        {
            // For sizes 1 and 2 the input is cut to its last 2 or 4 hex digits, and the top digit
            // 8 to F is treated as a negative sign bit and extended with F. For example "F0" at
            // size 1 gives "FFFFFFF0", and "1A" at size 2 gives "0000001A".
            string buf;             // 一時格納用変数
            string sgn;
            string exdat = "";      // 戻り値用変数
            switch (sz)
            {
                case 1 :            // データサイズが1Byte
                    buf = "00" + str;
                    buf = buf.Substring(buf.Length - 2);
                    sgn = buf.Substring(0, 1).ToUpper();
                    if (sgn == "8" || sgn == "9" || sgn == "A" || sgn == "B" || sgn == "C" || sgn == "D" || sgn == "E" || sgn == "F")
                    {
                        exdat = "FFFFFF" + buf;
                    }
                    else
                    {
                        exdat = "000000" + buf;
                    }
                    break;
                case 2 :            // データサイズが2Byte
                    buf = "0000" + str;
                    buf = buf.Substring(buf.Length - 4);
                    sgn = buf.Substring(0, 1).ToUpper();
                    if (sgn == "8" || sgn == "9" || sgn == "A" || sgn == "B" || sgn == "C" || sgn == "D" || sgn == "E" || sgn == "F")
                    {
                        exdat = "FFFF" + buf;
                    }
                    else
                    {
                        exdat = "0000" + buf;
                    }
                    break;
                // Every other size only pads to eight digits, or keeps the last eight, with no
                // sign extension.
                default :           // データサイズが4Byte
                    buf = "00000000" + str;
                    exdat = buf.Substring(buf.Length - 8);
                    break;
            }
            return exdat;
        }

        /// <summary>
        /// The binary counterpart of ExtSgnHex. Sizes 1 and 2 keep the last 8 or 16 bits and repeat
        /// the top bit up to 32 bits; any other size pads to, or cuts to, 32 bits. For example
        /// "10000000" at size 1 gives twenty-four 1s followed by the input.
        /// </summary>
        private string ExtSgnBin(string str, int sz)
        {
            string buf;
            string exdat = "";
            switch (sz)
            {
                case 1:
                    buf = "00000000" + str;
                    buf = buf.Substring(buf.Length - 8);
                    if (prgCommon.Left(buf, 1) == "1")
                    {
                        exdat = "111111111111111111111111" + buf;
                    }
                    else
                    {
                        exdat = "000000000000000000000000" + buf;
                    }
                    break;
                case 2:
                    buf = "0000000000000000" + str;
                    buf = buf.Substring(buf.Length - 16);
                    if (prgCommon.Left(buf, 1) == "1")
                    {
                        exdat = "1111111111111111" + buf;
                    }
                    else
                    {
                        exdat = "0000000000000000" + buf;
                    }
                    break;
                default:
                    buf = "00000000000000000000000000000000" + str;
                    exdat = buf.Substring(buf.Length - 32);
                    break;
            }
            return exdat;
        }
        #endregion 計算処理 Sub

        #region 式を評価する Function
        /// <summary>
        /// 式を計算して結果を返す
        /// </summary>
        /// <param name="s">計算式</param>
        /// <returns>計算結果</returns>
        public double eval(string s)
        {
            // Evaluates with variable references allowed.
            return eval(s, false);
        }

        /// <summary>
        /// 式を計算して結果を返す
        /// </summary>
        /// <param name="s">計算式</param>
        /// <param name="referenceFlag">True:参照変数使用チェック有効 False:参照変数使用チェック無効</param>
        /// <returns>計算結果</returns>
        public double eval(string s, bool referenceFlag)
        {
            // 0 is returned both for an empty formula and for every failure; callers tell the two
            // apart through FLG_DataCalAbend.
            double result = 0;
            try
            {
                // All spaces are removed so that the position-based checks below see operators
                // next to their operands.
                string formulaStr = s.Trim().Replace(" ", "");

                if (prgCommon.StringLen(formulaStr) <= 0)
                {
                    return result; //if s equals "", return result=0
                }

                // Variable names must be replaced by numbers before the format check, which would
                // reject names that are not delimited by operators.
                if (replaceVariable(ref formulaStr, referenceFlag) == false)
                {
                    FLG_DataCalAbend = false;
                    return result;
                }

                if (CeckFormulaFormat(formulaStr) == false)
                {
                    FLG_DataCalAbend = false;
                    return result;
                }

                string tempStr = "";
                int pos;
                int size;
                double tempResult;
                // Repeatedly replaces an innermost parenthesised part whose content is not yet a
                // plain number with "(value)", until every parenthesised part is a number. For
                // example "2*(3+4)" becomes "2*(7)"; calcSimpleFormula then strips the parentheses
                // and returns 14.
                while (getFormulaInParentheses(formulaStr, out pos, out size))
                {
                    tempStr = formulaStr.Substring(pos, size);
                    tempResult = calcSimpleFormula(tempStr);
                    // pos is the index just after "(", so pos-1 keeps the text before the bracket,
                    // and pos+size+1 skips the closing one.
                    formulaStr = formulaStr.Substring(0, (pos - 1)) + "(" + tempResult.ToString() + ")" + formulaStr.Substring(pos + size + 1);
                }

                result = calcSimpleFormula(formulaStr);
            }
            catch (Exception)
            {
                // Any exception during evaluation is reported as invalid input and flagged as a
                // failure; result is still 0 at that point.
                MessageBox.Show("catch" + Strings.InputDataUnjust, Strings.DataTitle);
                FLG_DataCalAbend = false;
            }

            return result;
        }

        /// <summary>
        /// 出力データ、入力データ編集の文字列にあるの変数名を値に置き換える
        /// </summary>
        /// <param name="chkStr">置き換え対象文字列</param>
        /// <param name="referenceFlag">True:参照変数使用チェック有効 False:参照変数使用チェック無効</param>
        /// <returns>True:正常 False:異常</returns>
        private bool replaceVariable(ref string chkStr, bool referenceFlag)
        {
            // Checks every row name of every data tab against the formula. Each name found at an
            // operator boundary is replaced by that row's evaluated formula. With referenceFlag
            // true any such reference fails, so a referenced row's own formula may not name any
            // variable, itself included.
            string[] chModel = new string[1];
            for (int i = 0; i < this.DataTabControl.TabCount; i++)
            {
                DataGridView dataGridView = GetDataGridView(this.DataTabControl.TabPages[i]);
                for (int j = 0; j < dataGridView.RowCount; j++)
                {
                    // Splitting on the name gives the text between occurrences, and each split
                    // point is one candidate occurrence.
                    chModel[0] = dataGridView[0, j].Value.ToString();
                    string[] functionVal = chkStr.Split(chModel, System.StringSplitOptions.None);
                    bool matched = false;
                    for (int fi = 1; fi < functionVal.Length; fi++)
                    {
                        // Only occurrences bounded by operators, parentheses or the string ends
                        // count. For "A+AB" split on "A" giving ["", "+", "B"], the first point
                        // matches but the second does not, because "B" follows.
                        if (isVariableBoundary(functionVal, fi)) matched = true;
                    }
                    if (functionVal != null && functionVal.Length > 1 && matched)
                    {
                        if (referenceFlag)
                        {
                            // Reached only inside a nested evaluation, which allows one level of
                            // reference.
                            MessageBox.Show(Strings.CannotDubleReference, Strings.DataTitle);
                            return false;
                        }

                        double stc = 0;
                        if (dataGridView[1, j].Value != null)
                        {
                            string refSrc = dataGridView[1, j].Value.ToString().Trim();
                            string refStr;
                            short refErr;
                            // The referenced row's formula gets the same hex and binary rewriting
                            // as in CalculationRun; if that fails, its raw text is evaluated
                            // instead.
                            Hex2DEC(refSrc, out refStr, out refErr, 4);
                            if (refErr == 0)
                            {
                                Bin2DEC(refStr, out refStr, out refErr, 4);
                            }
                            // Passing true makes any variable inside the referenced formula fail;
                            // a failure in the nested eval clears FLG_DataCalAbend, while this
                            // method carries on with the returned 0.
                            stc = eval(refErr == 0 ? refStr : refSrc, true);
                        }
                        else
                        {
                            stc = 0;
                        }

                        // Rebuilds the formula: boundary occurrences get the value and others keep
                        // the name. With A = 10, "A+AB" becomes "10+AB".
                        chkStr = functionVal[0];
                        for (int fi = 1; fi < functionVal.Length; fi++)
                        {
                            if (!isVariableBoundary(functionVal, fi))
                            {
                                chkStr += chModel[0] + functionVal[fi];
                            }
                            else if (0 <= stc)
                            {
                                chkStr += stc.ToString() + functionVal[fi];
                            }
                            else
                            {
                                // Negative values are parenthesised so that they cannot merge with
                                // a preceding operator into a sequence that the format check
                                // rejects.
                                chkStr += "(" + stc.ToString() + ")" + functionVal[fi];
                            }
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Split point fi lies between pieces fi-1 and fi. An empty piece counts as a boundary only
        /// at the very start or end of the string, so "AA" (empty middle piece) is not a match.
        /// </summary>
        private bool isVariableBoundary(string[] pieces, int fi)
        {
            const string delimiters = "+-*/^()";
            string before = pieces[fi - 1];
            string after = pieces[fi];
            bool left = before.Length > 0 ? delimiters.IndexOf(before[before.Length - 1]) != -1 : fi == 1;
            bool right = after.Length > 0 ? delimiters.IndexOf(after[0]) != -1 : fi == pieces.Length - 1;
            return left && right;
        }

        /// <summary>
        /// 計算式の書式チェック
        /// </summary>
        /// <param name="s">チェック対象文字列</param>
        /// <returns>True:正常 False:異常</returns>
        private bool CeckFormulaFormat(string s)
        {
            // Checks the shape of the formula with position rules around parentheses and
            // operators; a failure shows a message and returns false. Parenthesis counts must
            // match, but their nesting order is not checked here.
            int index;
            int offset = 0;
            char chCheck;
            char[] chs = {'(' , ')'};
            int[] valNum = new int[2];

            // First pass: every parenthesis, left to right.
            while((index = s.IndexOfAny(chs,offset))!= -1)
            {
                // ( の場合
                if (s.Substring(index, 1) == "(")
                {
                    valNum[0]++;
                    if(index > 0)
                    {
                        char[] chMaeCheck = {'+','-','*','/','^','('};
                        chCheck = s.Substring( index -1, 1).ToCharArray()[0];
                        // A "(" must open the string or follow an operator or another "(", so
                        // "2(3)" is rejected.
                        if(Array.IndexOf(chMaeCheck,chCheck) == -1)
                        {
                            MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                            return false;
                        }
                    }

                    if(index == s.Length -1)
                    {
                        MessageBox.Show(Strings.InputDataUnjust, Strings.DataTitle);
                        return false;
                    }
                    
                    char[] chAtoCheck = {'*','/','^',')'};
                    chCheck = s.Substring(index + 1).ToCharArray()[0];
                    // A "(" may not be followed by * / ^ or ")", so "()" and "(*2)" are rejected,
                    // while a leading sign such as "(-3)" is allowed.
                    if(Array.IndexOf(chAtoCheck,chCheck) != -1)
                    {
                        MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                        return false;
                    }

                }
                // ) の場合
                else
                {
                    valNum[1]++;
                    if (index <= 0)
                    {
                        MessageBox.Show(Strings.InputDataUnjust, Strings.DataTitle);
                        return false;
                    }
                    char[] chMaeCheck = {'+','-','*','/','^','('};
                    chCheck = s.Substring( index -1, 1).ToCharArray()[0];
                    // A ")" may not follow an operator or "(", so "(2+)" is rejected.
                    if(Array.IndexOf(chMaeCheck,chCheck) != -1)
                    {
                        MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                        return false;
                    }

                    if (index < s.Length -1)
                    {
                        char[] chAtoCheck = {'+','-','*','/','^',')'};
                        chCheck = s.Substring(index + 1).ToCharArray()[0];
                        // After a ")" only an operator or another ")" may come, so "(2)3" is
                        // rejected.
                        if(Array.IndexOf(chAtoCheck, chCheck) == -1)
                        {
                            MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                            return false;
                        }
                    }
                }
                offset = index + 1;
            }

            // valNum counts "(" in slot 0 and ")" in slot 1.
            if (valNum[0] != valNum[1])
            {
                MessageBox.Show(Strings.InputDataUnjust, Strings.DataTitle);
                return false;
            }
            offset = 0;
            char[] chs1 = { '+', '-', '*', '/', '^' };
            // Second pass: every operator, left to right.
            while ((index = s.IndexOfAny(chs1, offset)) != -1)
            {
                char sval = s.Substring(index, 1).ToCharArray()[0];
                if (sval == '+' || sval == '-')
                {
                    if (index == s.Length - 1)
                    {
                        MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                        return false;
                    }
                    
                    char[] chAtoCheck = { '*', '/', '^' ,')'};
                    chCheck = s.Substring(index + 1).ToCharArray()[0];
                    // A + or - may start the formula or follow another operator, which is how
                    // signs such as "2*-3" pass, but it may not be followed by * / ^ or ")".
                    if(Array.IndexOf(chAtoCheck, chCheck) != -1)
                    {
                        MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                        return false;
                    }
                }
                else
                {
                    // * / and ^ need a real left operand, so they may not start the formula or
                    // follow an operator or "(".
                    if (index <= 0)
                    {
                        MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                        return false;
                    }
                    char[] chMaeCheck = { '+', '-', '*', '/', '^','(' };
                    chCheck = s.Substring(index - 1, 1).ToCharArray()[0];
                    if (Array.IndexOf(chMaeCheck, chCheck) != -1)
                    {
                        MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                        return false;
                    }

                    if (index == s.Length - 1)
                    {
                        MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                        return false;
                    }
                    char[] chAtoCheck = { '*', '/', '^', ')' };
                    chCheck = s.Substring(index + 1).ToCharArray()[0];
                    if (Array.IndexOf(chAtoCheck, chCheck) != -1)
                    {
                        MessageBox.Show(Strings.InvalidComputationFormula, Strings.DataTitle);
                        return false;
                    }
                }
                offset = index + 1;
            }
            return true;
        }

        /// <summary>
        /// カッコ内の式を返します。
        /// </summary>
        /// <param name="s">評価する式</param>
        /// <param name="pos">カッコによる式の開始位置</param>
        /// <param name="size">カッコによる式</param>
        /// <returns></returns>
        private bool getFormulaInParentheses(string s, out int pos, out int size)
        {
            // Walks the parentheses left to right with a stack of "(" positions, so each ")" pops
            // its matching "(" and the first ")" always closes an innermost pair. Returns true for
            // the first closed pair whose content CheckCDbl cannot read as a number, with pos just
            // after the "(" and size the content length. Returns false when every pair already
            // holds a number.
            char[] chs = { '(', ')' };
            int offset = 0;
            int index;
            int pt;
            int tmp;
            Stack<int> tmpStack = new Stack<int>();
            pos = 0;
            size = 0;

            while ((index = s.IndexOfAny(chs,offset)) != -1) 
            {
                if (s.Substring(index,1) == "(")
                {
                    pt = 1;
                    tmpStack.Push(index);
                }
                else
                {
                    pt = 2;
                }

                if (pt == 2)
                {
                    tmp = tmpStack.Pop() + 1;
                    pos = tmp;
                    size = index - tmp;
                    string tmp1 = s.Substring(pos,size);
                    double tmpval;
                    if (!prgCommon.CheckCDbl(tmp1,out tmpval))
                    {
                        return true;
                    }
                }
                offset = index + 1;
            }

            return false;
        }

        /// <summary>
        /// 演算子の位置情報を返す
        /// 演算子が+,-で先行して演算子があった場合は、位置情報を返さない
        /// </summary>
        /// <param name="s">文字列</param>
        ///  <param name="operators">演算子</param>
        /// <returns>演算子が存在した位置情報、演算子がなかった場合は-1を返す</returns>
        private int getLastIndexOfOperator(string s, char[] operators)
        {
            // -1 means the search starts from the end of the string.
            return getLastIndexOfOperator(s, operators, -1);
        }



        /// <summary>
        /// 演算子の位置情報を返す
        /// 演算子が+,-で先行して演算子があった場合は、先行演算子を元に位置情報を返す
        /// </summary>
        /// <param name="s">文字列</param>
        /// <param name="operators">演算子</param>
        /// <param name="start_index">検索を開始位置、-1の場合は最後から</param>
        /// <returns>演算子が存在した位置情報、演算子がなかった場合は-1を返す</returns>
        private int getLastIndexOfOperator(string s, char[] operators, int start_index)
        {
            int result;

            // Finds the rightmost matching operator at or before start_index.
            if (start_index < 0)
            {
                result = s.LastIndexOfAny(operators);
            }
            else
            {
                result = s.LastIndexOfAny(operators, start_index);
            }

            if (result != -1)
            {
                string val = s.Substring(result,1);
                // A + or - is a sign, not a binary operator, when it opens the string or follows
                // an operator, "(" or "E". The "E" case covers exponent text such as "1E+20" that
                // double.ToString can produce when values are put back into the formula.
                if (val == "+" || val == "-")
                {
                    if (result > 0)
                    {
                        string val1 = s.Substring(result - 1, 1);
                        if (val1 == "+" || val1 == "-" || val1 == "*" || val1 == "/" || val1 == "^" || val1 == "(" || val1 == "E")
                        {
                            // Searches again further left. For "2*-3" the "-" at index 2 follows
                            // "*", and no + or - is found before it, so -1 is returned.
                            return getLastIndexOfOperator(s, operators, result - 1);
                        }
                    }
                    else
                    {
                        // A sign at position 0 means no binary + or - exists to the right, so -1
                        // is returned.
                        return -1;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// カッコ無しの式を返す。
        /// </summary>
        /// <param name="s">計算式</param>
        /// <returns>計算結果</returns>
        private double calcSimpleFormula(string s)
        {

            // Evaluates a formula by splitting at the rightmost operator of the lowest precedence
            // and recursing on both sides. Splitting at the rightmost one makes operators of equal
            // precedence group from the left, so "8-2-1" = (8-2)-1 = 5.
            if (s == "") { return 0; }

            int index;
            double result = 0;

            // 加算、減算
            char[] chs1 = { '+', '-' };
            // Addition and subtraction bind loosest, so they are split first.
            index = getLastIndexOfOperator(s, chs1);

            string operatorChar;
            string[] mark;
            double left;
            double right;

            // 加算、減算
            if (index != -1)
            {
                operatorChar = s.Substring(index, 1);
                mark = new string[2] { s.Substring(0, index), s.Substring(index + 1) };

                left = calcSimpleFormula(mark[0]);
                right = calcSimpleFormula(mark[1]);

                if (operatorChar == "+")
                {
                    result = left + right;
                }
                else if (operatorChar == "-")
                {
                    result = left - right;
                }
                return result;
            }

            // 乗算、除算
            char[] chs2 = { '*', '/' };
            // Multiplication and division are split only when no binary + or - remains. For "2*-3"
            // this gives 2 and "-3", so -6.
            index = getLastIndexOfOperator(s, chs2);

            // 乗算、除算
            if (index != -1)
            {
                operatorChar = s.Substring(index, 1);
                mark = new string[2] { s.Substring(0, index), s.Substring(index + 1) };

                left = calcSimpleFormula(mark[0]);
                right = calcSimpleFormula(mark[1]);

                if (operatorChar == "*")
                {
                    result = left * right;
                }
                else if (operatorChar == "/")
                {
                    // Division by zero is not checked and follows double arithmetic.
                    result = left / right;
                }
                return result;
            }

            // べき乗
            char[] chs3 = { '^' };
            // Powers also split at the rightmost "^", so "2^3^2" gives (2^3)^2 = 64.
            index = getLastIndexOfOperator(s, chs3);

            int pn;

            // べき乗
            if (index != -1)
            {
                pn = 1;
                operatorChar = s.Substring(index, 1);
                mark = new string[2] { s.Substring(0, index), s.Substring(index + 1) };

                // A leading sign on the base is removed and applied after the power, so "-2^2"
                // gives -(2^2) = -4.
                if (mark[0].StartsWith("+") || mark[0].StartsWith("-"))
                {
                    if(mark[0][0] == '-')
                    {
                        pn = -1;
                    }
                    mark[0] = mark[0].Substring(1);
                }

                left = calcSimpleFormula(mark[0]);
                right = calcSimpleFormula(mark[1]);

                if (operatorChar == "^")
                {
                    result = pn * Math.Pow(left, right);
                }
                return result;
            }
            // 値
            char[] chs4 = { '(', ')' };
            // Only a plain value is left here, possibly wrapped in parentheses by eval or
            // replaceVariable. The parentheses are removed and doubled signs collapsed, so "-(-7)"
            // becomes "--7" and then "+7".
            if(s.IndexOfAny(chs4)!= -1)
            {
                s = s.Replace("(","");
                s = s.Replace(")","");
                s = s.Replace("+-","-");
                s = s.Replace("-+","-");
                s = s.Replace("--","+");
                s = s.Replace("++","+");
            }
            // Any text that CheckCDbl cannot read as a number, such as a name that was never
            // replaced, is reported as an invalid variable name and flags the evaluation as
            // failed.
            bool tmpVal = prgCommon.CheckCDbl(s, out result);
            if (!tmpVal)
            {
                MessageBox.Show(Strings.InvalidVariableName, Strings.DataTitle);
                FLG_DataCalAbend = false;
                return result;
            }
            return result;
        }
        /// <summary>
        /// Tests whether the text parses as a double with any number style, using the current
        /// culture.
        /// </summary>
        public bool IsNumeric(string str)
        {
            double result;
            return double.TryParse(str, System.Globalization.NumberStyles.Any, null, out result);
        }
        #endregion 式を評価する Function

        #region リサイズ処理
        private void ProgrammingEditor_SizeChanged(object sender, EventArgs e)  // V01L04 2012.02.08
        {
            // Resizing is ignored until ProgramDisplay_OK is true.
            if (ProgramDisplay_OK == true)
            {
                SizeChange();
            }
        }

        /// <summary>
        /// Sizes the tab controls and grids from the control's size, with fixed margins between
        /// nesting levels. For example a width of 1000 gives 975 for the program tabs, 945 for the
        /// task and data tabs and 915 for the grids.
        /// </summary>
        public void SizeChange()
        {
            // Program Tab page
            if (this.Width > 675)
            {
                // Below a width of 675 the program tabs keep a minimum width of 650; both branches
                // give 650 at exactly 675.
                programTabControl.Width = this.Width - 25;
            }
            else
            {
                programTabControl.Width = 650;
            }
            TaskTabControl.Width = programTabControl.Width - 30;
            DataTabControl.Width = programTabControl.Width - 30;
            programGridView.Width = TaskTabControl.Width - 30;
            dataGridView1.Width = TaskTabControl.Width - 30;

            if (this.Height > 200)
            {
                // Below a height of 200 a minimum of 165 applies. At a height of 600 this gives
                // 565, then 485 for the task and data tabs, 405 for the program grid and 445 for
                // the data grid.
                programTabControl.Height = this.Height - 35;
            }
            else
            {
                programTabControl.Height = 165;
            }
            TaskTabControl.Height = programTabControl.Height - 80;
            DataTabControl.Height = programTabControl.Height - 80;
            programGridView.Height = TaskTabControl.Height - 80;
            dataGridView1.Height = TaskTabControl.Height - 40;

            // Tab pages from index 1 onward copy their grid size from programGridView, so page 0
            // is left to the direct assignments above.
            for (int i = 1; i < TaskTabControl.TabPages.Count; i++)
            {
                ProgrammingEditorGridView ctlView = GetProgrammingEditorGridView(TaskTabControl.TabPages[i]);
                ctlView.Height = programGridView.Height;
                ctlView.Width = programGridView.Width;
            }

            for (int i = 1; i < DataTabControl.TabPages.Count; i++)
            {
                // Every DataGridView on each data tab page from index 1 onward takes
                // dataGridView1's size.
                foreach (Control ctl in DataTabControl.TabPages[i].Controls)
                {
                    if (ctl is DataGridView)
                    {
                        ctl.Height = dataGridView1.Height;
                        ctl.Width = dataGridView1.Width;
                    }
                }
            }
        }
        #endregion リサイズ処理
#region printing
// ================================================================= 2011.06.01 Add Start
        #region IFilePrintCommand メンバ

        void IFilePrintCommand.Execute()
        {
            // ダイアログ表示
            PrintSelectDialog dlg = new PrintSelectDialog(printDialogProgram, pageSetupDialogProgram);
            // The selection dialog receives the print and page setup dialogs so that they can be
            // opened from it; nothing happens unless it returns OK.
            DialogResult resDialog = dlg.ShowDialog();

            // プレビュー表示
            if (resDialog == DialogResult.OK)
            {
                // The chosen items are stored in mPrintSelectedList before the preview opens. The
                // printer settings from printDialogProgram are then copied to the document, and
                // the document is shown in the preview dialog.
                mPrintSelectedList = dlg.GetPrintSelectedList();

                // プリンタを設定
                printDocumentProgram.PrinterSettings = printDialogProgram.PrinterSettings;
                //プレビューダイアログに結びつけたげ
                printPreviewDialogProgram.Document = printDocumentProgram;
                //プレビューを開始
                printPreviewDialogProgram.ShowDialog();
            }
        }

        #endregion
        // ================================================================= 2011.06.01 Add End
#endregion

    }
}
