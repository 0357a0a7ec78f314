// Members of ProgrammingCommon that the other pieces of the class (and the editor in 019 and
// 013 DeviceAddingWindow) call but that were not in the repository. They are written from
// their callers and from the check and encode routines next to them.
using System;
using System.Collections.Generic;

namespace Draviria.MotorProgrammingCommon
{
    public partial class ProgrammingCommon
    {
        /// <summary>
        /// Finds the main block and every subroutine of the grid rows up to Last_CNT. The main
        /// block runs from the instruction with PrgID 1 to the one with PrgID 2, a subroutine from
        /// a "sub" row to the next instruction with PrgID 4 (as in checkPrgError). Subroutines are
        /// added to subTbl. A start or end that is never found stays -1, and sub_Check reports it.
        /// Fails on a subroutine inside another block, on more than SUB_MAX subroutines and on a
        /// label or command outside every block.
        /// </summary>
        private bool sub_end_Check()
        {
            short r, startLine;
            short openSub = 0;
            ProgramInfo mainStart = getProgramTbl(1);
            ProgramInfo mainEnd = getProgramTbl(2);
            ProgramInfo subEnd = getProgramTbl(4);

            mainStartLine = -1;
            mainEndLine = -1;
            if (mainStart == null || mainEnd == null || subEnd == null)
            {
                return false;
            }
            for (r = 0; r < Last_CNT; r++)
            {
                string lbl = getGridViewToString(1, r);
                string name = getGridViewToString(2, r);
                if (Left(lbl, 1) == ";")
                {
                    continue;
                }
                if (Sub_StartCheck(r, out startLine))
                {
                    if (openSub != 0 || (0 <= mainStartLine && mainEndLine < 0) || subTbl.Count - 1 > SUB_MAX)
                    {
                        errorLine = r;
                        errorPoint = 2;
                        return false;
                    }
                    openSub = (short)(subTbl.Count - 1);
                }
                else if (openSub != 0)
                {
                    if (name == subEnd.PrgName)
                    {
                        subTbl[openSub].SubEndLine = r;
                        openSub = 0;
                    }
                }
                else if (mainStartLine < 0 && name == mainStart.PrgName)
                {
                    mainStartLine = r;
                }
                else if (0 <= mainStartLine && mainEndLine < 0)
                {
                    if (name == mainEnd.PrgName)
                    {
                        mainEndLine = r;
                    }
                }
                else if (lbl != "" || name != "")
                {
                    // 先頭、終了の外にあるコード
                    errorLine = r;
                    errorPoint = 2;
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// When row r (not a comment) holds "sub", adds a subroutine named by column 3 that starts
        /// on this row; its end is still unknown (-1).
        /// </summary>
        private bool Sub_StartCheck(short r, out short startLine)
        {
            startLine = -1;
            if (Left(getGridViewToString(1, r), 1) == ";" || getGridViewToString(2, r) != "sub")
            {
                return false;
            }
            SubroutineInfo subinfo = new SubroutineInfo();
            subinfo.subName = getGridViewToString(3, r);
            subinfo.subStartLine = r;
            subinfo.subEndLine = -1;
            subinfo.subPnt = 0;
            subTbl.Add(subinfo);
            startLine = r;
            return true;
        }

        /// <summary>
        /// Checks row k against the layout of ProgramTbl[prgIdx], the same way getLineToPrgID does
        /// in mode 1: a "P" slot takes the formats of the program its "#n" names, an empty format
        /// allows only "" or ":", "M" must be the program name and every other format must pass
        /// FormatCheck. Labels are not resolved here (subNo -1), because later labels of the block
        /// are not known yet. fmtOffset is the first failing slot.
        /// </summary>
        private bool subFormat_Check(short prgIdx, short k, out short fmtOffset)
        {
            ProgramInfo prg = programmingTbl.ProgramTbl[prgIdx];
            string[] fmt = (string[])prg.FormatID.FmtID.Clone();
            short c;
            bool eval, ok;
            fmtOffset = 0;

            for (c = 0; c <= 6; c++)
            {
                if (prg.FormatID.FmtID[c] == "P")
                {
                    ProgramInfo parent = getProgramTbl(short.Parse(Right(prg.Disp[0].Disp[c], StringLen(prg.Disp[0].Disp[c]) - 1)));
                    for (short p = 0; parent != null && p <= 6; p++)
                    {
                        if (parent.FormatID.FmtID[p] != "" && parent.FormatID.FmtID[p] != "0" && fmt[p] != "P")
                        {
                            fmt[p] = parent.FormatID.FmtID[p];
                        }
                    }
                }
            }

            for (c = 0; c <= 6; c++)
            {
                string text = getGridViewToString(c + 2, k);
                if (StringLen(text) > 2 && Right(text, 1) == "=")
                {
                    text = Left(text, StringLen(text) - 1);
                }
                if (fmt[c] == "" || fmt[c] == "0")
                {
                    ok = (text == "" || text == ":");
                }
                else if (fmt[c] == "M")
                {
                    ok = (text == prg.PrgName);
                }
                else
                {
                    ok = FormatCheck(fmt[c] == "P" ? "M" : fmt[c], text, -1, prg.mask.valflg[c], out eval);
                }
                if (!ok)
                {
                    fmtOffset = c;
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// setCode for variable numbers, group numbers and addresses: always unsigned.
        /// </summary>
        private bool setCode(short size, byte[] bCode, long val, byte[] mskCode)
        {
            return setCode(size, bCode, val, mskCode, false);
        }

        /// <summary>
        /// Builds ListTbl, one entry per FormatTbl entry. "M" lists the instruction names (the
        /// "LABEL" entry aside) in runListNames. "L" and "R" stay empty for setLabelName and
        /// setSubName. Every other format lists in ListNames the variables whose Type, rw and
        /// Type2 share a bit with its masks (0 allows any), the test getMaskToVariable uses; an
        /// "H" list also goes to runListNames, whose position is the coded value.
        /// </summary>
        public void setFormatList()
        {
            ListTbl.Clear();
            foreach (FormatInfo fmt in programmingTbl.FormatTbl)
            {
                ListInfo list = new ListInfo();
                if (fmt.FmtID == "M")
                {
                    foreach (ProgramInfo prg in programmingTbl.ProgramTbl)
                    {
                        if (prg.FormatID.FmtID[0] == "M" && prg.PrgName != "LABEL" && !list.runListNames.Contains(prg.PrgName))
                        {
                            list.runListNames.Add(prg.PrgName);
                        }
                    }
                }
                else if (fmt.FmtID != "L" && fmt.FmtID != "R")
                {
                    foreach (VariableInfo v in programmingTbl.VariableTbl)
                    {
                        if ((fmt.mskType == 0 || (v.Type & fmt.mskType) != 0) &&
                            (fmt.mskRW == 0 || (v.rw & fmt.mskRW) != 0) &&
                            (fmt.mskType2 == 0 || (v.Type2 & fmt.mskType2) != 0))
                        {
                            list.ListNames.Add(v.Disp);
                        }
                    }
                    if (fmt.FmtID == "H")
                    {
                        list.runListNames.AddRange(list.ListNames);
                    }
                }
                ListTbl.Add(list);
            }
        }

        /// <summary>
        /// Gives each instruction and variable the tool strip (TabNum) and button (BtnNum) of its
        /// ProgramItemTbl entry, in the order the editor builds its tool strips. Entries without a
        /// button get -1, which setButtonEnable ignores.
        /// </summary>
        public void setInputBtnInfo()
        {
            setInputBtnInfo(false);
        }

        /// <summary>
        /// As setInputBtnInfo, but a variable item names its variable by group number and code.
        /// </summary>
        public void setInputBtnInfoGroupNo()
        {
            setInputBtnInfo(true);
        }

        private void setInputBtnInfo(bool groupNo)
        {
            short i, j;
            foreach (ProgramInfo prg in programmingTbl.ProgramTbl)
            {
                prg.TabNum = -1;
                prg.BtnNum = -1;
            }
            foreach (VariableInfo v in programmingTbl.VariableTbl)
            {
                v.TabNum = -1;
                v.BtnNum = -1;
            }
            for (i = 0; i < programmingTbl.ProgramItemTbl.Count; i++)
            {
                for (j = 0; j < programmingTbl.ProgramItemTbl[i].prgItems.Count; j++)
                {
                    prgItemInfo itm = programmingTbl.ProgramItemTbl[i].prgItems[j];
                    if ((itm.ItemType & 0x40) == 0x40)
                    {
                        //グループ
                        continue;
                    }
                    if ((itm.ItemType & 0x30) != 0)
                    {
                        foreach (ProgramInfo prg in programmingTbl.ProgramTbl)
                        {
                            if (prg.PrgID == itm.PrgID)
                            {
                                prg.TabNum = i;
                                prg.BtnNum = j;
                            }
                        }
                    }
                    else
                    {
                        for (int v = 0; v < programmingTbl.VariableTbl.Count; v++)
                        {
                            VariableInfo vinf = programmingTbl.VariableTbl[v];
                            if (groupNo ? (vinf.nGroupNo == itm.GroupNo && vinf.Code == itm.VariableCode) : v == itm.VariableCode)
                            {
                                vinf.TabNum = i;
                                vinf.BtnNum = j;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Combo box entries for column colIdx of the current row, with the matching tool buttons
        /// enabled and all others disabled. Column 2 lists the instructions that fit here (pair
        /// members only after their open opener, in rising order, as sub_Check requires) and the
        /// variables an assignment may write. Columns 3 to 8 list the names that the row's
        /// instruction (by its name in column 2, or any assignment) accepts in that slot; a "sub"
        /// line's name slot also offers "SUB" and the subroutine's number, as upload names it.
        /// Other columns give an empty list.
        /// </summary>
        public List<string> setCombListAndButton(int colIdx)
        {
            List<string> items = new List<string>();
            short agstID, agstType;

            clrButtonEnable();
            if (gridView == null || gridView.CurrentCell == null)
            {
                return items;
            }
            short row = (short)gridView.CurrentCell.RowIndex;
            setGridCSelectRow(row);
            setGridCSelectCol((short)colIdx);

            if (colIdx == 2)
            {
                bool open = checkAgainst(out agstID, out agstType);
                foreach (ProgramInfo prg in programmingTbl.ProgramTbl)
                {
                    if (prg.FormatID.FmtID[0] == "M" && prg.PrgName != "LABEL" &&
                        (prg.AgainstType < 2 || 5 < prg.AgainstType ||
                         (open && prg.AgainstPrg == agstID && (agstType < prg.AgainstType || (agstType == 3 && prg.AgainstType == 3)))))
                    {
                        if (!items.Contains(prg.PrgName)) items.Add(prg.PrgName);
                        setButtonEnable(prg.TabNum, prg.BtnNum, true);
                    }
                }
                for (short i = 0; i < programmingTbl.ProgramTbl.Count; i++)
                {
                    if (Argument_Check(i, 0))
                    {
                        addFormatList(items, programmingTbl.ProgramTbl[i].FormatID.FmtID[0]);
                    }
                }
            }
            else if (2 < colIdx && colIdx <= 8)
            {
                // every layout of the row's instruction (or of the assignments) adds its slot's list
                bool isVar = CheckVarTo2Col();
                string name = getGridViewToString(2, row);
                for (short i = 0; i < programmingTbl.ProgramTbl.Count; i++)
                {
                    ProgramInfo prg = programmingTbl.ProgramTbl[i];
                    if (isVar ? Argument_Check(i, 0) : (prg.FormatID.FmtID[0] == "M" && prg.PrgName == name))
                    {
                        string fmt = prg.FormatID.FmtID[colIdx - 2];
                        addFormatList(items, fmt == "P" ? "M" : fmt);
                        if (fmt == "R" && name == "sub")
                        {
                            // a "sub" line names a new subroutine: offer the name that an upload gives it
                            int subNo = 1;
                            for (short r = 0; r < row; r++)
                            {
                                if (getGridViewToString(2, r) == "sub" && Left(getGridViewToString(1, r), 1) != ";") subNo++;
                            }
                            if (!items.Contains("SUB" + subNo)) items.Add("SUB" + subNo);
                        }
                    }
                }
            }
            return items;
        }

        // フォーマットのリストを追加し、変数ボタンを有効にする
        private void addFormatList(List<string> items, string fmtID)
        {
            for (int f = 0; f < programmingTbl.FormatTbl.Count && f < ListTbl.Count; f++)
            {
                if (programmingTbl.FormatTbl[f].FmtID == fmtID)
                {
                    foreach (string name in ListTbl[f].runListNames)
                    {
                        if (!items.Contains(name)) items.Add(name);
                    }
                    foreach (string name in ListTbl[f].ListNames)
                    {
                        if (!items.Contains(name)) items.Add(name);
                    }
                    setVarBtn(programmingTbl.FormatTbl[f].mskType, programmingTbl.FormatTbl[f].mskRW, programmingTbl.FormatTbl[f].mskType2);
                    break;
                }
            }
        }

        /// <summary>
        /// True when column 2 of the current row, without its trailing "=", names a variable, that
        /// is, the row is an assignment.
        /// </summary>
        public bool CheckVarTo2Col()
        {
            if (gridView == null || gridView.CurrentCell == null)
            {
                return false;
            }
            string text = getGridViewToString(2, gridView.CurrentCell.RowIndex);
            if (text.EndsWith("="))
            {
                text = text.Substring(0, text.Length - 1);
            }
            foreach (VariableInfo v in programmingTbl.VariableTbl)
            {
                if (v.Disp == text)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
