namespace Draviria.MotorProgrammingCommon
{
    using System;
    using System.Windows.Forms;
    using Microsoft.VisualBasic;

    public partial class ProgrammingCommon
    {
        private bool getBaseCode(short PrgID, short chkLine, short endLine, out short osize, short subNo)
        {
            bool flag = false;
            flag = false;
            string text;
            int val1 = 0;
            osize = 0;
            short index = 0;
            int num = 0;
            long num2 = 0L;
            short num25 = 0;
            short linePrgId;
            short lineAgainstPrgId;
            byte lineAgainstType;
            bool lineContinueFlg;
            var bArgVal = new byte[64 + 1];
            var msk = new byte[64 + 1];
            // Scans the instruction table for the entry whose PrgID matches. Returns false only
            // when no entry matches; once one matches, the method returns from inside this loop.
            while (index < (short)programmingTbl.ProgramTbl.Count)
            {
                if (programmingTbl.ProgramTbl[(int)index].PrgID != PrgID)
                {
                    index = (short)(index + 1);
                    continue;
                }

                // oCode is filled with the entry's base code. Later steps only overwrite the bits
                // their masks select. Each byte is two hex characters after a two-character
                // prefix, so byte n starts at character 3 + n*2.
                osize = programmingTbl.ProgramTbl[(int)index].CodeSize;
                short num3 = 0;
                while (num3 < osize)
                {
                    string text2 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].baseCode, 3 + num3 * 2, 2);
                    oCode[(int)num3] = this.strToByte(text2);
                    num3 = (short)(num3 + 1);
                }
                // Collects the format letter and unsigned flag for each of the seven argument
                // columns. A "P" column names a parent instruction: the text after the first
                // character of its Disp entry is the parent's PrgID.
                var array = new string[8];
                var flgArray = new bool[8];
                short num4 = 0;
                val1 = 0;
                while (val1 <= 6)
                {
                    array[(int)val1] = programmingTbl.ProgramTbl[(int)index].FormatID.FmtID[(int)val1];
                    flgArray[(int)val1] = programmingTbl.ProgramTbl[(int)index].FormatID.unsignedFlg[(int)val1];
                    if (programmingTbl.ProgramTbl[(int)index].FormatID.FmtID[(int)val1] == "P")
                    {
                        num4 = short.Parse(Strings.Right(programmingTbl.ProgramTbl[(int)index].Disp[0].Disp[(int)val1], Strings.Len(programmingTbl.ProgramTbl[(int)index].Disp[0].Disp[(int)val1]) - 1));
                    }
                    val1 = (short)(val1 + 1);
                }
                // Copies the parent's formats into every column the parent defines, except the "P"
                // column itself. Blank and "0" parent formats leave the entry's own format in
                // place.
                short num5 = 0;
                while (num5 < (short)programmingTbl.ProgramTbl.Count)
                {
                    if (programmingTbl.ProgramTbl[(int)num5].PrgID == num4)
                    {
                        short num6 = 0;
                        while (num6 <= 6)
                        {
                            if (programmingTbl.ProgramTbl[(int)num5].FormatID.FmtID[(int)num6] != "" && programmingTbl.ProgramTbl[(int)num5].FormatID.FmtID[(int)num6] != "0" && array[(int)num6] != "P")
                            {
                                array[(int)num6] = programmingTbl.ProgramTbl[(int)num5].FormatID.FmtID[(int)num6];
                                flgArray[(int)num6] = programmingTbl.ProgramTbl[(int)num5].FormatID.unsignedFlg[(int)num6];
                            }
                            num6 = (short)(num6 + 1);
                        }
                    }
                    num5 = (short)(num5 + 1);
                }

                // tempVal gets one bit per value-capable argument, with the first such column
                // ending up most significant. A literal value adds 1 and a variable adds 0.
                // Example: column 0 literal, then column 2 variable, gives 0*2+1 = 1, then 1*2+0 =
                // 2.
                var tempVal = 0;
                short num120 = 0;
                while (num120 <= 6)
                {
                    // Columns that Argument_Check accepts are encoded as values. The other columns
                    // are handled by their format letter below. A letter not listed here leaves
                    // the column's bits as in the base code.
                    var addrFlg = this.Argument_Check(index, num120);
                    if (addrFlg)
                    {
                        short num7 = 0;
                        while (num7 < osize)
                        {
                            string text3 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].mask.mask[(int)num120], 3 + num7 * 2, 2);
                            msk[(int)num7] = this.strToByte(text3);
                            num7 = (short)(num7 + 1);
                        }
                        // The scale defaults to 1 and is forced to at least 1. The last matching
                        // format entry wins.
                        int num9 = 1;
                        short num8 = 0;
                        while ((int)num8 < programmingTbl.FormatTbl.Count)
                        {
                            if (programmingTbl.FormatTbl[(int)num8].FmtID == array[(int)num120])
                            {
                                num9 = programmingTbl.FormatTbl[(int)num8].dataScale;
                            }
                            num8 = (short)(num8 + 1);
                        }

                        if (num9 < 1)
                        {
                            num9 = 1;
                        }

