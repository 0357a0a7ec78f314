using System;
using System.Linq;
using System.Text;
using System.Reflection;
using System.IO;
using System.Windows.Forms;

using Draviria.MotorProgrammingCommon.Properties;

namespace Draviria.MotorProgrammingCommon
{
    public partial class ProgrammingCommon
    { 
        //*****************************************
        // subroutine charge code
        //*****************************************
        private bool subToCode(short s_start, short s_end, short subNo)
        {
            // Compiles rows s_start through s_end of subroutine subNo, appending bytes to
            // cdtbuff.dt from CDataOffset and advancing it. On any failure it sets errorLine (and
            // sometimes errorPoint or errorMessage) and returns false. Bytes already appended
            // before the failure stay in the buffer.
            string tmp;
            short a;
            bool ss;
            short i, j, k, l;
            byte md;
            short cdsize;
            string tmp2;
            int si;

            // Scratch mask for the label's address field. Only the first LabelTbl.CodeSize bytes
            // are filled, so that size must not exceed 65.
            byte[] mask = new byte[65];
            k = 0;
            l = 0;
            md = 0;
            bool hosei = false;
            cdsize = 0;

            if (s_start < 0 || s_end < 0)
            {
                return false;
            }

            else if (s_start > s_end - 1)
            {
                // Reached when s_start > s_end - 1, so a range needs at least two rows: start 5
                // and end 5 gives 5 > 4 and is rejected.
                return false;
            }

             
            for (i = s_start; i <= s_end; i++)
            {
                // The row's code size goes into the task 0 edit table before the row is
                // translated. It is stored even when the row later fails.
                PrgEditTask[0].PrgEditTbl[i].PrgOffset = getCodeSize(i);
                // Column 1 holds the label text. An empty cell means the row has no label, and a
                // leading ";" marks a comment, so no label code is emitted for it.
                tmp2 = getGridViewToString(1, i);
                if (tmp2 != "")
                {
                    if (tmp2.StartsWith(";"))
                    {
                    }
                    else
                    {
                        //次のプログラム行
                        a = getLineToPrgID(i, out k, out l, out md, 0, -1, out hosei, true);

                        // If the labelled row is not itself a program line (a != 1), the check is
                        // made against the first program line after it, searching up to mMaxLine
                        // inclusive. If none is found, no format check is made.
                        if (a != 1)
                        {
                            for (j = (short)(i + 1); j <= mMaxLine; j++)
                            {
                                a = getLineToPrgID(j, out k, out l, out md, 0, -1, out hosei, true);
                                if (a == 1)
                                {
                                    //サブルーチン分のformat check
                                    if (md != 0 && md != 1 && k != 2 && k != 4)
                                    {
                                        errorLine = i;
                                        errorPoint = 1;
                                        return false;
                                    }
                                    break;
                                }
                            }
                        }
                        else
                        {
                            if (md != 0 && md != 1 && k != 2 && k != 4)
                            {
                                errorLine = i;
                                errorPoint = 2;
                                return false;
                            }
                        }

                        //label code
                        for (j = 0; j < programmingTbl.LabelTbl.CodeSize; j++)
                        {
                            // Byte j of the label base code is read from the two characters at
                            // position 3 + j*2 of baseCode, so byte 0 comes from positions 3-4 and
                            // byte 1 from 5-6. The "&H0" prefix is the form strToByte is given.
                            tmp = "&H0" + Mid(programmingTbl.LabelTbl.baseCode, 3 + (j * 2), 2);
                            oCode[j] = strToByte(tmp);
                        }

                        for (j = 0; j < programmingTbl.LabelTbl.CodeSize; j++)
                        {
                            // The address mask uses the same layout, taken from the first
                            // AddressMask string.
                            tmp = "&H0" + Mid(programmingTbl.LabelTbl.AddressMask[0], 3 + (j * 2), 2);
                            mask[j] = strToByte(tmp);
                        }

                        // si becomes the 1-based position of this row's label in subroutine
                        // subNo's list. With duplicate names the last match wins. It stays -1 when
                        // the label is not listed.
                        si = -1;
                        for (j = 0; j < subTbl[subNo].lbls.Count; j++)
                        {
                            if (tmp2 == subTbl[subNo].lbls[j].LblName)
                            {
                                si = j + 1;
                            }
                        }

                        if (si > 0)
                        {
                            // Makes the number global by adding the label counts of all earlier
                            // subroutines. For example, with 3 labels in sub 0 and 2 in sub 1, the
                            // second label of sub 2 gets 2 + 3 + 2 = 7.
                            for (j = 0; j < subNo; j++) si = si + subTbl[j].lbls.Count;
                           
                            // setCode is given the label number and the address mask to combine
                            // into oCode. When the label was not found, oCode keeps the plain base
                            // code and is still written below.
                            ss = setCode(programmingTbl.LabelTbl.CodeSize, oCode, si, mask, false);
                            if (ss != true)
                            {
                                errorLine = i;
                                errorPoint = 1;
                                return false;
                            }
                        }

                        // The label bytes must fit before mMaxCodeSize. This branch sets errorLine
                        // only, while the instruction path below also sets errorMessage.
                        if ((CDataOffset + programmingTbl.LabelTbl.CodeSize) > mMaxCodeSize)
                        {
                            errorLine = i;
                            return false;
                        }
                        else
                        {
                            for (j = 0; j < programmingTbl.LabelTbl.CodeSize; j++)
                            {
                                cdtbuff.dt[CDataOffset + j] = oCode[j];
                            }

                            // When logging is on, the label bytes are appended to the log file
                            // under outputPath as two hex digits each, 16 per line, followed by
                            // one final line for the remainder, which may be empty.
                            if (EzSQLogFlag == 1)
                            {
                                var sw = outputPath + "ProgrammingCommon.ProgramCode.log";
                                StreamWriter output = new StreamWriter(sw, true, EncodingLog);

                                output.WriteLine("LABEL:");

                                tmp2 = "";
                                for (j = 0; j < programmingTbl.LabelTbl.CodeSize; j++)
                                {
                                    tmp = System.BitConverter.ToString(oCode, j, 1);
                                    if (StringLen(tmp) == 1)
                                    {
                                        tmp2 += "0" + tmp + " ";
                                    }
                                    else if (StringLen(tmp) == 0)
                                    {
                                        tmp2 += "00 ";
                                    }
                                    else
                                    {
                                        tmp2 += tmp + " ";
                                    }

                                    if ((j + 1) % 16 == 0)
                                    {
                                        output.WriteLine(tmp2);
                                        tmp2 = "";
                                    }

                                }
                                output.WriteLine(tmp2);
                                output.Close();
                            }
                            // CDataOffset moves only after the bytes are copied, so the next label
                            // or instruction starts right after them.
                            CDataOffset += programmingTbl.LabelTbl.CodeSize;
                        }
                    }
                }


                // Mode 1 with subNo asks whether this row yields code. 1 means emit code, 0 means
                // the row produces nothing, and any other value is an error for the row.
                a = getLineToPrgID(i, out k, out l, out md, 1, subNo, out hosei, true);
                if (a == 1)
                {
                    // The group-aware builder is used when the program task has groups. Both
                    // builders fill oCode and report the byte count in cdsize.
                    if (!programmingTbl.ProgramSettingTbl.programTask.GroupExist)
                    {
                        ss = getBaseCode(k, i, s_end, out cdsize, subNo);
                    }
                    else
                    {
                        ss = getBaseCodeGroupNo(k, i, s_end, subNo, out cdsize);
                    }

                    if (ss == true)
                    {
                        if (hosei == true)
                        {
                            oCode[0] = (byte)(oCode[0] & 0xff);
                        }

                        // Unlike the label check, overflow here also fills errorMessage with the
                        // size limit from the resource format string.
                        if ((CDataOffset + cdsize) > mMaxCodeSize)
                        {
                            errorLine = i;
                            errorMessage = String.Format(Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultSizeOverMessage, mMaxCodeSize);
                            return false;
                        }
                        else
                        {
                            for (j = 0; j < cdsize; j++)
                            {
                                cdtbuff.dt[CDataOffset + j] = oCode[j];
                            }

                            if (EzSQLogFlag == 1)
                            {
                            var sw = outputPath + "ProgrammingCommon.ProgramCode.log";
                                StreamWriter output = new StreamWriter(sw, true, EncodingLog);

                                // Log line numbers are 1-based (i + 1), matching the row numbers
                                // shown to the user.
                                output.WriteLine("line:" + (i + 1).ToString());
                                tmp2 = "";
                                for (j = 0; j < cdsize; j++)
                                {
                                    tmp = System.BitConverter.ToString(oCode, j, 1);
                                    if (StringLen(tmp) == 1)
                                    {
                                        tmp2 += "0" + tmp + " ";
                                    }
                                    else if (StringLen(tmp) == 0)
                                    {
                                        tmp2 += "00 ";
                                    }
                                    else
                                    {
                                        tmp2 += tmp + " ";
                                    }

                                    if ((j + 1) % 16 == 0)
                                    {
                                        output.WriteLine(tmp2);
                                        tmp2 = "";
                                    }

                                }
                                output.WriteLine(tmp2);
                                output.Close();
                            }
                            CDataOffset += cdsize;
                        }
                    }
                    else
                    {
                        errorLine = i;
                        return false;
                    }
                }
                else if (a == 0)
                {
                }
                else
                {
                    // Any result other than 0 or 1 fails the whole range at this row.
                    errorLine = i;
                    return false;
                }
                // Updated only after a row completes, so after a failure CompLineCount still names
                // the last row that finished.
                CompLineCount = CompLineOffset + i;
            }
            return true;
        }

