/*
 * Checks and encodes the motor program held in the editor grid. Compile runs two phases,
 * Source_Check and then SourceToCode, and reports the first failure in a message box with the grid
 * cursor moved to the failing row. The phases share errorLine, errorPoint and errorMessage as
 * their error channel, and CompLineOffset and CompLineCount as a running line count. Source_Check
 * rebuilds subTbl and calls sub_Check once for the main block and once for each subroutine.
 * sub_Check records the labels of each block and the nest level of each row in PrgEditTbl, and it
 * checks that structure statements pair up through their AgainstType values. getVariable and
 * Argument_Check are helpers that read arguments from the grid and classify them against the
 * program tables.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Draviria.CommunicationLibrary.Protocol;
using Draviria.MotorProgrammingCommon.Properties;
using System.Windows.Forms;

namespace Draviria.MotorProgrammingCommon
{
    public partial class ProgrammingCommon
    {
        /// <summary>
        /// Checks rows s_start to s_end of PrgEditTask[0] as one block: the main block with
        /// baseNest 0, or a subroutine with baseNest 1. It records the block's labels in
        /// subTbl[subNo] and stores a nest level for each row in PrgNestInfo and PrgChkNestInfo. It
        /// returns false at the first error, with errorLine set to the row and errorPoint to the
        /// grid column where one applies. The start and end rows must finish at the same nest
        /// level.
        /// </summary>
        private bool sub_Check(short s_start, short s_end, short baseNest, short subNo)
        {
            short i, j, k;
            // AP, AT, ANT and ANL form a stack indexed by j, the number of open structure
            // statements. AP holds the opener's PrgID and AT the last AgainstType accepted at that
            // level. ANT holds the opener's AgainstNextType. ANL records whether some other row
            // has followed the last structure keyword at that level. Index 0 stands for the level
            // outside any structure.
            short[] AP = new short[129];
            short[] AT = new short[129];
            short[] ANT = new short[129];
            bool[] ANL = new bool[129];

            string prgName, lbl;
            short nest;
            bool againstPrgAvailable;
            // nestret[n] marks that a closing statement has ended the structure at nest level n.
            // The drop to n - 1 is applied when the next checked row arrives, so the closing row
            // itself keeps the inner level.
            bool[] nestret = new bool[129];
            bool strName_Rkt, strName_Chk, prgNameMatch, isUsed;
            // fmtOffset is filled by subFormat_Check and moves the reported error column onto the
            // failing argument.
            short fmtOffset = 0;
            againstPrgAvailable = false;
            SubroutineInfo subinfo;
            LabelInfo subLbl;
            // A negative start or end row fails, and both cases report s_start as the error row.
            if (s_start < 0)
            {
                errorLine = s_start;
                return false;
            }
            else if (s_end < 0)
            {
                errorLine = s_start;
                return false;
            }
            else if (s_start == s_end - 1)
            {
                PrgEditTask[0].PrgEditTbl[s_start].PrgNestInfo = baseNest;
                PrgEditTask[0].PrgEditTbl[s_start].PrgChkNestInfo = baseNest;
                PrgEditTask[0].PrgEditTbl[s_end].PrgNestInfo = baseNest;
                PrgEditTask[0].PrgEditTbl[s_end].PrgChkNestInfo = baseNest;
                errorLine = s_end;
                return true;
            }
            else if (s_start > s_end - 1)
            {
                errorLine = s_end;
                return false;
            }
            else
            {
                // On the start row only column 4 must be empty. This loop makes a single pass.
                for (i = 4; i <= 4; i++)
                {
                    if (getGridViewToString(i, s_start) != "")
                    {
                        errorLine = s_start;
                        errorPoint = i;
                        return false;
                    }
                }

                // On the end row both column 3 and column 4 must be empty.
                for (i = 3; i <= 4; i++)
                {
                    if (getGridViewToString(i, s_end) != "")
                    {
                        errorLine = s_end;
                        errorPoint = i;
                        return false;
                    }
                }

                PrgEditTask[0].PrgEditTbl[s_start].PrgNestInfo = baseNest;
                PrgEditTask[0].PrgEditTbl[s_start].PrgChkNestInfo = baseNest;
                nest = baseNest;
                j = 0;

                // If the entry exists, labels left from an earlier check are dropped, so
                // duplicates are searched only within this pass. Otherwise subTbl grows with empty
                // entries up to and including subNo. For example, with Count 2 and subNo 4,
                // entries 2, 3 and 4 are added.
                if (0 < subTbl.Count && subNo < subTbl.Count)
                {
                    subTbl[subNo].lbls.Clear();
                }
                else if (0 <= subTbl.Count && subNo >= subTbl.Count)
                {
                    for (i = System.Convert.ToInt16(this.subTbl.Count); i <= subNo; i++)
                    {
                        subinfo = new SubroutineInfo();
                        subTbl.Add(subinfo);
                    }
                }

                for (i = 0; i < nestret.Length; i++)
                    nestret[i] = false;

                // The loop includes the start and end rows, so their labels are recorded and
                // CompLineCount is updated for them. Nesting is evaluated only for the rows
                // between them.
                for (k = s_start; k <= s_end; k++)
                {
                    if (k != s_start && k != s_end)
                    {
                        PrgEditTask[0].PrgEditTbl[k].PrgNestInfo = 0;
                    }

                    strName_Rkt = false;
                    lbl = getGridViewToString(1, k);
                    // A label that begins with ';' marks the row as one that takes the current
                    // nest level without its statement being looked up.
                    if (Left(lbl, 1) == ";")
                    {
                        strName_Rkt = true;
                    }
                    else if (lbl != "")
                    {
                        // Label names must be unique within one block. A repeated name fails at
                        // column 1.
                        if (0 < subTbl[subNo].lbls.Count)
                        {
                            for (i = (short)0; i < subTbl[subNo].lbls.Count; i++)
                            {
                                if (subTbl[subNo].lbls[i].lblName == lbl)
                                {
                                    errorLine = k;
                                    errorPoint = (short)1;
                                    return false;
                                }
                            }
                        }

                        // A block holds at most 128 labels, so the 129th fails at column 1.
                        if (subTbl[subNo].lbls.Count < 128)
                        {
                            subLbl = new LabelInfo();
                            subLbl.lblName = lbl;
                            subTbl[subNo].lbls.Add(subLbl);
                        }
                        else
                        {
                            errorLine = k;
                            errorPoint = (short)1;
                            return false;
                        }
                    }

                    {
                        if (k != s_start && k != s_end)
                        {
                            if (strName_Rkt == false)
                            {
                                // Applies the deferred drop left by a closing statement on an
                                // earlier checked row.
                                if (nestret[nest] == true)
                                {
                                    nestret[nest] = false;
                                    nest = System.Convert.ToInt16(nest - 1);
                                }

                                prgName = getGridViewToString(2, k);
                                strName_Chk = true;
                                isUsed = false;
                                prgNameMatch = false;
                                // Searches for a ProgramTbl entry with this name whose first
                                // format ID is "M". The search goes on past an entry whose
                                // subFormat_Check fails, so a later entry with the same name can
                                // still be tried.
                                for (i = (short)0; i < programmingTbl.ProgramTbl.Count; i++)
                                {
                                    if (programmingTbl.ProgramTbl[i].PrgName == prgName && programmingTbl.ProgramTbl[i].FormatID.FmtID[0] == "M")
                                    {
                                        prgNameMatch = true;
                                        // An earlier matching entry may have set errorLine to this
                                        // row. Clearing it lets the result for this entry stand,
                                        // but errorPoint is kept.
                                        if (errorLine == k)
                                        {
                                            errorLine = 0;
                                        }

                                        strName_Chk = true;
                                        if (subFormat_Check(i, k, out fmtOffset) == false)
                                        {
                                            strName_Chk = false;
                                            errorLine = k;
                                            // errorPoint is only ever raised here, so it keeps the
                                            // largest column reported. The value 2 + fmtOffset
                                            // points at the grid column of the failing argument.
                                            if (errorPoint < 2 + fmtOffset)
                                            {
                                                errorPoint = System.Convert.ToInt16(2 + fmtOffset);
                                            }
                                        }
                                        else
                                        {
                                            strName_Chk = true;
                                            isUsed = true;
                                        }

                                        // AgainstType 1 opens a structure. ANL[j] is set first,
                                        // which marks the enclosing level as having content. An
                                        // opener with "P" in any of its format IDs 0 to 5 does not
                                        // push a level.
                                        if (programmingTbl.ProgramTbl[i].AgainstType == 1)
                                        {
                                            ANL[j] = true;
                                            if (programmingTbl.ProgramTbl[i].FormatID.FmtID[0] != "P" && programmingTbl.ProgramTbl[i].FormatID.FmtID[1] != "P" && programmingTbl.ProgramTbl[i].FormatID.FmtID[2] != "P" && programmingTbl.ProgramTbl[i].FormatID.FmtID[3] != "P" && programmingTbl.ProgramTbl[i].FormatID.FmtID[4] != "P" && programmingTbl.ProgramTbl[i].FormatID.FmtID[5] != "P")
                                            {
                                                // Nesting is capped at 8. Main can therefore open 8
                                                // levels from 0, and a subroutine 7 levels from its
                                                // base of 1.
                                                if (nest + 1 > 8)
                                                {
                                                    strName_Chk = false;
                                                    errorLine = k;
                                                    errorPoint = (short)2;
                                                }
                                                else
                                                {
                                                    // Pushes a level, so nest and j rise together. For
                                                    // example, the first opener in main takes nest from
                                                    // 0 to 1 and j to 1, with AP[1] set to its PrgID and
                                                    // AT[1] to 1. Its row gets PrgNestInfo 1 and
                                                    // PrgChkNestInfo 0.
                                                    againstPrgAvailable = true;
                                                    ANL[j] = true;
                                                    nest = (short)(nest + 1);
                                                    j = (short)(j + 1);
                                                    AP[j] = programmingTbl.ProgramTbl[i].PrgID;
                                                    AT[j] = programmingTbl.ProgramTbl[i].AgainstType;
                                                    ANT[j] = programmingTbl.ProgramTbl[i].AgainstNextType;
                                                    ANL[j] = false;
                                                }
                                            }
                                        }
                                        else if (0 < j && programmingTbl.ProgramTbl[i].AgainstPrg == AP[j])
                                        {
                                            if (programmingTbl.ProgramTbl[i].AgainstType == 2 || programmingTbl.ProgramTbl[i].AgainstType == 3 || programmingTbl.ProgramTbl[i].AgainstType == 4 || programmingTbl.ProgramTbl[i].AgainstType == 5)
                                            {
                                                // The statement is rejected in three cases. The
                                                // first is a type 2 when a row has already followed
                                                // the last keyword. The second is when the opener
                                                // requires a specific next type (ANT), this is not
                                                // that type, and this statement's AgainstNextType
                                                // differs from the current AT. The third is a type 3
                                                // or 4 that follows content under a type 1 keyword.
                                                if ((programmingTbl.ProgramTbl[i].AgainstType == 2 && ANL[j]) || (ANT[j] != 0 && ANT[j] != programmingTbl.ProgramTbl[i].AgainstType && programmingTbl.ProgramTbl[i].AgainstNextType != AT[j]) || ((programmingTbl.ProgramTbl[i].AgainstType == 3 || programmingTbl.ProgramTbl[i].AgainstType == 4) && ANL[j] && AT[j] == (short)1))
                                                {
                                                    strName_Chk = false;
                                                    errorLine = k;
                                                    errorPoint = (short)2;
                                                }
                                                else
                                                {
                                                    // ANT constrains only the first follower, so it is
                                                    // cleared once a follower is accepted.
                                                    ANT[j] = 0;
                                                    if (ANL[j] || programmingTbl.ProgramTbl[i].AgainstType == 2 || programmingTbl.ProgramTbl[i].AgainstNextType == AT[j])
                                                    {
                                                        // Keyword types must rise above the current AT,
                                                        // except that type 3 may repeat. For example, AT 2
                                                        // followed by type 5 closes the structure, while AT
                                                        // 4 followed by type 3 fails.
                                                        if (AT[j] < programmingTbl.ProgramTbl[i].AgainstType || (AT[j] == 3 && programmingTbl.ProgramTbl[i].AgainstType == 3))
                                                        {
                                                            // Type 5 closes the structure: it pops the level and
                                                            // defers the nest drop through nestret. For example,
                                                            // an opener takes nest from 0 to 1, one body row
                                                            // sets ANL[1], and then a type 5 row with AT[1] 1
                                                            // below 5 returns j to 0. The closing row is stored
                                                            // at nest 1, and the next checked row drops to nest
                                                            // 0.
                                                            if (programmingTbl.ProgramTbl[i].AgainstType == 5)
                                                            {
                                                                nestret[nest] = true;
                                                                AP[j] = 0;
                                                                AT[j] = 0;
                                                                j = System.Convert.ToInt16(j - 1);
                                                            }
                                                            else
                                                            {
                                                                // Records the new keyword type and resets ANL, so
                                                                // the next section starts out empty.
                                                                AT[j] = programmingTbl.ProgramTbl[i].AgainstType;
                                                                ANL[j] = false;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            strName_Chk = false;
                                                            errorLine = k;
                                                            errorPoint = (short)2;
                                                        }
                                                    }
                                                    else if (AT[j] == 1 && programmingTbl.ProgramTbl[i].AgainstType == 3)
                                                    {
                                                        AT[j] = programmingTbl.ProgramTbl[i].AgainstType;
                                                    }
                                                    else
                                                    {
                                                        strName_Chk = false;
                                                        errorLine = k;
                                                        errorPoint = (short)2;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                strName_Chk = false;
                                                errorLine = k;
                                                errorPoint = (short)2;
                                            }
                                        }
                                        else
                                        {
                                            // A statement not tied to the open opener fails if it
                                            // is a continuing or closing type. Any other statement
                                            // marks the current level as having content.
                                            if (programmingTbl.ProgramTbl[i].AgainstType == 2 || programmingTbl.ProgramTbl[i].AgainstType == 3 || programmingTbl.ProgramTbl[i].AgainstType == 4 || programmingTbl.ProgramTbl[i].AgainstType == 5)
                                            {
                                                strName_Chk = false;
                                                errorLine = k;
                                                errorPoint = (short)2;
                                            }
                                            else
                                            {
                                                if (0 < j)
                                                {
                                                    ANL[j] = true;
                                                }
                                            }
                                        }
                                    }

                                    // Setting i to Count ends the search after the first entry
                                    // whose format check passes.
                                    if (isUsed)
                                    {
                                        i = System.Convert.ToInt16(programmingTbl.ProgramTbl.Count);
                                    }
                                }

                                // A non-empty name that matches no entry still counts as content
                                // at the current level. An empty name does not.
                                if (prgNameMatch == false && getGridViewToString(2, k) != "")
                                {
                                    ANL[j] = true;
                                }

                                // Any structural or format error stops the check at this row.
                                if (strName_Chk == false)
                                {
                                    return false;
                                }

                                // On an opener row, PrgChkNestInfo is one below PrgNestInfo, which
                                // is the level outside the structure it opens. Every other row
                                // stores the same value in both fields.
                                PrgEditTask[0].PrgEditTbl[k].PrgNestInfo = nest;
                                if (againstPrgAvailable)
                                {
                                    PrgEditTask[0].PrgEditTbl[k].PrgChkNestInfo = System.Convert.ToInt16(nest - 1);
                                }
                                else
                                {
                                    PrgEditTask[0].PrgEditTbl[k].PrgChkNestInfo = nest;
                                }

                                // The flag is reset so that only the opener row gets the lowered
                                // PrgChkNestInfo.
                                againstPrgAvailable = false;
                            }
                            else
                            {
                                // Rows whose label starts with ';' take the current level
                                // unchanged, and they do not apply a pending nestret drop.
                                PrgEditTask[0].PrgEditTbl[k].PrgNestInfo = nest;
                                PrgEditTask[0].PrgEditTbl[k].PrgChkNestInfo = nest;
                            }
                        }

                        // CompLineCount follows the row being checked, counted across tasks from
                        // the offset that Compile advances for each task.
                        CompLineCount = CompLineOffset + k;
                    }
                }

                // A closing statement on the last body row leaves its drop pending, so it is
                // applied here before the end row is stored.
                if (nestret[nest] == true)
                {
                    nest = System.Convert.ToInt16(nest - 1);
                    nestret[nest] = false;
                }
                PrgEditTask[0].PrgEditTbl[s_end].PrgNestInfo = nest;
                PrgEditTask[0].PrgEditTbl[s_end].PrgChkNestInfo = nest;
                // An unclosed opener leaves nest above the start row's level, so the check fails
                // on the end row. For example, an opener without a type 5 in main gives nest 1
                // against 0.
                if (PrgEditTask[0].PrgEditTbl[s_start].PrgNestInfo != PrgEditTask[0].PrgEditTbl[s_end].PrgNestInfo)
                {
                    errorLine = s_end;
                    errorPoint = (short)2;
                    return false;
                }
                return true;
            }
        }
        /// <summary>
        /// Checks and then encodes task tskno, showing a message box for the first failure. Returns
        /// true only if both Source_Check and SourceToCode pass.
        /// </summary>
        public bool Compile(int tskno)
        {
            bool functionReturnValue;
            errorLine = 0;
            errorPoint = 0;
            errorMessage = null;
            // Last_CNT, the task's row count, is added to CompLineOffset after each phase that
            // runs. CompLineCount is then reset to the new offset.
            Last_CNT = PrgEditTask[tskno].PrgLine;
            CompLineCount = CompLineOffset;
            functionReturnValue = Source_Check(tskno);
            CompLineOffset = CompLineOffset + Last_CNT;
            CompLineCount = CompLineOffset;
            if (functionReturnValue)
            {
                // The error state is cleared so that SourceToCode reports only its own failure.
                errorLine = 0;
                errorPoint = 0;
                errorMessage = null;
                functionReturnValue = SourceToCode(tskno);
                CompLineOffset = CompLineOffset + Last_CNT;
                CompLineCount = CompLineOffset;
                if (!functionReturnValue)
                {
                    // Messages show errorLine + 1 as a 1-based row. An explicit errorMessage is
                    // shown as is. An errorPoint below 3 gives a row-only message with the cursor
                    // on column 2. Otherwise the argument number errorPoint - 2 is added: for
                    // example, errorPoint 4 is reported as argument 2, which matches column 2 +
                    // fmtNum as read by getVariable.
                    if (errorMessage != null)
                    {
                        setCurrentCell((short)2, errorLine);
                        MessageBox.Show(PrgEditTask[tskno].TaskName + "\r\n   " + errorMessage + " (" + System.Convert.ToString(errorLine + 1) + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultParts2 + ")", Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    else if (errorPoint < 3)
                    {
                        setCurrentCell((short)2, errorLine);
                        MessageBox.Show(PrgEditTask[tskno].TaskName + "\r\n   " + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultErrorMessage + " (" + System.Convert.ToString(errorLine + 1) + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultParts2 + ")", Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    else
                    {
                        setCurrentCell(errorPoint, errorLine);
                        MessageBox.Show(PrgEditTask[tskno].TaskName + "\r\n   " + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultErrorMessage + "\r\n (" + System.Convert.ToString(errorLine + 1) + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultParts + ", " + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultParts3 + System.Convert.ToString(errorPoint - 2) + ")", Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
            }
            else if (errorMessage != null)
            {
                setCurrentCell(2, errorLine);
                MessageBox.Show(PrgEditTask[tskno].TaskName + "\r\n   " + errorMessage + " (" + System.Convert.ToString(errorLine + 1) + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultParts2 + ")", Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            else if (errorPoint < 3)
            {
                setCurrentCell(errorPoint, errorLine);
                MessageBox.Show(PrgEditTask[tskno].TaskName + "\r\n   " + Draviria.MotorProgrammingCommon.Properties.Messages.CompileCheckErrorMessage + " (" + System.Convert.ToString(errorLine + 1) + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultParts2 + ")", Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            else
            {
                setCurrentCell(errorPoint, errorLine);
                MessageBox.Show(PrgEditTask[tskno].TaskName + "\r\n   " + Draviria.MotorProgrammingCommon.Properties.Messages.CompileCheckErrorMessage + "\r\n (" + System.Convert.ToString(errorLine + 1) + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultParts + ", " + Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultParts3 + System.Convert.ToString(errorPoint - 2) + ")", Draviria.MotorProgrammingCommon.Properties.Messages.CompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }

            return functionReturnValue;
        }
        /// <summary>
        /// Rebuilds subTbl with entry 0 standing for main, which has an empty name, and then
        /// requires sub_end_Check to pass. It then checks main with base nest 0 and each further
        /// subTbl entry with base nest 1, using that entry's start and end lines. It stops at the
        /// first failure.
        /// </summary>
        public bool Source_Check(int tskno)
        {
            subTbl.Clear();
            {
                var withBlock = new SubroutineInfo();
                withBlock.subName = "";
                withBlock.subStartLine = 0;
                withBlock.subPnt = 0;
                subTbl.Add(withBlock);
            }
            if (sub_end_Check())
            {

                {
                    if (sub_Check(mainStartLine, mainEndLine, 0, 0))
                    {
                        // subTbl.Count is read again on each pass, and each subroutine is checked
                        // under its own index, so its labels go into its own entry.
                        for (int i = 1; i < subTbl.Count; i++)
                        {
                            if (!sub_Check(subTbl[i].SubStartLine, subTbl[i].SubEndLine, 1, (short)i))
                            {
                                return false;
                            }
                        }
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            else
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Encodes main and then each subroutine into cdtbuff. It then copies the first CDataOffset
        /// values into a new CodeData, appends it to PrgCodeData.CDatas and stores the count as the
        /// task's PrgSize. It relies on subTbl as Source_Check left it.
        /// </summary>
        public bool SourceToCode(int tskno)
        {
            int counter;
            bool ret;
            string WriteLogFileName;
            System.IO.StreamWriter sw;
            // With logging on, task 0 truncates the log file and later tasks append to it. Opening
            // and closing the file here only prepares it for the dump written at the end.
            if (EzSQLogFlag == 1)
            {
                WriteLogFileName = outputPath + "ProgrammingCommon.ProgramCode.log";
                if (tskno == 0)
                    sw = new System.IO.StreamWriter(WriteLogFileName, false, EncodingLog);
                else
                    sw = new System.IO.StreamWriter(WriteLogFileName, true, EncodingLog);

                sw.Close();
            }
            // CDataOffset counts the values encoded for this task and starts at 0 on each call.
            CDataOffset = 0;
            ret = getLabelPoint();

            // Main is encoded first as block 0. A failure there returns before any subroutine is
            // encoded.
            ret = subToCode(mainStartLine, mainEndLine, 0);
            if (!ret)
            {
                return false;
            }
            else
            {
                // Subroutine i is encoded with block number i, in subTbl order after main.
                for (counter = 1; counter < subTbl.Count; counter++)
                {
                    ret = subToCode(subTbl[counter].SubStartLine, subTbl[counter].SubEndLine, (short)counter);
                    if (!ret)
                    {
                        return false;
                    }
                }

                PrgEditTask[tskno].PrgSize = CDataOffset;
                // Compiling task 0 starts a new CDatas list, and each task then appends one
                // CodeData. Tasks compiled in the order 0, 1, 2 therefore land at matching
                // indices.
                if (tskno == 0) PrgCodeData.CDatas.Clear();
                var cd = new CodeData();
                for (counter = 0; counter < CDataOffset; counter++)
                {
                    cd.dt.Add(cdtbuff.dt[counter]);
                }
                PrgCodeData.CDatas.Add(cd);

                if (EzSQLogFlag == 1)
                {
                    WriteLogFileName = outputPath + "ProgrammingCommon.ProgramCode.log";
                    sw = new System.IO.StreamWriter(WriteLogFileName, true, EncodingLog);
                    sw.WriteLine("");
                    sw.WriteLine("<Compile>");

                    string buff = "";
                    string hexstr = "";

                    // Dumps the encoded values as hex, each padded to two digits and followed by a
                    // space, 16 to a line. For example, 10 becomes "0A " and 255 becomes "FF ".
                    counter = 0;
                    while (!(counter > CDataOffset - 1))
                    {
                        hexstr = Conversion.Hex(cdtbuff.dt[counter]);
                        if (Strings.Len(hexstr) == 1)
                        {
                            buff = buff + "0" + hexstr + " ";
                        }
                        else if (Strings.Len(hexstr) == 0)
                        {
                            buff = buff + "00 ";
                        }
                        else
                        {
                            buff = buff + hexstr + " ";
                        }

                        if ((counter + 1) % 16 == 0)
                        {
                            sw.WriteLine(buff);
                            buff = "";
                        }

                        counter = counter + 1;
                    }

                    // Writes the remaining values. When the count is a multiple of 16, this line
                    // is empty.
                    sw.WriteLine(buff);
                    sw.Close();
                }

            }

            return true;
        }

        /// <summary>
        /// Returns true only when format slot fmtNum of program PrgNum is non-empty, is none of the
        /// letters tested below, and matches a FormatTbl entry whose mskType has any bit of 271
        /// set. Every other case returns false.
        /// </summary>
        private bool Argument_Check(short PrgNum, short fmtNum)
        {
            bool argOk = false;
            if (programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] != "" && programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] != "M" && programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] != "R" && programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] != "L" && programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] != "H" && programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] != "I" && programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] != "i" && programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] != "P")
            {
                short c;
                for (c = 0; c < programmingTbl.FormatTbl.Count; c++)
                {
                    if (programmingTbl.FormatTbl[c].FmtID == programmingTbl.ProgramTbl[PrgNum].FormatID.FmtID[fmtNum] && (programmingTbl.FormatTbl[c].mskType & 271) != 0)
                    {
                        return true;
                    }
                }
            }

            return argOk;
        }

        /// <summary>
        /// Reads argument fmtNum from grid column 2 + fmtNum. It returns 1 for a variable, where
        /// oNum is the table index minus baseCode. It returns 2 for a number, where oNum is the
        /// value times scl, rounded. It returns -1 when the text is not valid or has more
        /// decimal places than scl allows.
        /// </summary>
        private short getVariable(short rowNum, short fmtNum, out long oNum, int scl)
        {

            short functionReturnValue;
            string text;
            double value = 0d;
            oNum = 0L;
            try
            {
                // Argument fmtNum sits in grid column 2 + fmtNum, so argument 1 is column 3.
                text = getGridViewToString(2 + fmtNum, rowNum);
                // A trailing "=" is removed only when the text is longer than two characters. So
                // "AB=" becomes "AB", while "X=" is kept and must match as written.
                if (StringLen(text) > 2 && Right(text, 1) == "=")
                {
                    text = Left(text, StringLen(text) - 1);
                }

                bool found = false;
                short idx;
                // The loop does not break, so if several entries share the text, the last one's
                // index is used. For example, index 12 with baseCode 10 gives oNum 2.
                for (idx = 0; idx < programmingTbl.VariableTbl.Count; idx++)
                {
                    if (programmingTbl.VariableTbl[idx].Disp == text)
                    {
                        oNum = idx;
                        int baseCode = programmingTbl.VariableTbl[idx].baseCode;
                        oNum = oNum - baseCode;
                        found = true;
                    }
                }

                if (found)
                {
                    functionReturnValue = 1;
                }
                else
                {
                    double scaled;
                    bool isNumber = CheckCDbl(text, out value);
                    if (isNumber)
                    {
                        // With scl 100, the text 1.25 gives oNum 125 and passes. The text 1.255
                        // gives 125.5, which is rounded to a whole number, and then fails the
                        // round-trip comparison.
                        scaled = value * scl;
                        // Convert.ToInt64 throws for a product outside the long range, and the
                        // catch turns that into -1. An scl of 0 makes the round-trip compare NaN
                        // with the value, which fails.
                        oNum = Convert.ToInt64(scaled);
                        scaled = (double)oNum / scl;
                        if (!(scaled == value))
                        {
                            functionReturnValue = -1;
                        } // 小数点が含まれている値は小数点以下０のみ正常
                        else
                        {
                            functionReturnValue = 2;
                        }
                    }
                    else
                    {
                        oNum = 0L;
                        functionReturnValue = -1;
                    }
                }

            }
            catch (Exception)
            {
                // Any exception in the read, the lookup or the conversion returns -1. oNum keeps
                // whatever value was assigned to it before the exception.
                return -1;
            }
            return functionReturnValue;
        }

    }


}