                        // getVariable returns 1 for a variable reference and 2 for a literal
                        // value. Any other result rejects the column. Every rejection sets
                        // errorPoint to the column index + 2, which is the grid column the user
                        // typed in.
                        var num19 = this.getVariable(chkLine, num120, out num2, num9);
                        if (num19 == 1)
                        {
                            // A variable reference is always written unsigned and adds a 0 bit to
                            // tempVal.
                            num = 0;
                            var flag3 = this.setCode(osize, oCode, num2, msk, false);
                            if (!flag3)
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                        }
                        else
                        {
                            if (num19 != 2)
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                            // A literal is refused in a column whose mask does not allow values.
                            if (!programmingTbl.ProgramTbl[(int)index].mask.valflg[(int)num120])
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                            num = 1;
                            // A "K" column refuses a literal zero.
                            if (array[(int)num120] == "K" && num2 == 0)
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                            // A literal is written signed or unsigned according to the column's
                            // unsigned flag.
                            var flag3 = this.setCode(osize, oCode, num2, msk, flgArray[(int)num120]);
                            if (!flag3)
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                        }
                        tempVal *= 2;
                        tempVal += num;
                    }
                    else if (array[(int)num120] == "R")
                    {
                        // "R" column: the subroutine's index in subTbl goes into the masked bits.
                        // The search starts at 1, so entry 0 is never matched, and the last
                        // duplicate name wins. An unknown name writes nothing and is not rejected
                        // here.
                        short num15 = 0;
                        while (num15 < osize)
                        {
                            string text6 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].mask.mask[(int)num120], 3 + num15 * 2, 2);
                            msk[(int)num15] = this.strToByte(text6);
                            num15 = (short)(num15 + 1);
                        }
                        string text7 = this.getGridViewToString((short)(2 + (short)num120), chkLine);
                        var num16 = -1;
                        short num14 = 1;
                        while ((int)num14 < subTbl.Count)
                        {
                            if (text7 == subTbl[(int)num14].SubName)
                            {
                                num16 = num14;
                            }
                            num14 = (short)(num14 + 1);
                        }
                        if (num16 > 0)
                        {
                            var flag6 = this.setCode(osize, oCode, (long)num16, msk, false);
                            if (!flag6)
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                        }
                    }
                    else if (array[(int)num120] == "L")
                    {
                        // "L" column: uses two masks. The column mask receives the label's code
                        // position. LabelNestMask receives the nesting difference between this
                        // line and the label.
                        short num17 = 0;
                        while (num17 < osize)
                        {
                            string text8 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].mask.mask[(int)num120], 3 + num17 * 2, 2);
                            msk[(int)num17] = this.strToByte(text8);
                            num17 = (short)(num17 + 1);
                        }
                        short num18 = 0;
                        while (num18 < osize)
                        {
                            var text9 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].LabelNestMask, 3 + num18 * 2, 2);
                            bArgVal[(int)num18] = this.strToByte(text9);
                            num18 = (short)(num18 + 1);
                        }
                        var text10 = this.getGridViewToString((short)(2 + (short)num120), (short)chkLine);
                        var num19 = -1;
                        short val2 = 0;
                        num = 0;
                        short index2 = 0;
                        // Only labels of subroutine subNo are searched, and a later duplicate name
                        // overrides an earlier one. num19 is the label's index + 1, so 0 or less
                        // means not found, and the column is then left unencoded without error.
                        while (index2 < (short)subTbl[(int)subNo].lbls.Count)
                        {
                            if (text10 == subTbl[(int)subNo].lbls[(int)index2].LblName)
                            {
                                num = subTbl[(int)subNo].lbls[(int)index2].LblPnt;
                                val2 = PrgEditTask[0].PrgEditTbl[(int)subTbl[(int)subNo].lbls[(int)index2].LblLine].PrgChkNestInfo;
                                num19 = index2 + 1;
                            }
                            index2 = (short)(index2 + 1);
                        }
                        if (num19 > 0)
                        {
                            // A jump into a deeper nesting level than the jumping line is
                            // rejected.
                            if (PrgEditTask[0].PrgEditTbl[(int)chkLine].PrgChkNestInfo < val2)
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                            // Same level: val3 is +1 or -1, so the scan walks from this line
                            // toward the label line, both ends included. Multiplying both sides by
                            // val3 lets one comparison serve both directions.
                            if (PrgEditTask[0].PrgEditTbl[(int)chkLine].PrgChkNestInfo == val2)
                            {
                                int val3;
                                if ((int)chkLine <= subTbl[(int)subNo].lbls[num19 - 1].LblLine)
                                {
                                    val3 = 1;
                                }
                                else
                                {
                                    val3 = -1;
                                }
                                short index3 = chkLine;
                                while ((int)index3 * val3 <= subTbl[(int)subNo].lbls[num19 - 1].LblLine * val3)
                                {
                                    // No line on the way may be shallower than the jumping line.
                                    // Otherwise the jump would leave its block and re-enter
                                    // another one.
                                    if (PrgEditTask[0].PrgEditTbl[(int)index3].PrgChkNestInfo < PrgEditTask[0].PrgEditTbl[(int)chkLine].PrgChkNestInfo)
                                    {
                                        errorPoint = (short)(num120 + 2);
                                        return false;
                                    }
                                    index3 = (short)(index3 + val3);
                                }
                                index3 = chkLine;
                                while ((int)index3 * val3 <= subTbl[(int)subNo].lbls[num19 - 1].LblLine * val3)
                                {
                                    // A line on the way at the same level is rejected if it is an
                                    // instruction whose AgainstPrg is not 0, 1 or 3, unless its
                                    // AgainstType is 1.
                                    if (PrgEditTask[0].PrgEditTbl[(int)index3].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[(int)chkLine].PrgChkNestInfo
                                        && this.getLineToPrgID(index3, out linePrgId, out lineAgainstPrgId, out lineAgainstType, 1, subNo, out lineContinueFlg, true) == 1
                                        && lineAgainstPrgId != 0 && lineAgainstPrgId != 1 && lineAgainstPrgId != 3 && lineAgainstType != 1)
                                    {
                                        errorPoint = (short)(num120 + 2);
                                        return false;
                                    }
                                    index3 = (short)(index3 + val3);
                                }
                            }
                            else
                            {
                                // The label is shallower than this line. The scan first finds the
                                // nearest line toward the label that is already at the label's
                                // level (num25), then applies the same two checks from there.
                                int val4;
                                if ((int)chkLine <= subTbl[(int)subNo].lbls[num19 - 1].LblLine)
                                {
                                    val4 = 1;
                                }
                                else
                                {
                                    val4 = -1;
                                }
                                var argflgInit2 = (int)chkLine;
                                while (argflgInit2 * (int)val4 <= subTbl[(int)subNo].lbls[num19 - 1].LblLine * (int)val4)
                                {
                                    // If no line at the label's level is found, num25 keeps its
                                    // earlier value, which starts at 0.
                                    if (PrgEditTask[0].PrgEditTbl[argflgInit2].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[(int)subTbl[(int)subNo].lbls[(int)((short)(num19 - 1))].LblLine].PrgChkNestInfo)
                                    {
                                        num25 = (short)argflgInit2;
                                        break;
                                    }
                                    argflgInit2 = (int)((short)(argflgInit2 + (int)val4));
                                }
                                argflgInit2 = (int)num25;
                                while (argflgInit2 * (int)val4 <= subTbl[(int)subNo].lbls[num19 - 1].LblLine * (int)val4)
                                {
                                    if (PrgEditTask[0].PrgEditTbl[argflgInit2].PrgChkNestInfo < PrgEditTask[0].PrgEditTbl[(int)num25].PrgChkNestInfo)
                                    {
                                        errorPoint = (short)(num120 + 2);
                                        return false;
                                    }
                                    argflgInit2 = (short)(argflgInit2 + (int)val4);
                                }
                                argflgInit2 = (int)num25;
                                while (argflgInit2 * (int)val4 <= subTbl[(int)subNo].lbls[num19 - 1].LblLine * (int)val4)
                                {
                                    if (PrgEditTask[0].PrgEditTbl[argflgInit2].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[(int)num25].PrgChkNestInfo
                                        && this.getLineToPrgID((short)argflgInit2, out linePrgId, out lineAgainstPrgId, out lineAgainstType, 1, subNo, out lineContinueFlg, true) == 1
                                        && lineAgainstPrgId != 0 && lineAgainstPrgId != 1 && lineAgainstPrgId != 3 && lineAgainstType != 1)
                                    {
                                        errorPoint = (short)(num120 + 2);
                                        return false;
                                    }
                                    argflgInit2 = (short)(argflgInit2 + (int)val4);
                                }
                            }
                            // The label position is written first, then the nesting difference,
                            // into separate masks. The difference uses PrgNestInfo, while the
                            // checks above use PrgChkNestInfo.
                            var flag8 = this.setCode(osize, oCode, (long)num, msk, false);
                            if (!flag8)
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                            var flag9 = this.setCode(osize, oCode, (long)(PrgEditTask[0].PrgEditTbl[(int)chkLine].PrgNestInfo - val2), bArgVal, false);
                            if (!flag9)
                            {
                                errorPoint = (short)(num120 + 2);
                                return false;
                            }
                        }
                    }
                    else if (array[(int)num120] == "I" | array[(int)num120] == "i")
                    {
                        // "I" and "i" columns: the text is cut or space-padded to exactly four
                        // characters. The first character goes into the highest byte. Example:
                        // "AB" becomes 'A','B',' ',' ', which is 0x41422020. Only bytes 0 to 3 of
                        // bArgVal are reused here.
                        short num26 = 0;
                        while (num26 < osize)
                        {
                            string text12 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].mask.mask[(int)num120], 3 + num26 * 2, 2);
                            msk[(int)num26] = this.strToByte(text12);
                            num26 = (short)(num26 + 1);
                        }
                        var str1 = this.getGridViewToString((short)(2 + (short)num120), (short)chkLine);
                        var str2 = Strings.Left(str1 + "    ", 4);
                        short num27 = 0;
                        while (num27 <= 3)
                        {
                            // char.Parse on a one-character substring gives that character's code.
                            // The cast to byte keeps only its low 8 bits.
                            bArgVal[3 - num27] = (byte)char.Parse(str2.Substring((int)num27, 1));
                            num27 = (short)(num27 + 1);
                        }
                        int num28 = BitConverter.ToInt32(bArgVal, 0);
                        var flag11 = this.setCode(osize, oCode, (long)num28, msk, false);
                        if (!flag11)
                        {
                            errorPoint = (short)(num120 + 2);
                            return false;
                        }
                    }
                    else if (array[(int)num120] == "H")
                    {
                        // "H" column: the value is the position of the text in the run-list names.
                        // ListTbl is indexed in step with FormatTbl, so the list used is the one
                        // at the same index as the "H" format entry.
                        short num29 = 0;
                        while (num29 < osize)
                        {
                            var text13 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].mask.mask[(int)num120], 3 + num29 * 2, 2);
                            msk[(int)num29] = this.strToByte(text13);
                            num29 = (short)(num29 + 1);
                        }
                        var text14 = this.getGridViewToString((short)(2 + (short)num120), (short)chkLine);
                        short num30 = 0;
                        num = 0;
                        while ((int)num30 < programmingTbl.FormatTbl.Count)
                        {
                            if ("H" == programmingTbl.FormatTbl[(int)num30].FmtID)
                            {
                                var flag12 = false;
                                short num32 = 0;
                                while (num32 < this.ListTbl[(int)num30].runListNames.Count)
                                {
                                    if (this.ListTbl[(int)num30].runListNames[(int)num32] == text14)
                                    {
                                        num = num32;
                                        flag12 = this.setCode(osize, oCode, (long)num, msk, false);
                                        if (!flag12)
                                        {
                                            errorPoint = (short)(num120 + 2);
                                            return false;
                                        }
                                        break;
                                    }
                                    num32 = (short)(num32 + 1);
                                }
                                // Stops at the first "H" format whose list contains the name. If
                                // no list contains it, nothing is written and the column is not
                                // rejected.
                                if (flag12)
                                {
                                    break;
                                }
                            }
                            num30 = (short)(num30 + 1);
                        }
                    }

                    num120 = (short)(num120 + 1);
                }
                // ValMask must hold at least osize bytes plus the two-character prefix before the
                // literal/variable bits can be written. Without such a mask, only an all-variable
                // line (tempVal 0) is allowed. These two failures leave errorPoint untouched.
                if (Strings.Len(programmingTbl.ProgramTbl[(int)index].ValMask) >= (short)((int)osize * 2 + 2))
                {
                    // 可変数値にマスクを作成 & 可変番号を書き込む
                    short val4 = 0;
                    while ((int)val4 < (int)osize)
                    {
                        var text17 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].ValMask, 3 + (int)val4 * 2, 2);
                        msk[(int)val4] = this.strToByte(text17);
                        val4 = (short)(val4 + 1);
                    }
                    if (!this.setCode(osize, oCode, (long)tempVal, msk, false))
                    {
                        flag = false;
                        return flag;
                    }
                }
                else if (tempVal != 0)
                {
                    flag = false;
                    return flag;
                }
                // Up to three address fields are resolved after the arguments. Each field's
                // AddressType is reset to "1" (absolute) on every pass, and a leading "@" switches
                // it to "2".
                short num35 = 0;
                while (num35 <= 2)
                {
                    var text18 = programmingTbl.ProgramTbl[(int)index].AddressPrg[(int)num35];
                    programmingTbl.ProgramTbl[(int)index].AddressType[(int)num35] = "1";
                    // "R" address: the code position (SubPnt) of the subroutine named in the
                    // line's "R" column. If several columns are "R", the last one's text is used.
                    // A position of 0 is treated as unresolved and writes nothing.
                    if (text18 == "R")
                    {
                        var text19 = "";
                        short num37 = 0;
                        while (num37 <= 6)
                        {
                            if (array[(int)num37] == text18)
                            {
                                text19 = this.getGridViewToString((short)(2 + num37), (short)chkLine);
                            }
                            num37 = (short)(num37 + 1);
                        }

                        if (text19 != "")
                        {
                            num = 0;
                            short num38 = 1;
                            while ((int)num38 < subTbl.Count)
                            {
                                if (subTbl[(int)num38].SubName == text19)
                                {
                                    num = subTbl[(int)num38].SubPnt;
                                }
                                num38 = (short)(num38 + 1);
                            }
                            if (num != 0)
                            {
                                // An address mask shorter than osize bytes plus prefix means the
                                // field has no bits, so the resolved address is silently dropped.
                                if (Strings.Len(programmingTbl.ProgramTbl[(int)index].AddressMask[(int)num35]) >= (short)((int)osize * 2 + 2))
                                {
                                    short num39 = 0;
                                    while ((int)num39 <= (int)osize - 1)
                                    {
                                        string text20 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].AddressMask[(int)num35], 3 + (int)num39 * 2, 2);
                                        msk[(int)num39] = this.strToByte(text20);
                                        num39 = (short)(num39 + 1);
                                    }
                                    if (!this.setCode(osize, oCode, (long)num, msk, false))
                                    {
                                        flag = false;
                                        return flag;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // "L" address: the code position of the first label with that name in
                        // subroutine subNo. Position 0 is treated as unresolved.
                        if (text18 == "L")
                        {
                            text = "";
                            short num37 = 0;
                            while (num37 <= 6)
                            {
                                if (array[(int)num37] == text18)
                                {
                                    text = this.getGridViewToString((short)(2 + num37), (short)chkLine);
                                }
                                num37 = (short)(num37 + 1);
                            }

                            if (text != "")
                            {
                                num = 0;
                                short num40 = 0;
                                while ((int)num40 < subTbl[(int)subNo].lbls.Count)
                                {
                                    if (subTbl[(int)subNo].lbls[(int)num40].LblName == text)
                                    {
                                        num = subTbl[(int)subNo].lbls[(int)num40].LblPnt;
                                        break;
                                    }
                                    num40 = (short)(num40 + 1);
                                }
                                if (num != 0)
                                {
                                    if (Strings.Len(programmingTbl.ProgramTbl[(int)index].AddressMask[(int)num35]) >= (short)((int)osize * 2 + 2))
                                    {
                                        short num41 = 0;
                                        while ((int)num41 < (int)osize)
                                        {
                                            string text21 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].AddressMask[(int)num35], 3 + (int)num41 * 2, 2);
                                            msk[(int)num41] = this.strToByte(text21);
                                            num41 = (short)(num41 + 1);
                                        }
                                        if (!this.setCode(osize, oCode, (long)num, msk, false))
                                        {
                                            flag = false;
                                            return flag;
                                        }
                                    }
                                }
                            }
                        }
                        else if (text18 != "")
                        {
                            // The "@" prefix marks the address as relative.
                            if (Strings.Left(text18, 1) == "@")
                            {
                                text18 = Strings.Right(text18, Strings.Len(text18) - 1);
                                programmingTbl.ProgramTbl[(int)index].AddressType[(int)num35] = "2";
                            }
                            val1 = 0;
                            // A numeric field is the PrgID of a later instruction to jump to. It
                            // is searched from the next line to endLine at this line's nesting
                            // level. Non-positive numbers are ignored.
                            if (this.CheckCInt(text18, out val1))
                            {
                                num4 = (short)val1;
                                if (0 < (int)num4)
                                {
                                    int num42;
                                    if (this.getPrgIDToOffset((short)(chkLine + 1), endLine, num4, out num42, (short)subNo, PrgEditTask[0].PrgEditTbl[(int)chkLine].PrgNestInfo))
                                    {
                                        // The found offset counts from the line after this one, so
                                        // the size of this instruction is added. This indexes
                                        // ProgramTbl by PrgID - 1, which relies on table position
                                        // matching PrgID. Absolute addresses also add CDataOffset.
                                        if (double.Parse(programmingTbl.ProgramTbl[(int)index].AddressType[(int)num35]) == 2.0)
                                        {
                                            num42 = (int)programmingTbl.ProgramTbl[(int)PrgID - 1].CodeSize + num42;
                                        }
                                        else
                                        {
                                            num42 = CDataOffset + (int)programmingTbl.ProgramTbl[(int)PrgID - 1].CodeSize + num42;
                                        }
                                        if (Strings.Len(programmingTbl.ProgramTbl[(int)index].AddressMask[(int)num35]) >= (short)((int)osize * 2 + 2))
                                        {
                                            short num43 = 0;
                                            while ((int)num43 < (int)osize)
                                            {
                                                string text22 = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[(int)index].AddressMask[(int)num35], 3 + (int)num43 * 2, 2);
                                                msk[(int)num43] = this.strToByte(text22);
                                                num43 = (short)(num43 + 1);
                                            }
                                            if (!this.setCode(osize, oCode, (long)num42, msk, false))
                                            {
                                                flag = false;
                                                return flag;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                    num35 = (short)(num35 + 1);
                }
                return true;
            }
            return flag;
        }

        /// <summary>
        /// Writes val into the bits of bCode selected by mskCode. Value bits are taken least
        /// significant first. The bytes are walked from last to first, and within each byte bits go
        /// from 0x01 to 0x80. Example: mask 00 F0 with val 5 puts 0101 into the high nibble of the
        /// last byte.
        /// </summary>
        private bool setCode(short size, byte[] bCode, long val, byte[] mskCode, bool signMode)
        {
            byte[] valCode;
            bool flag = false;
            long num = 0L;
            bool value;
            // Signed mode encodes a negative value from |val| - 1 by setting each selected bit
            // where that value has a 0. Within the selected bits this gives two's complement.
            // Example: -3 gives 2 (010), so 101 is stored.
            if (signMode)
            {
                if (val < 0L)
                {
                    value = true;
                    num = Math.Abs(val) - 1L;
                }
                else
                {
                    value = false;
                    num = Math.Abs(val);
                }
                valCode = BitConverter.GetBytes(num);
            }
            else
            {
                // Unsigned mode rejects negative values before anything is written.
                if (val < 0L)
                {
                    return false;
                }
                value = false;
                valCode = BitConverter.GetBytes(val);
            }
            // All selected bits are written before the range check. On a false return, bCode has
            // already been changed.
            flag = true;
            var tempValue = 0;
            short index = (short)(size - 1);
            while (index >= 0)
            {
                if ((mskCode[(int)index] & 1) == 1)
                {
                    var num2 = this.getBitData((short)tempValue, valCode);
                    if (value)
                    {
                        // For a negative value, a selected bit is only set, never cleared, here.
                        // Where the value bit is 1, the base code bit is left as it was.
                        if (num2 == 0)
                        {
                            bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 1)) + 1);
                        }
                    }
                    else
                    {
                        bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 1)) + (int)num2);
                    }
                    tempValue++;
                }
                if ((mskCode[(int)index] & 2) == 2)
                {
                    var num2 = this.getBitData((short)tempValue, valCode);
                    if (value)
                    {
                        if (num2 == 0)
                        {
                            bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 2)) + 2);
                        }
                    }
                    else
                    {
                        bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 2)) + (int)(2 * num2));
                    }
                    tempValue++;
                }
                if ((mskCode[(int)index] & 4) == 4)
                {
                    var num2 = this.getBitData((short)tempValue, valCode);
                    if (value)
                    {
                        if (num2 == 0)
                        {
                            bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 4)) + 4);
                        }
                    }
                    else
                    {
                        bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 4)) + (int)(4 * num2));
                    }
                    tempValue++;
                }
                if ((mskCode[(int)index] & 8) == 8)
                {
                    var num2 = this.getBitData((short)tempValue, valCode);
                    if (value)
                    {
                        if (num2 == 0)
                        {
                            bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 8)) + 8);
                        }
                    }
                    else
                    {
                        bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 8)) + (int)(8 * num2));
                    }
                    tempValue++;
                }
                if ((mskCode[(int)index] & 0x10) == 16)
                {
                    var num2 = this.getBitData((short)tempValue, valCode);
                    if (value)
                    {
                        if (num2 == 0)
                        {
                            bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 16)) + 16);
                        }
                    }
                    else
                    {
                        bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 16)) + (int)(16 * num2));
                    }
                    tempValue++;
                }
                if ((mskCode[(int)index] & 0x20) == 32)
                {
                    var num2 = this.getBitData((short)tempValue, valCode);
                    if (value)
                    {
                        if (num2 == 0)
                        {
                            bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 32)) + 32);
                        }
                    }
                    else
                    {
                        bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 32)) + (int)(32 * num2));
                    }
                    tempValue++;
                }
                if ((mskCode[(int)index] & 0x40) == 64)
                {
                    var num2 = this.getBitData((short)tempValue, valCode);
                    if (value)
                    {
                        if (num2 == 0)
                        {
                            bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 64)) + 64);
                        }
                    }
                    else
                    {
                        bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 64)) + (int)(64 * num2));
                    }
                    tempValue++;
                }
                if ((mskCode[(int)index] & 0x80) == 128)
                {
                    var num2 = this.getBitData((short)tempValue, valCode);
                    if (value)
                    {
                        if (num2 == 0)
                        {
                            bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 128)) + 128);
                        }
                    }
                    else
                    {
                        bCode[(int)index] = (byte)((bCode[(int)index] - (int)(bCode[(int)index] & 128)) + (int)(128 * num2));
                    }
                    tempValue++;
                }
                index = (short)(index - 1);
            }
            // tempValue is now the number of selected bits. Signed range is 2^(n-1) - 1, compared
            // with |val| for positives and |val| - 1 for negatives. Example: 4 bits allow 7 to -8.
            if (signMode)
            {
                double num4 = 1.0;
                var num5 = 1;
                while (num5 < tempValue)
                {
                    num4 *= 2.0;
                    num5++;
                }
                num4 -= 1.0;
                // With one or zero selected bits the limit is 0, so no range check happens at all.
                if (0.0 < num4 && num4 < (double)num)
                {
                    flag = false;
                }
            }
            else
            {
                // Unsigned range is 2^n - 1. Example: 4 bits allow up to 15. With no selected bits
                // the check is skipped.
                var num6 = 1.0;
                var num7 = 1;
                while (num7 <= tempValue)
                {
                    num6 *= 2.0;
                    num7++;
                }
                num6 -= 1.0;
                if (0.0 < num6 && num6 < (double)val)
                {
                    flag = false;
                }
            }
            return flag;
        }

        /// <summary>
        /// Returns bit Offset of valtb as 0 or 1. Byte Offset / 8, bit Offset % 8, so offset 10
        /// reads bit 2 of byte 1. With the 8-byte array from BitConverter, offsets must stay below
        /// 64.
        /// </summary>
        private short getBitData(short Offset, byte[] valtb)
        {
            short num3 = 0;
            short num = Convert.ToInt16(Offset % 8);
            var num2 = (short)((Offset - num) / 8);
            if (num == 0)
            {
                if ((valtb[(int)num2] & 1) == 1)
                {
                    num3 = 1;
                }
            }
            else if (num == 1)
            {
                if ((valtb[(int)num2] & 2) == 2)
                {
                    num3 = 1;
                }
            }
            else if (num == 2)
            {
                if ((valtb[(int)num2] & 4) == 4)
                {
                    num3 = 1;
                }
            }
            else if (num == 3)
            {
                if ((valtb[(int)num2] & 8) == 8)
                {
                    num3 = 1;
                }
            }
            else if (num == 4)
            {
                if ((valtb[(int)num2] & 16) == 16)
                {
                    num3 = 1;
                }
            }
            else if (num == 5)
            {
                if ((valtb[(int)num2] & 32) == 32)
                {
                    num3 = 1;
                }
            }
            else if (num == 6)
            {
                if ((valtb[(int)num2] & 64) == 64)
                {
                    num3 = 1;
                }
            }
            else if (num == 7 && (valtb[(int)num2] & 128) == 128)
            {
                num3 = 1;
            }
            return num3;
        }

        /// <summary>
        /// Finds the code offset, counted from chkLine, of the first matching line up to endLine.
        /// Returns false only when a line is classed but has no positive PrgID. If nothing matches,
        /// it returns true with offset 0.
        /// </summary>
        private bool getPrgIDToOffset(short chkLine, short endLine, short PrgID, out int ooffset, short subNo, short Nest)
        {
            bool result = false;
            result = true;
            short num = 0;
            short arg0 = 0;
            ooffset = 0;
            short index = 0;
            while ((int)index < programmingTbl.ProgramTbl.Count)
            {
                // If the target instruction has a paired "against" instruction, matching switches
                // to that pair. The last table entry with a positive AgainstPrg decides.
                if (programmingTbl.ProgramTbl[(int)index].PrgID == PrgID && 0 < (int)programmingTbl.ProgramTbl[(int)index].AgainstPrg)
                {
                    num = programmingTbl.ProgramTbl[(int)index].AgainstPrg;
                    arg0 = programmingTbl.ProgramTbl[(int)index].AgainstType;
                }
                index = (short)(index + 1);
            }
            short prgId;
            short num2;
            byte flg;
            bool continueFlg;
            if (num == 0)
            {
                ooffset = 0;
                var num3 = 0;
                short index2 = chkLine;
                while ((int)index2 <= (int)endLine)
                {
                    // A non-blank, non-comment first column counts as a label line and adds the
                    // label code size. This is added before the instruction on the same line is
                    // tested, so the offset points past the label.
                    string text = this.getGridViewToString(1, index2);
                    if (text != "" && Strings.Left(text, 1) != ";")
                    {
                        num3 += programmingTbl.LabelTbl.CodeSize;
                    }

                    var num4 = (short)this.getLineToPrgID(index2, out prgId, out num2, out flg, 1, subNo, out continueFlg, true);
                    if (num4 == 1 & (int)PrgID == (int)prgId)
                    {
                        ooffset = num3;
                        return result;
                    }
                    if (num4 != 0)
                    {
                        if (0 < prgId)
                        {
                            // Relies on ProgramTbl position PrgID - 1 holding that instruction.
                            num3 += programmingTbl.ProgramTbl[(int)(prgId - 1)].CodeSize;
                        }
                        else
                        {
                            return false;
                        }
                    }
                    index2 = (short)(index2 + 1);
                }
            }
            else
            {
                ooffset = 0;
                var num3 = 0;
                short index2 = chkLine;
                while ((int)index2 <= (int)endLine)
                {
                    string text = this.getGridViewToString(1, index2);
                    if (text != "" && Strings.Left(text, 1) != ";")
                    {
                        num3 += programmingTbl.LabelTbl.CodeSize;
                    }
                    var num4 = (short)this.getLineToPrgID(index2, out prgId, out num2, out flg, 1, subNo, out continueFlg, true);

                    // Paired search: the line must be at the given nesting level, have the same
                    // AgainstPrg, and have an AgainstType at least the target's.
                    if (num4 == 1 & PrgEditTask[0].PrgEditTbl[(int)index2].PrgNestInfo == Nest && (int)num == (int)num2 & (int)arg0 <= (int)flg)
                    {
                        ooffset = num3;
                        return result;
                    }
                    if (num4 != 0)
                    {
                        if (0 < (int)prgId)
                        {
                            num3 += programmingTbl.ProgramTbl[(int)(prgId - 1)].CodeSize;
                        }
                        else
                        {
                            return false;
                        }
                    }
                    index2 = (short)(index2 + 1);
                }
            }
            return result;
        }

        /// <summary>
        /// Identifies the instruction typed on grid line ln. Returns 1 with its IDs, 0 for a
        /// comment (when lblchkFlg is set) or a line with all seven argument columns blank, and -1
        /// when no instruction matches. The first table entry that fits wins.
        /// </summary>
        public short getLineToPrgID(
            short ln, out short oprgID, out short oAgainstPrgID,
            out byte oAgainstType, short md, short subNo, out bool oContinueFlg, bool lblchkFlg)
        {
            var array = new string[8];
            oprgID = 0;
            oAgainstPrgID = 0;
            oAgainstType = 0;
            oContinueFlg = false;
            short result = -1;
            bool flag2;
            if (lblchkFlg && Strings.Left(this.getGridViewToString(1, ln), 1) == ";")
            {
                flag2 = true;
                result = 0;
            }
            else if (this.getGridViewToString(2, ln) == "" && this.getGridViewToString(3, ln) == "" && this.getGridViewToString(4, ln) == "" && this.getGridViewToString(5, ln) == "" && this.getGridViewToString(6, ln) == "" && this.getGridViewToString(7, ln) == "" && this.getGridViewToString(8, ln) == "")
            {
                flag2 = true;
                result = 0;
            }
            else
            {
                oContinueFlg = false;
                short num = 0;
                var prgTblCount = programmingTbl.ProgramTbl.Count;
                while (num < prgTblCount)
                {
                    // Formats are merged with a "P" parent exactly as in getBaseCode, so both
                    // methods read the same column layout.
                    short num2 = 0;
                    short num3 = 0;
                    while (num3 <= 6)
                    {
                        array[(int)num3] = programmingTbl.ProgramTbl[(int)num].FormatID.FmtID[(int)num3];
                        if (programmingTbl.ProgramTbl[(int)num].FormatID.FmtID[(int)num3] == "P")
                        {
                            num2 = short.Parse(Strings.Right(programmingTbl.ProgramTbl[(int)num].Disp[0].Disp[(int)num3], Strings.Len(programmingTbl.ProgramTbl[(int)num].Disp[0].Disp[(int)num3]) - 1));
                        }
                        num3 = (short)(num3 + 1);
                    }
                    num3 = 0;
                    while (num3 < programmingTbl.ProgramTbl.Count)
                    {
                        if (programmingTbl.ProgramTbl[(int)num3].PrgID == num2)
                        {
                            var num4 = 0;
                            while (num4 <= 6)
                            {
                                if (programmingTbl.ProgramTbl[(int)num3].FormatID.FmtID[num4] != "" && programmingTbl.ProgramTbl[(int)num3].FormatID.FmtID[num4] != "0" && array[num4] != "P")
                                {
                                    array[(int)num4] = programmingTbl.ProgramTbl[(int)num3].FormatID.FmtID[num4];
                                }
                                num4++;
                            }
                        }
                        num3 = (short)(num3 + 1);
                    }
                    flag2 = true;
                    num3 = 0;
                    // Only columns 0 to 5 are compared here. flag2 turning false skips the
                    // remaining columns of this entry.
                    while (num3 < 6)
                    {
                        if (flag2)
                        {
                            var text = array[(int)num3];
                            var text2 = this.getGridViewToString((short)(num3 + 2), ln);
                            // A trailing "=" is stripped only from texts longer than two
                            // characters.
                            if (Strings.Len(text2) > 2)
                            {
                                if (Strings.Right(text2, 1) == "=")
                                {
                                    text2 = Strings.Left(text2, Strings.Len(text2) - 1);
                                }
                            }
                            // A column with no format must be blank or hold ":". A ":" counts as a
                            // continuation only when every later column is blank and the previous
                            // column is not; that sets oContinueFlg. A ":" in column 0 is accepted
                            // without setting it.
                            if (text == "" || text == "0")
                            {
                                if (text2 != "" && text2 != ":")
                                {
                                    flag2 = false;
                                }
                                else if (text2 == ":")
                                {
                                    var doContinue = true;
                                    short num5 = (short)(num3 + 1);
                                    while (num5 <= 6)
                                    {
                                        var text3 = this.getGridViewToString((short)(num5 + 2), ln);
                                        if (text3 != "")
                                        {
                                            doContinue = false;
                                            flag2 = false;
                                            num5 = 6;
                                        }
                                        num5 = (short)(num5 + 1);
                                    }
                                    if (doContinue)
                                    {
                                        if (0 < (int)num3)
                                        {
                                            var text3 = this.getGridViewToString((short)(num3 + 2 - 1), ln);
                                            if (text3 == "")
                                            {
                                                doContinue = false;
                                                flag2 = false;
                                            }
                                            else
                                            {
                                                oContinueFlg = true;
                                            }
                                        }
                                    }
                                }
                            }
                            else if (text == "M" && text2 != programmingTbl.ProgramTbl[(int)num].PrgName)
                            {
                                flag2 = false;
                            }
                            else if (md == 1)
                            {
                                var valflg = false;
                                bool flag4;
                                // A "P" column is checked as an "M" name.
                                if (text == "P")
                                {
                                    valflg = false;
                                    flag4 = this.FormatCheck("M", text2, subNo, programmingTbl.ProgramTbl[(int)num].mask.valflg[(int)num3], out valflg);
                                }
                                else
                                {
                                    flag4 = this.FormatCheck(text, text2, subNo, programmingTbl.ProgramTbl[(int)num].mask.valflg[(int)num3], out valflg);
                                }
                                if (!flag4)
                                {
                                    flag2 = false;
                                    // errorPoint keeps the first failing column found, as a grid
                                    // column index. It is set when the entry starts with an "M"
                                    // name and the failing column is not the name, or when
                                    // FormatCheck marked the value itself invalid.
                                    if (array[0] == "M" && 0 < (int)num3 || !valflg)
                                    {
                                        if ((int)errorPoint == 0)
                                        {
                                            errorPoint = (short)(2 + (int)num3);
                                        }
                                    }
                                }
                                else
                                {
                                    flag2 = true;
                                }
                            }
                        }
                        num3 = (short)(num3 + 1);
                    }
                    if (flag2)
                    {
                        oprgID = programmingTbl.ProgramTbl[(int)num].PrgID;
                        oAgainstPrgID = programmingTbl.ProgramTbl[(int)num].AgainstPrg;
                        oAgainstType = programmingTbl.ProgramTbl[(int)num].AgainstType;
                        return 1;
                    }
                    num = (short)(num + 1);
                }
            }
            return result;
        }

        /// <summary>
        /// Code size of the instruction on line ln, or 0 for comments, blank lines and unmatched
        /// lines. subNo -1 makes label columns accept any text.
        /// </summary>
        private short getCodeSize(short ln)
        {
            var result = 0;
            var num = (short)this.getLineToPrgID(ln, out var num2, out var num3, out byte b, 1, -1, out bool continueFlg, true);
            if (num == 1 && 0 < (int)num2)
            {
                result = (short)programmingTbl.ProgramTbl[(int)(num2 - 1)].CodeSize;
            }
            else
            {
                result = 0;
            }
            return (short)result;
        }

        /// <summary>
        /// Checks setStr against format fID. Returns false when no format entry with that ID
        /// exists. eval goes false only when the text fails the number check with code 6.
        /// </summary>
        private bool FormatCheck(string fID, string setStr, short subNo, bool valflg, out bool eval)
        {
            var width = false;
            eval = true;
            short num = 0;
            while ((int)num < this.programmingTbl.FormatTbl.Count)
            {
                if (fID == this.programmingTbl.FormatTbl[(int)num].FmtID)
                {
                    if (fID == "R")
                    {
                        // Subroutine names are searched from index 1, so entry 0 never matches.
                        short num2 = 1;
                        while ((int)num2 < this.subTbl.Count)
                        {
                            if (setStr == this.subTbl[(int)num2].SubName)
                            {
                                return true;
                            }
                            num2 = (short)(num2 + 1);
                        }
                    }
                    else
                    {
                        // Run-list names, then list names, are accepted before numbers. A number
                        // passes only when the column allows values (valflg).
                        if (fID != "L")
                        {
                            short num3 = 0;
                            while (num3 < (short)this.ListTbl[(int)num].runListNames.Count)
                            {
                                if (setStr == this.ListTbl[(int)num].runListNames[(int)num3])
                                {
                                    return true;
                                }
                                num3 = (short)(num3 + 1);
                            }
                            num3 = 0;
                            while (num3 < this.ListTbl[(int)num].ListNames.Count)
                            {
                                if (setStr == this.ListTbl[(int)num].ListNames[(int)num3])
                                {
                                    return true;
                                }
                                num3 = (short)(num3 + 1);
                            }
                            var cLngResult = this.CheckCLng(setStr, this.programmingTbl.FormatTbl[(int)num].dataScale, out var num4, out var num5);
                            if (cLngResult)
                            {
                                if (valflg)
                                {
                                    return true;
                                }
                            }
                            else if ((int)num5 == 6)
                            {
                                eval = false;
                                return false;
                            }
                        }
                        else
                        {
                            // Labels: a subNo from 0 to 128 searches only that subroutine. -1
                            // accepts any text. Any other value searches the labels of every
                            // subroutine.
                            if (0 <= (int)subNo && (int)subNo <= 128)
                            {
                                short num6 = 0;
                                while ((int)num6 < (int)this.subTbl[(int)subNo].lbls.Count)
                                {
                                    if (setStr == this.subTbl[(int)subNo].lbls[(int)num6].LblName)
                                    {
                                        return true;
                                    }
                                    num6 = (short)(num6 + 1);
                                }
                            }
                            else
                            {
                                if (subNo == -1)
                                {
                                    return true;
                                }
                                short num6 = 0;
                                while ((int)num6 < this.subTbl.Count)
                                {
                                    short num7 = 0;
                                    while ((int)num7 < this.subTbl[(int)num6].lbls.Count)
                                    {
                                        if (setStr == this.subTbl[(int)num6].lbls[(int)num7].LblName)
                                        {
                                            return true;
                                        }
                                        num7 = (short)(num7 + 1);
                                    }
                                    num6 = (short)(num6 + 1);
                                }
                            }
                        }
                    }
                }
                num = (short)(num + 1);
            }
            return width;
        }
    }
}