        /// <summary>
        /// ラベル位置の確定
        /// </summary>
        /// <remarks></remarks>
        private bool getLabelPoint()
        {
            // Assigns byte positions: each label gets the running position and its row, each "sub"
            // row sets SubPnt on its subroutine, and the "end" row sets endPnt. For every
            // non-comment row it adds 4 for a non-empty label, then the row's getCodeSize. For
            // example, a labelled row 0 of size 8 puts the label at 0, and the next row starts at
            // 12. It always returns true.
            short ir;
            short point;
            bool result = false;
            string wTmp;

            result = true;

            point = 0;
            //中途挿入も考えて一旦すべてをチェック
            for (ir = 0; ir < Last_CNT; ir++)
            {
                string gridViewString = getGridViewToString(1, ir);
                // Rows whose label starts with ";" add nothing to the position, not even their
                // code size.
                if (Left(gridViewString, 1) != ";")
                {
                    if (gridViewString != "")
                    {
                        //アドレスデータ 
                        for (int iL = 0; iL < subTbl.Count; iL++)
                        {
                            for (int jL = 0; jL < subTbl[iL].lbls.Count; jL++)
                            {
                                if (subTbl[iL].lbls[jL].LblName == gridViewString)
                                {
                                    subTbl[iL].lbls[jL].LblPnt = point;
                                    subTbl[iL].lbls[jL].LblLine = ir;
                                }
                            }
                        }
                        // 4 bytes are counted for the label code, before the row's own code.
                        point += 4;
                    }

                    string gridViewString2 = getGridViewToString(2, ir);
                    if (gridViewString2 == "sub")
                    {
                        wTmp = getGridViewToString(3, ir);
                        // Index 0 of subTbl is the unnamed entry added by setSubName, so the name
                        // search starts at 1. The stored SubPnt already includes this row's 4
                        // label bytes, if any.
                        for (int iS = 1; iS < subTbl.Count; iS++)
                        {
                            if (subTbl[iS].SubName == wTmp)
                            {
                                subTbl[iS].SubPnt = point;
                            }
                        }
                    }
                    else if (gridViewString2 == "end")
                    {
                        endPnt = point;
                    }
                    // The row's own code size is counted after any sub or end mark, so those marks
                    // point at the start of this row's code.
                    point += getCodeSize(ir);
                }
            }

            return result;
        }

        //リスト名リスト作成
        public void setLabelName()
        {
            // Fills the list of the last FormatTbl entry with FmtID "L" with every trimmed,
            // non-empty, non-comment label from column 1. Duplicates are kept. When no such entry
            // exists, or it is at index 0, the list is left as it was.
            short j;
            short fmt_id = -1;

            for (j = 0; j < programmingTbl.FormatTbl.Count; j++)
            {
                //Label
                if (programmingTbl.FormatTbl[j].FmtID == "L")
                {
                    fmt_id = j;
                }
            }
            if (fmt_id > 0)
            {
                ListTbl[fmt_id].ListNames.Clear();
                for (j = 0; j < gridView.RowCount; j++)
                {
                    string gString = getGridViewToString(1, j);
                    if (gString.Trim().Length > 0)
                    {
                        if (!gString.Trim().StartsWith(";" ))
                        {
                            ListTbl[fmt_id].ListNames.Add(gString.Trim());
                        }
                    }
                }
            }
        }

        //サブルーチン名と開始引数を作成
        public void setSubName()
        {
            // Rebuilds subTbl. It starts with a blank entry at index 0, which is why the loops
            // here and in getLabelPoint start real subroutines at 1.
            int i, j;
            short r;
            short startLine;
            
            subTbl.Clear();
            SubroutineInfo subTblIndex = new SubroutineInfo();
            subTblIndex.subName = "";
            subTblIndex.subStartLine = 0;
            subTblIndex.subPnt = 0;
            subTbl.Add(subTblIndex);

            // Sub_StartCheck is called for every row, and its startLine output is not used here.
            for (r = 0; r < gridView.RowCount; r++)
            {
                //"sub"コードかどうか）
                Sub_StartCheck(r, out startLine);
            }

            // Every FmtID "R" format gets the subroutine names from index 1 on, in subTbl order.
            for (i = 0; i < programmingTbl.FormatTbl.Count; i++)
            {
                if (programmingTbl.FormatTbl[i].FmtID == "R")
                {
                    ListTbl[i].ListNames.Clear();
                    for (j = 1; j < subTbl.Count; j++)
                    {
                        ListTbl[i].ListNames.Add(subTbl[j].SubName);
                    }
                }
            }
        }

        
        //SPREADのCELLを文字列で取得する
        public string getGridViewToString(int ic, int ir)
        {
            // The DataGridView indexer takes column then row. A null cell value becomes an empty
            // string, so callers compare against "" rather than null.
            if (gridView[ic, ir].Value == null)
            {
                return "";
            }
            return gridView[ic, ir].Value.ToString();
        }

        //SPREADのカレントポジションを設定する
        ///'* <summary>
        ///'* 選択箇所の移動
        ///'* </summary>
        ///'* <param name="ic">カラム位置</param>
        ///'* <param name="ir">行</param>
        ///'* <remarks></remarks>
        public void setCurrentCell(int ic, int ir)
        {

            // Out-of-range coordinates are ignored. Otherwise all other selection is cleared so
            // exactly one cell ends up selected.
            if (0 <= ir && ir < gridView.RowCount && 0 <= ic && ic < gridView.ColumnCount)
            {
                gridView.ClearSelection();
                gridView[ic, ir].Selected = true;
            }
        }

        /// <summary>
        /// 指定したボタンの有効無効を設定する
        /// </summary>
        /// <param name="grpIndex">メニューグループのインデックス</param>
        /// <param name="itmIndex">メニューグループ内のインデックス</param>
        /// <param name="md">有効か無効か？</param>
        /// <remarks></remarks>
        public void setButtonEnable(int grpIndex, int itmIndex, bool md)
        {

            // Both indices are checked, so an out-of-range group or item is ignored without error.
            if (0 <= grpIndex && grpIndex < mToolStrip.Length)
            {
                if (0 <= itmIndex && itmIndex < mToolStrip[grpIndex].Items.Count)
                {
                    mToolStrip[grpIndex].Items[itmIndex].Enabled = md;
                }
            }

        }

        //ツールボタンの有効無効をすべて無効にする
        public void clrButtonEnable()
        {
            // A null toolbar array means nothing to disable. Otherwise every item in every group
            // is disabled.
            int ig;
            int ii;

            if (mToolStrip == null) return;
            
            for (ig = 0; ig < mToolStrip.Length; ig++)
            {
                for (ii = 0; ii < mToolStrip[ig].Items.Count; ii++)
                {
                    mToolStrip[ig].Items[ii].Enabled = false;
                }
            }
        }

        /// <summary>
        /// Converts PrgCodeInfo into the byte fields of PrgCodeData. Each text is space-padded and
        /// cut to its width: 16, 4, 12, 12, 14, 14 and 16 characters. Because the encoder may give
        /// a different byte count, Array.Resize then forces the exact width, cutting extra bytes or
        /// zero-filling short ones. For example, a name "AB" becomes "AB" plus 14 spaces, then 16
        /// bytes.
        /// </summary>
        public bool setValue()
        {
            string tmp;
            tmp = PrgCodeInfo.PrgName + "                ";
            tmp = tmp.Substring(0, 16);
            PrgCodeData.PrgNameB = EncodingInv.GetBytes(tmp);
            Array.Resize(ref PrgCodeData.PrgNameB, 16);

            tmp = PrgCodeInfo.PrgNum + "    ";
            tmp = tmp.Substring(0, 4);
            PrgCodeData.PrgNumB = EncodingInv.GetBytes(tmp);
            Array.Resize(ref PrgCodeData.PrgNumB, 4);

            tmp = PrgCodeInfo.ToolName + "            ";
            tmp = tmp.Substring(0, 12);
            PrgCodeData.ToolNameB = EncodingInv.GetBytes(tmp);
            Array.Resize(ref PrgCodeData.ToolNameB, 12);

            tmp = PrgCodeInfo.ToolVer + "            ";
            tmp = tmp.Substring(0, 12);
            PrgCodeData.ToolVerB = EncodingInv.GetBytes(tmp);
            Array.Resize(ref PrgCodeData.ToolVerB, 12);

            tmp = PrgCodeInfo.EdStartTime + "              ";
            tmp = tmp.Substring(0, 14);
            PrgCodeData.EdStartTimeB = EncodingInv.GetBytes(tmp);
            Array.Resize(ref PrgCodeData.EdStartTimeB, 14);

            tmp = PrgCodeInfo.EdRenewTime + "              ";
            tmp = tmp.Substring(0, 14);
            PrgCodeData.EdRenewTimeB = EncodingInv.GetBytes(tmp);
            Array.Resize(ref PrgCodeData.EdRenewTimeB, 14);

            tmp = PrgCodeInfo.DeviceType + "                ";
            tmp = tmp.Substring(0, 16);
            PrgCodeData.DeviceTypeB = EncodingInv.GetBytes(tmp);
            Array.Resize(ref PrgCodeData.DeviceTypeB, 16);

            // BitConverter writes these numbers in the machine's byte order.
            PrgCodeData.prgSizeB = System.BitConverter.GetBytes(PrgCodeInfo.prgSize);
            PrgCodeData.PrgLineB = System.BitConverter.GetBytes(PrgCodeInfo.PrgLine);

            PrgCodeInfo.CodeSum = 0;
            PrgCodeData.CodeSum = 0;

            bool result;

            // Every code block is swapped in groups of 4. The first failure returns false, leaving
            // blocks already swapped as they are.
            foreach(CodeData bCDatas in PrgCodeData.CDatas)
            {
                //Byteオーダー（リトルエンディアンかビッグエンディアン）入れ替え
                result = ReverseEndian(ref bCDatas.dt, 4);
                if (result != true) return false;
            }

            PrgCodeInfo.DataSum = 0;
            PrgCodeData.DataSum = 0;

            return true;
        }

        //初期化時のプログラムデータ作成
        public PrgCodeDataTbl GetClearData()
        {

            // Builds the header, code and user data for a new, empty program. The timestamp uses
            // the yyyyMMddHHmmss form (14 characters) and is written to both the start and renew
            // time fields.
            int i;
            int j;        
            string tmp;
            int ss = 0;
            Byte[] bss = new byte[2];
            Byte[] dt = new byte[2];
            PrgCodeDataTbl PrgCodeData2 = new PrgCodeDataTbl();

            ss = 0;
            tmp = "NewFile         ";
            PrgCodeData2.PrgNameB = EncodingInv.GetBytes(tmp);

            // Adds each field into ss as 16-bit words with the first byte high. dt[1] gets the
            // first byte, and on a little-endian machine ToInt16 reads dt[0] as the low byte, so
            // bytes 0x01, 0x02 give 0x0102. An odd trailing byte is not added.
            for (i = 0; i < PrgCodeData2.PrgNameB.Length / 2; i++)
            {
                dt[1] = (Byte)PrgCodeData2.PrgNameB[i * 2];
                dt[0] = (Byte)PrgCodeData2.PrgNameB[(i * 2) + 1];

                ss += System.BitConverter.ToInt16(dt, 0);            
            }

            tmp = "0001";
            PrgCodeData2.PrgNumB = EncodingInv.GetBytes(tmp);

            for (i = 0; i < PrgCodeData2.PrgNumB.Length / 2; i++)
            {
                dt[1] = (Byte)PrgCodeData2.PrgNumB[i * 2];
                dt[0] = (Byte)PrgCodeData2.PrgNumB[(i * 2) + 1];

                ss += System.BitConverter.ToInt16(dt, 0);              
            }

            tmp = "EzSQ        ";
            PrgCodeData2.ToolNameB = EncodingInv.GetBytes(tmp);

            for (i = 0; i < PrgCodeData2.ToolNameB.Length / 2; i++)
            {
                dt[1] = (Byte)PrgCodeData2.ToolNameB[i * 2];
                dt[0] = (Byte)PrgCodeData2.ToolNameB[(i * 2) + 1];

                ss += System.BitConverter.ToInt16(dt, 0);
            }

            // The executing assembly's version is padded and cut to 12 characters, so version
            // strings longer than 12 are truncated.
            tmp = Assembly.GetExecutingAssembly().GetName().Version.ToString() + "            ";
            tmp = tmp.Substring(0, 12);
            PrgCodeData2.ToolVerB = EncodingInv.GetBytes(tmp);

            for (i = 0; i < PrgCodeData2.ToolVerB.Length / 2; i++)
            {
                dt[1] = (Byte)PrgCodeData2.ToolVerB[i * 2];
                dt[0] = (Byte)PrgCodeData2.ToolVerB[(i * 2) + 1];
                ss += System.BitConverter.ToInt16(dt, 0);
            }

            tmp = DateTime.Now.ToString("yyyyMMddHHmmss");
            //    '    編集開始日時
            PrgCodeData2.EdStartTimeB = EncodingInv.GetBytes(tmp);

            for (i = 0; i < PrgCodeData2.EdStartTimeB.Length / 2; i++)
            {
                dt[1] = (Byte)PrgCodeData2.EdStartTimeB[i * 2];
                dt[0] = (Byte)PrgCodeData2.EdStartTimeB[(i * 2) + 1];

                ss += System.BitConverter.ToInt16(dt, 0);             
            }

            //    '最終編集日時（追加）
            PrgCodeData2.EdRenewTimeB = EncodingInv.GetBytes(tmp);
            for (i = 0; i < PrgCodeData2.EdRenewTimeB.Length / 2; i++)
            {
                dt[1] = (Byte)PrgCodeData2.EdRenewTimeB[i * 2];
                dt[0] = (Byte)PrgCodeData2.EdRenewTimeB[(i * 2) + 1];

                ss += System.BitConverter.ToInt16(dt, 0);              
            }

            tmp = DeviceName + "                ";
            tmp = (tmp.Substring(0, 16));
            PrgCodeData2.DeviceTypeB = EncodingInv.GetBytes(tmp);

            for (i = 0; i < PrgCodeData2.DeviceTypeB.Length / 2; i++)
            {
                dt[1] = (Byte)PrgCodeData2.DeviceTypeB[i * 2];
                dt[0] = (Byte)PrgCodeData2.DeviceTypeB[(i * 2) + 1];

                ss += System.BitConverter.ToInt16(dt, 0);               
            }

            //プログラムサイズは8固定
            int tmpInt32 = 8;
            PrgCodeData2.prgSizeB = System.BitConverter.GetBytes(tmpInt32);

            //プログラム行数
            Int16 intTmp16 = 2;
            PrgCodeData2.PrgLineB = System.BitConverter.GetBytes(intTmp16);


            //dDataのチェックサムとり
            PrgCodeData2.DataSum = 0;

            PrgCodeData2.CDatas.Clear();

            CodeData cdt = new CodeData();
            cdt.dt.Clear();
            string tmp2;

            // Two program entries, 0 and 1, are appended in order. Each contributes entry 0's
            // CodeSize bytes, read from its own baseCode with the same position-3 hex layout used
            // for labels.
            for (i = 0; i < 2; i++)
            {
               for (j = 0; j < programmingTbl.ProgramTbl[0].CodeSize; j++)
                {
                    tmp2 = "&H0" + Mid(programmingTbl.ProgramTbl[i].baseCode, 3 + (j * 2), 2);
                    cdt.dt.Add(strToByte(tmp2));
                }
            }

            //Byteオーダー（リトルエンディアンかビッグエンディアン）入れ替え
            ReverseEndian(ref cdt.dt, 4);

            PrgCodeData2.CDatas.Add(cdt);
            PrgCodeData2.CodeSum = 0;
            UserData udt = new UserData();
            for (i = 0; i < programmingTbl.DataTbl.Count; i++)
            {
                udt = new UserData();
                udt.name = programmingTbl.DataTbl[i].GrpName;

                // When a data group has no byte size, it is taken from its starting variable's bit
                // size, rounded up. For example, 12 bits gives 12 / 8 = 1, and since 8 < 12 it
                // becomes 2. The signed flag is copied too. This writes back into the shared
                // DataTbl, so later calls see the size already set.
                if (programmingTbl.DataTbl[i].size == 0 && programmingTbl.DataTbl[i].startCode < programmingTbl.VariableTbl.Count)
                {
                    programmingTbl.DataTbl[i].size = (Int16)(programmingTbl.VariableTbl[programmingTbl.DataTbl[i].startCode].size / 8);
                    if (programmingTbl.DataTbl[i].size * 8 < programmingTbl.VariableTbl[programmingTbl.DataTbl[i].startCode].size) programmingTbl.DataTbl[i].size++;
                    programmingTbl.DataTbl[i].signedFlag = programmingTbl.VariableTbl[programmingTbl.DataTbl[i].startCode].signedFlag;
                }

                //変数全体のバイト数(bit数から算出)
                udt.size = programmingTbl.DataTbl[i].size;
                // Each group gets num zero-valued entries, and udt.size records the byte size of
                // each.
                for (j = 0; j < programmingTbl.DataTbl[i].num; j++)
                {
                    udt.dt.Add(0);
                }
                PrgCodeData2.UDatas.Add(udt);
            }
            return PrgCodeData2;
        }

        //部分コピー
        public PrgCodeDataTbl copyPrgCodeData(PrgCodeDataTbl prgcode_org)
        {
            // Makes a copy of prgcode_org. Header bytes are copied element by element into the
            // arrays created by the new table, so those arrays must be at least as long as the
            // source's. Code and user data blocks are rebuilt as new objects, so edits to the
            // copy's lists do not touch the original. EntryPointDatas elements and PassWordData
            // are assigned directly rather than rebuilt.
            int i;
            int j;
            PrgCodeDataTbl prgcode = new PrgCodeDataTbl();

            for (i = 0; i < prgcode_org.PrgNameB.Length; i++)
            {
                prgcode.PrgNameB[i] = prgcode_org.PrgNameB[i];
            }

            for (i = 0; i < prgcode_org.PrgNumB.Length; i++)
            {
                prgcode.PrgNumB[i] = prgcode_org.PrgNumB[i];
            }
            for (i = 0; i < prgcode_org.ToolNameB.Length; i++)
            {
                prgcode.ToolNameB[i] = prgcode_org.ToolNameB[i];
            }
            for (i = 0; i < prgcode_org.ToolVerB.Length; i++)
            {
                prgcode.ToolVerB[i] = prgcode_org.ToolVerB[i];
            }
            for (i = 0; i < prgcode_org.EdStartTimeB.Length; i++)
            {
                prgcode.EdStartTimeB[i] = prgcode_org.EdStartTimeB[i];
            }
            for (i = 0; i < prgcode_org.EdRenewTimeB.Length; i++)
            {
                prgcode.EdRenewTimeB[i] = prgcode_org.EdRenewTimeB[i];
            }
            for (i = 0; i < prgcode_org.DeviceTypeB.Length; i++)
            {
                prgcode.DeviceTypeB[i] = prgcode_org.DeviceTypeB[i];
            }
            for (i = 0; i < prgcode_org.prgSizeB.Length; i++)
            {
                prgcode.prgSizeB[i] = prgcode_org.prgSizeB[i];
            }
            for (i = 0; i < prgcode_org.PrgLineB.Length; i++)
            {
                prgcode.PrgLineB[i] = prgcode_org.PrgLineB[i];
            }
            prgcode.CodeSum = prgcode_org.CodeSum;
            prgcode.DataSum = prgcode_org.DataSum;
            //EntryPointTbl[]
            prgcode.TaskNum = prgcode_org.TaskNum;

            prgcode.EntryPointDatas.Clear();
            for (i = 0; i < prgcode_org.EntryPointDatas.Count; i++)
            {
                prgcode.EntryPointDatas.Add(prgcode_org.EntryPointDatas[i]);
            }

            prgcode.PassWordData = prgcode_org.PassWordData;

            for (i = 0; i < prgcode_org.CDatas.Count; i++)
            {
                CodeData cdt = new CodeData();
                for (j = 0; j < prgcode_org.CDatas[i].dt.Count; j++)
                {
                    cdt.dt.Add(prgcode_org.CDatas[i].dt[j]);
                }
                prgcode.CDatas.Add(cdt);
            }

            for (i = 0; i < prgcode_org.UDatas.Count; i++)
            {
                UserData udt = new UserData();
                udt.name = prgcode_org.UDatas[i].name;
                udt.size = prgcode_org.UDatas[i].size;
                for (j = 0; j < prgcode_org.UDatas[i].dt.Count; j++)
                {
                    udt.dt.Add(prgcode_org.UDatas[i].dt[j]);
                }
                prgcode.UDatas.Add(udt);
            }
            return prgcode;
        }

        /// <summary>
        /// Every message passes through the tracing error channel with event id 0, including
        /// success messages from UpDataCheck.
        /// </summary>
        private static void OutputString(string wkstr)
        {
            Tracing.TraceEventError(0, wkstr);
        }


        //ULしたプログラムの確認データを取得
        public bool UpDataCheck(PrgCodeDataTbl prgcode, out short diff_cd)
        {
            // Compares the uploaded header with PrgCodeInfo in a fixed order: name, tool version,
            // device type, start time, renew time, program size, line count. The first mismatch
            // stops the chain. diff_cd is 1 for name, 2 for version, 3 for device, 4 for times or
            // size, and 5 for an exception. A line-count mismatch returns false with diff_cd left
            // at 0.
            bool b;
            diff_cd = 0;
            b = false;
            try
            {
                var kk = EncodingInv;
                var src = PrgCodeInfo.PrgName.Trim();
                var dst = kk.GetString(prgcode.PrgNameB).Trim();

                OutputString("PrgName:" + PrgCodeInfo.PrgName.Trim() + " :" + kk.GetString(prgcode.PrgNameB).Trim());
                if (PrgCodeInfo.PrgName.Trim() == kk.GetString(prgcode.PrgNameB).Trim())
                {
                    var src2 = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                    var dst2 = kk.GetString(prgcode.ToolVerB).Trim();

                    OutputString("ToolVer:" + src2 + " :" + dst2);
                    char[] dot = { '.' };
                    string[] sr = src2.Split(dot);
                    string[] ds = dst2.Split(dot);
                    short v1, v2;
                    short.TryParse(ds[0], out v1);
                    short.TryParse(ds[1], out v2);
                    if ((2 <= sr.Length) && (2 <= ds.Length) && (short.Parse(sr[0]) == v1) && (short.Parse(sr[1]) == v2) 
                   )
                    {
                        OutputString("DeviceType:" + PrgCodeInfo.DeviceType.Trim() + " :" + kk.GetString(prgcode.DeviceTypeB).Trim());
                        // The local device type is trimmed and cut to 16 characters, the width of
                        // the header field, before comparing.
                        if (PrgCodeInfo.DeviceType.Trim().Substring(0, Math.Min(16, PrgCodeInfo.DeviceType.Trim().Length))  == kk.GetString(prgcode.DeviceTypeB).Trim())
                        {
                            OutputString("EdStartTime:" + PrgCodeInfo.EdStartTime.Trim() + " :" + kk.GetString(prgcode.EdStartTimeB).Trim());
                            if (PrgCodeInfo.EdStartTime.Trim() == kk.GetString(prgcode.EdStartTimeB).Trim())
                            {
                                OutputString("EdRenewTime:" + PrgCodeInfo.EdRenewTime.Trim() + " :" + kk.GetString(prgcode.EdRenewTimeB).Trim());
                                if (PrgCodeInfo.EdRenewTime.Trim() == kk.GetString(prgcode.EdRenewTimeB).Trim())
                                {
                                    OutputString("prgSize:" + PrgCodeInfo.prgSize + " :" + System.BitConverter.ToInt32(prgcode.prgSizeB, 0));
                                    if (PrgCodeInfo.prgSize == System.BitConverter.ToInt32(prgcode.prgSizeB, 0))
                                    {
                                        OutputString("PrgLine:" + PrgCodeInfo.PrgLine + " :" + System.BitConverter.ToInt16(prgcode.PrgLineB, 0));
                                        if (PrgCodeInfo.PrgLine == System.BitConverter.ToInt16(prgcode.PrgLineB, 0))
                                        {
                                            OutputString("UpDataCheck success.");
                                            b = true;
                                        }
                                        else
                                        {
                                            OutputString("UpDataCheck source code error.");
                                        }
                                    }
                                    else
                                    {
                                        OutputString("UpDataCheck source code error.");
                                        diff_cd = 4;
                                    }
                                }
                                else
                                {
                                    OutputString("UpDataCheck source code error.");
                                    diff_cd = 4;
                                }
                            }
                            else
                            {
                                OutputString("UpDataCheck source code error.");
                                diff_cd = 4;
                            }

                        }
                        else
                        {
                            OutputString("UpDataCheck Device type error.");
                            diff_cd = 3;
                        }
                    }
                    else
                    {
                        OutputString("UpDataCheck PC version error.");
                        diff_cd = 2;
                    }
                }
                else
                {
                    OutputString("UpDataCheck PC prgram name error.");
                    diff_cd = 1;
                }
            }
            catch (Exception ex)
            {
                OutputString(ex.Message);
                diff_cd = 5;
            }
            return b;
        }

        //ULしたプログラムの確認データを取得
        public bool UpDataSet(PrgCodeDataTbl prgcode)
        {
            // Decodes the uploaded header into PrgCodeInfo and mirrors each value into
            // ULPrgCodeInfo. The device type is not copied. If decoding throws partway, the fields
            // before it are already overwritten and false is returned.
            bool b;
            b = false;

            try
            {
                var kk = EncodingInv;

                PrgCodeInfo.PrgName = kk.GetString(prgcode.PrgNameB).Trim();
                ULPrgCodeInfo.PrgName = PrgCodeInfo.PrgName;

                PrgCodeInfo.PrgNum = kk.GetString(prgcode.PrgNumB).Trim();
                ULPrgCodeInfo.PrgNum = PrgCodeInfo.PrgNum;

                PrgCodeInfo.EdStartTime = kk.GetString(prgcode.EdStartTimeB).Trim();
                ULPrgCodeInfo.EdStartTime = PrgCodeInfo.EdStartTime;

                PrgCodeInfo.EdRenewTime = kk.GetString(prgcode.EdRenewTimeB).Trim();
                ULPrgCodeInfo.EdRenewTime = PrgCodeInfo.EdRenewTime;

                PrgCodeInfo.prgSize = System.BitConverter.ToInt32(prgcode.prgSizeB,0);
                ULPrgCodeInfo.prgSize = PrgCodeInfo.prgSize;

                PrgCodeInfo.PrgLine = System.BitConverter.ToInt16(prgcode.PrgLineB,0);
                ULPrgCodeInfo.PrgLine = PrgCodeInfo.PrgLine;

                PrgCodeInfo.DataSum = prgcode.DataSum;
                ULPrgCodeInfo.DataSum = PrgCodeInfo.DataSum;

                PrgCodeInfo.CodeSum = prgcode.CodeSum;
                ULPrgCodeInfo.CodeSum = PrgCodeInfo.CodeSum;

                PrgCodeInfo.ToolVer = kk.GetString(prgcode.ToolVerB).Trim();
                ULPrgCodeInfo.ToolVer = PrgCodeInfo.ToolVer;
                b = true;
            }
            catch (Exception ex)
            {
                OutputString(ex.Message);
            }

            // This returns true only when every field is copied.
            return b;
        }

        /// <summary>
        /// Resets the status values used by the program checks, including PrgID of pairPrg entries
        /// 0 through 7, so pairPrg needs at least 8 entries.
        /// </summary>
        private void clearPrgError()
        {
            mainStatus = 0;
            subStatus = 0;
            pairPrgCount = 0;
            for (int i = 0; i <= 7; i++)
            {
                pairPrg[i].PrgID = 0;
            }
        }

        /// <summary>
        /// バイナリコードを逆コンパイルする
        /// </summary>
        /// <returns></returns>
        public bool DeCompileCode(DataGridView grdView, int tabNo)
        {
            // Rebuilds grid rows from uploaded code block tabNo. It clears every column except 0
            // on every row, copies the block into a fresh checkCDatas[0] so the uploaded bytes
            // stay untouched, swaps byte order in groups of 4, then reads one instruction per
            // pass. i is the grid row being written and offset the byte position.
            int i;
            int j;
            int offset = 0;

            bool result = true;
            j = 0;
            // Stored in the shared gridView field so the row and cell helpers work on this grid.
            gridView = grdView;

            bool errorOther;

            var RowCountTmp = gridView.RowCount;
            if (gridView.RowCount < RowCountTmp) RowCountTmp = gridView.RowCount;

            foreach (DataGridViewCell cell in gridView.SelectedCells)
            {
                cell.Selected = false;
            }
            for (i = 0; i < RowCountTmp; i++)
            {
                for (j = 1; j < gridView.ColumnCount; j++)
                {
                    if (gridView[j, i].Value != null && gridView[j, i].Value.ToString() != "") gridView[j, i].Value = "";
                }
            }

            checkCDatas.Clear();
            CodeData cdt = new CodeData();
            cdt.dt.Clear();
            for (j = 0; j < ULPrgCodeData.CDatas[tabNo].dt.Count; j++)
            {
                 cdt.dt.Add(ULPrgCodeData.CDatas[tabNo].dt[j]);
            }
            checkCDatas.Add(cdt); 
            // Cleared before the first instruction so pairing state from an earlier run does not
            // affect these checks.
            clearPrgError();

            i = 0;

            //Byteオーダー（リトルエンディアンかビッグエンディアン）入れ替え
            ReverseEndian(ref checkCDatas[0].dt, 4);

            while (checkCDatas[0].dt.Count > offset && result == true)
            {
                //コードの先頭バイトからプログラムIDを求める
                int prgId = getCodeToPrgID(offset);

                if (0 < prgId)
                {
                    //プログラムサイズを求める
                    int prgSize = getPrgSize(prgId);

                    if (0 < prgSize)
                    {
                        int stat = 0;

                        //プログラム構造チェック
                        if (!programmingTbl.ProgramSettingTbl.programTask.GroupExist)
                        {
                            // The check writes the row for this instruction and reports through
                            // stat the row to continue from. j receives an error code that picks
                            // the message below.
                            result = checkPrgStruct(prgId, offset, prgSize, i, out stat, out errorOther, out j);
                        }
                        else
                        {
                            result = checkPrgStructGroupNo(prgId, offset, prgSize, i, out stat, out errorOther, out j);
                        }

                        i = stat;
                        if (result == true)
                        {
                            offset += prgSize;
                            //プログラムエラーチェック
                            result = checkPrgError(prgId, out j);
                            if (result == true)
                            {
                                if (errorOther == false)
                                {
                                    // The row advances only when the check raised no other error,
                                    // so the next instruction may reuse the row.
                                    i = (short)(i + 1);
                                }
                            }
                            else
                            {
                                //'プログラムエラー
                                result = false;
                            }
                        }
                        else
                        {
                            //'プログラム構造エラー
                            result = false;
                        }
                    }
                    else
                    {
                        result = false;
                    }
                }
                else
                {
                    //'ID変換エラー
                    result = false;
                }
            }

            if (result == false)
            {
                // Code 5 shows the illegal-instruction message, and anything else the
                // illegal-variable message. When the failure came from ID or size lookup, j keeps
                // whatever was last assigned to it.
                if (j == 5)
                {
                    MessageBox.Show(Draviria.MotorProgrammingCommon.Properties.Messages.InstructionIllegal, Draviria.MotorProgrammingCommon.Properties.Messages.DecompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                else
                {
                    MessageBox.Show(Draviria.MotorProgrammingCommon.Properties.Messages.VariableIllegal, Draviria.MotorProgrammingCommon.Properties.Messages.DecompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                // Highlights column 2 of the row where processing stopped. On success column 2 of
                // row 1 is selected.
                gridView[2, i].Selected = true;
            }
            else
            {
                gridView[2, 1].Selected = true;
            }
            return result;
        }

        //'コードの先頭バイトからプログラムIDを求める
        public int getCodeToPrgID(int Offset)
        {
            // Finds the program entry whose code matches the bytes at Offset. Entries are tried in
            // ProgramTbl order and the first match wins, returning its PrgID, or -1 if none
            // matches.
            int ret;
            int i;
            int j;
            int k;
            bool wf;
            byte tm;
            byte fm;
            byte bs;
            string tmp;
            string tfm;
            string tbs;
            string tpg;
            ret = -1;
            //サイズチェック
            for (i = 0; i < programmingTbl.ProgramTbl.Count; i ++)
            {
                // An entry is tried only if its CodeSize fits in the bytes left according to the
                // uploaded program size.
                if (ULPrgCodeInfo.prgSize - Offset >= programmingTbl.ProgramTbl[i].CodeSize)
                {
                    // The three hex strings have two leading characters plus two per byte, so
                    // CodeSize 4 needs length 10. Entries whose three strings differ from that
                    // length are skipped.
                    k = programmingTbl.ProgramTbl[i].CodeSize * 2 + 2;
                    tpg = programmingTbl.ProgramTbl[i].TypeMask; //タイプマスク
                    tfm = programmingTbl.ProgramTbl[i].FuncMask; //プログラムマスク
                    tbs = programmingTbl.ProgramTbl[i].baseCode; //プログラムコード

                    //プログラム共通データの ソース、マスク、実行コードの長さが同じ場合だけ検査対象とする
                    if (k == LenB(tpg) && k == LenB(tfm) && k == LenB(tbs))
                    {
                        //比較用のコード生成
                        wf = true;
                        for (j = 0; j < programmingTbl.ProgramTbl[i].CodeSize; j++)
                        {
                            //プログラムタイプ
                            tmp = "&H0" + MidB(tpg, (j * 2) + 3, 2);
                            tm = strToByte(tmp);

                            //フォーマットマスク
                            tmp = "&H0" + MidB(tfm, (j * 2) + 3, 2);
                            fm = strToByte(tmp);

                            //プログラムコード
                            tmp = "&H0" + MidB(tbs, (j * 2) + 3, 2);
                            bs = strToByte(tmp);

                            // Each code byte, masked by type mask OR function mask, must equal the
                            // base code byte. For example, byte 0x3A with masks 0xF0 and 0x00
                            // gives 0x30 and matches a base of 0x30.
                            if ((checkCDatas[0].dt[Offset + j] & (tm | fm)) != bs)
                            {
                                wf = false;
                                break;
                            }
                        }
                        if (wf == true)
                        {
                            ret = programmingTbl.ProgramTbl[i].PrgID;
                            break;
                        }
                    }
                }
            }
            return ret;
        }

        ///'指定したＩＤのプログラムサイズを求める
        public int getPrgSize(int PrgID)
        {
            int ret;
            if (0 < PrgID && PrgID <= programmingTbl.ProgramTbl.Count)
            {
                ret = programmingTbl.ProgramTbl[PrgID - 1].CodeSize;
            }
            else
            {
                ret = 0;
            }
            return ret;
        }

    }
}
