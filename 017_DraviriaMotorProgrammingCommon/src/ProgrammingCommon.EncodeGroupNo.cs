/*
 * Validates program IDs against the command table and encodes one edited grid line into machine
 * code. checkPrgError is called once per line in program order and updates shared state:
 * mainStatus, subStatus and the pairPrg stack counted by pairPrgCount. getBaseCodeGroupNo finds
 * the table entry for a program ID and copies its base code into the shared oCode buffer. For each
 * of seven argument columns it merges values into oCode through setCode and the entry's hex masks,
 * then patches up to three address fields. getVariableGroupNo turns one grid cell into a variable
 * reference or a scaled constant. Argument failures set errorPoint to the column index plus 2.
 */
using System;
using System.Runtime.Serialization.Formatters.Binary;


using System.IO.Compression;
using System.Security.Cryptography;
using System.Security;
using System.Windows.Forms;

namespace Draviria.MotorProgrammingCommon
{
    public partial class ProgrammingCommon
    {
        /// <summary>
        /// Returns true when PrgID may appear at this point, and returns false with errtype set to
        /// 1, 6, 7 or 8 depending on which check failed. Successful checks change mainStatus,
        /// subStatus or the pair stack, so repeating a call for the same line changes the outcome.
        /// </summary>
        public bool checkPrgError(Int32 PrgID, out Int32 errtype)
        {
            bool checkPrgError = true;
            errtype = 0;
            // ProgramTbl is indexed with PrgID - 1, so valid IDs run from 1 to Count; with Count
            // 50, IDs 0 and 51 both give errtype 1.
            if (0 < PrgID & PrgID <= programmingTbl.ProgramTbl.Count)
            {
                switch (PrgID)
                {
                    // ID 1 is accepted only while mainStatus is 0, so it can open the main block
                    // once; a second ID 1 gives errtype 6.
                    case 1:
                        if (mainStatus == 0)
                        {
                            mainStatus = 1;
                        }
                        else
                        {
                            errtype = 6;
                            checkPrgError = false;
                        }
                        break;
                    // ID 2 is accepted only right after ID 1 (mainStatus 1) and moves to 2, so
                    // nothing can reopen the main block afterwards.
                    case 2:
                        if (mainStatus == 1)
                        {
                            mainStatus = 2;
                        }
                        else
                        {
                            errtype = 6;
                            checkPrgError = false;
                        }
                        break;
                    // ID 3 opens a sub block from the initial state or after a closed one
                    // (subStatus 2), so sub blocks can repeat but cannot nest.
                    case 3:
                        if (subStatus == 0 | subStatus == 2)
                        {
                            subStatus = 1;
                        }
                        else
                        {
                            errtype = 6;
                            checkPrgError = false;
                        }
                        break;
                    // ID 4 closes a sub block and is rejected unless one is open.
                    case 4:
                        if (subStatus == 1)
                        {
                            subStatus = 2;
                        }
                        else
                        {
                            errtype = 6;
                            checkPrgError = false;
                        }
                        break;
                    default:
                        // Every other ID must sit inside an open main block or an open sub block;
                        // otherwise it returns errtype 8 at once, before any pair check.
                        if (!(mainStatus == 1 | subStatus == 1))
                        {
                            errtype = 8;
                            checkPrgError = false;
                            return checkPrgError;
                        }
                        // AgainstType 1 entries push their ID onto pairPrg. Entries with "P" in
                        // any of format slots 0 to 5 are passed through without pushing and
                        // without error.
                        if (programmingTbl.ProgramTbl[PrgID - 1].AgainstType == 1)
                        {
                            if (programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[0] != "P" &
                                programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[1] != "P" &
                                programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[2] != "P" &
                                programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[3] != "P" &
                                programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[4] != "P" &
                                programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[5] != "P") 
                            {
                                // The stack holds eight entries; a ninth push fails with errtype 7
                                // and leaves the stack unchanged.
                                if (0 <= pairPrgCount & pairPrgCount < 8)
                                {
                                    pairPrg[pairPrgCount].PrgID = (short)PrgID;
                                    pairPrgCount = System.Convert.ToInt16(pairPrgCount + 1);
                                }
                                else if (!(8 > pairPrgCount))
                                {
                                    errtype = 7;
                                    checkPrgError = false;
                                }
                                else
                                {
                                    errtype = 7;
                                    checkPrgError = false;
                                }
                            }
                        }
                        else if (programmingTbl.ProgramTbl[PrgID - 1].AgainstType == 5)
                        {
                            if ((0 < pairPrgCount & pairPrgCount <= 8))
                            {
                                if ((programmingTbl.ProgramTbl[PrgID - 1].AgainstPrg == pairPrg[pairPrgCount - 1].PrgID))
                                {
                                    if ((0 < pairPrgCount & pairPrgCount <= 8))
                                    {
                                        pairPrg[pairPrgCount - 1].PrgID = 0;
                                        pairPrgCount = System.Convert.ToInt16(pairPrgCount - 1);
                                    }
                                    else
                                    {
                                        errtype = 7;
                                        checkPrgError = false;
                                    }
                                }
                                else
                                {
                                    errtype = 7;
                                    checkPrgError = false;
                                }
                            }
                            else
                            {
                                errtype = 7;
                                checkPrgError = false;
                            }
                        }
                        else if ((2 <= programmingTbl.ProgramTbl[PrgID - 1].AgainstType & programmingTbl.ProgramTbl[PrgID - 1].AgainstType <= 4))
                        {
                            if ((0 < pairPrgCount & pairPrgCount <= 8))
                            {
                                if (!(programmingTbl.ProgramTbl[PrgID - 1].AgainstPrg == pairPrg[pairPrgCount - 1].PrgID))
                                {
                                    errtype = 7;
                                    checkPrgError = false;
                                }
                            }
                            else
                            {
                                errtype = 7;
                                checkPrgError = false;
                            }
                        }
                        else
                        {
                        }
                        // AgainstType values outside 1 to 5 pass with no pair check.
                        break;
                }
            }
            else
            {
                errtype = 1;
                checkPrgError = false;
            }
            return checkPrgError;
        }

        /// <summary>
        /// Fills oCode for grid row nLineTarget and sets nOutSize to the entry's CodeSize. It
        /// returns false when nPrgID is not in the table or when an argument or address cannot be
        /// encoded. nSubrutineNo selects whose labels are searched, and nLineEnd bounds the search
        /// for address offsets.
        /// </summary>
        private bool getBaseCodeGroupNo(Int16 nPrgID, Int16 nLineTarget, Int16 nLineEnd, Int16 nSubrutineNo, out Int16 nOutSize)
        {
            nOutSize = 0;
            bool getBaseCodeGroupNo = false;

            string hexString;
            // Starts at -1 and is incremented before the ID test, so it equals the index of the
            // matching entry when passed to Argument_Check.
            Int16 CdataPNT = -1;
            Int16 i;
            // Scratch mask buffers of 65 bytes. The loops write nOutSize bytes into them, so
            // CodeSize must not exceed 65.
            Byte[] dumyArg1 = new Byte[65];
            Byte[] dumyArg2 = new Byte[65];
            Byte[] dumyArg3 = new Byte[65];
            // Sized 8, but only slots 0 to 6 are read or written below.
            string[] stArg = new string[8];
            bool[] unsignedFlg = new bool[8];
            Int32 iTempCallType;
            Int32 location;
            Int16 UsBufO;
            ushort UsBufA;
            Int16 usTempPo;
            Int16 retCode;
            Int32 iLineNo;
            Byte nLineType;
            bool bRes;
            // Holds the four bytes built from an "I" or "i" argument before they are joined into
            // one integer.
            tlb switch_tlb1 = new tlb();
            switch_tlb1.Initialize();

            // Linear search by PrgID; the break after encoding stops at the first match.
            foreach (ProgramInfo prg in programmingTbl.ProgramTbl)
            {
                CdataPNT++;
                if (prg.PrgID == nPrgID)
                {
                    nOutSize = prg.CodeSize;
                    // Byte n of the base code is read from the hex pair at position 3 + 2n of
                    // baseCode, so CodeSize 4 reads positions 3, 5, 7 and 9.
                    for (location = 0; location < nOutSize; location++)
                    {
                        hexString = "&H0" + Mid(prg.baseCode, 3 + location * 2, 2);        /// 16進数取得
                        oCode[location] = strToByte(hexString);
                    }
                    // -1 marks "no P slot". When a slot's format is "P", its display text without
                    // the first character is converted to the ID of a called entry. A text such as
                    // "#7" yields 7, and a later P slot overrides an earlier one.
                    iTempCallType = -1;
                    for (i = 0; i <= 6; i++)
                    {
                        stArg[i] = prg.FormatID.FmtID[i];
                        unsignedFlg[i] = prg.FormatID.unsignedFlg[i];
                        if ((prg.FormatID.FmtID[i] == "P"))
                        {
                            iTempCallType = System.Convert.ToInt16(Right(prg.Disp[0].Disp[i], System.Convert.ToInt16(StringLen(prg.Disp[0].Disp[i])) - 1));
                        }
                    }
                    // When a called entry exists, its non-empty format IDs other than "0" replace
                    // this entry's non-P slots. Its unsigned flags are copied with them, so the
                    // arguments are encoded with the called entry's formats.
                    if (iTempCallType != -1)
                    {
                        for (location = 0; location < programmingTbl.ProgramTbl.Count; location++)
                        {
                            if ((programmingTbl.ProgramTbl[location].PrgID == iTempCallType))
                            {
                                for (i = 0; i <= 6; i++)
                                {
                                    if (programmingTbl.ProgramTbl[location].FormatID.FmtID[i] != "" & programmingTbl.ProgramTbl[location].FormatID.FmtID[i] != "0")
                                    {
                                        if (stArg[i] != "P")
                                        {
                                            stArg[i] = programmingTbl.ProgramTbl[location].FormatID.FmtID[i];
                                            unsignedFlg[i] = programmingTbl.ProgramTbl[location].FormatID.unsignedFlg[i];
                                        }
                                    }
                                }
                                break;
                            }
                        }
                    }

                    // ****************************************************
                    // Mask処理
                    //   可変文字列マスキングの開始
                    // ****************************************************
                    iTempCallType = 0;
                    // iTempCallType is reused as a bit pattern here. Each argument accepted by
                    // Argument_Check shifts it left one bit and adds 1 for a constant or 0 for a
                    // variable.
                    for (short iCnt2 = 0; iCnt2 <= 6; iCnt2++)
                    {
                        // 引数
                        if (Argument_Check(CdataPNT, iCnt2))
                        {
                            // dumyArg1 receives the slot's value mask and dumyArg3 its group mask.
                            // Both are decoded in the same pair layout as the base code.
                            for (location = 0; location < nOutSize; location++)
                            {
                                hexString = "&H0" + Mid(prg.mask.mask[iCnt2], 3 + location * 2, 2);        /// 16進数取得
                                dumyArg1[location] = strToByte(hexString);
                            }
                            for (location = 0; location < nOutSize; location++)
                            {
                                hexString = "&H0" + Mid(prg.GroupMask.MaskCode[iCnt2], 3 + location * 2, 2);        /// 16進数取得
                                dumyArg3[location] = strToByte(hexString);
                            }

                            // コードマスク（OR用マスク）設定
                            int scale = 1;
                            // The scale comes from the FormatTbl row whose FmtID matches this
                            // slot's format, and the last matching row wins. Values below 1 are
                            // raised to 1, so getVariableGroupNo never multiplies or divides by
                            // zero or a negative number.
                            for (location = 0; location < programmingTbl.FormatTbl.Count; location++)
                            {
                                if (programmingTbl.FormatTbl[location].FmtID == stArg[iCnt2])
                                {
                                    scale = programmingTbl.FormatTbl[location].dataScale;
                                }
                            }
                            if (scale < 1)
                            {
                                scale = 1;
                            }
                            long llTextPNT = 0;
                            short nGroupPNT = 0;

                            // Returns 1 for a table variable and 2 for a numeric constant. Any
                            // other result rejects the argument.
                            UsBufO = getVariableGroupNo(nLineTarget, (short)(iCnt2), scale, out llTextPNT, out nGroupPNT);
                            // For a variable, the variable ID goes in through the value mask and
                            // its group number through the group mask. UsBufA 0 adds a 0 bit to
                            // the pattern.
                            if (UsBufO == 1)   // グループ変数
                            {
                                UsBufA = 0;

                                if (setCode(nOutSize, oCode, llTextPNT, dumyArg1))
                                {
                                }
                                else
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }

                                if (setCode(nOutSize, oCode, nGroupPNT, dumyArg3))
                                {
                                }
                                else
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }
                            }
                            else if (UsBufO == 2)        // 恒数
                            {
                                // A constant is accepted only when valflg permits it for this
                                // slot. A "K" format also rejects a constant of zero.
                                if (!prg.mask.valflg[iCnt2])
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }

                                UsBufA = 1;
                                if (stArg[iCnt2] == "K" && llTextPNT == 0)
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }

                                // Constants use the setCode overload that takes the slot's
                                // unsigned flag; the group number written after it is 0.
                                if (setCode(nOutSize, oCode, llTextPNT, dumyArg1, unsignedFlg[iCnt2]))
                                {
                                }
                                else
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }

                                if (setCode(nOutSize, oCode, nGroupPNT, dumyArg3))
                                {
                                }
                                else
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }
                            }
                            else
                            {

                                errorPoint = (short)(iCnt2 + 2);
                                return false;
                            }

                            // With a variable, a constant and another constant in that order, the
                            // pattern goes 0, 1, 3 (binary 011). Seven slots keep it at most 127.
                            iTempCallType = System.Convert.ToInt16(iTempCallType * 2 + UsBufA);

                        }
                        else if ((stArg[iCnt2] == "R"))
                        {
                            // For an "R" argument, the cell text is matched against subroutine
                            // names from index 1 on, skipping index 0, and the last match wins.
                            // Its index is written through the value mask. An unknown name writes
                            // nothing and is not an error.
                            for (location = 0; location < nOutSize; location++)
                            {
                                hexString = "&H0" + Mid(prg.mask.mask[iCnt2], 3 + location * 2, 2);   /// 16進数取得
                                dumyArg1[location] = strToByte(hexString);
                            }
                            string sName = getGridViewToString((2 + iCnt2), nLineTarget);
                            short SubIndex = -1;
                            for (i = 1; i < subTbl.Count; i++)
                            {
                                if (sName == subTbl[i].SubName)
                                {
                                    SubIndex = i;
                                }
                            }
                            if (SubIndex > 0)
                            {
                                usTempPo = SubIndex;
                                if (setCode(nOutSize, oCode, usTempPo, dumyArg1))
                                {
                                }
                                else
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }
                            }
                        }
                        else if ((stArg[iCnt2] == "L"))
                        {
                            // For an "L" argument, dumyArg1 gets the value mask and dumyArg2 the
                            // entry's LabelNestMask, which receives the nest difference.
                            for (location = 0; location < nOutSize; location++)
                            {
                                hexString = "&H0" + Mid(prg.mask.mask[iCnt2], 3 + location * 2, 2);   /// 16進数取得
                                dumyArg1[location] = strToByte(hexString);
                            }
                            for (location = 0; location < nOutSize; location++)
                            {
                                hexString = "&H0" + Mid(prg.LabelNestMask, 3 + location * 2, 2);   // 16進数取得
                                dumyArg2[location] = strToByte(hexString);
                            }
                            string sName = getGridViewToString((2 + iCnt2), nLineTarget);
                            int iLabel = -1;
                            int iNest = 0;
                            short iCntS = 0;

                            // Searches labels of subroutine nSubrutineNo, and the last match wins.
                            // iNest takes the label pointer, iCntS the check depth of the label's
                            // line, and iLabel the 1-based position. When no label matches, iLabel
                            // stays -1 and nothing is written.
                            for (location = 0; location < subTbl[nSubrutineNo].lbls.Count; location++)
                            {
                                if (sName == subTbl[nSubrutineNo].lbls[location].LblName)
                                {
                                    iNest = subTbl[nSubrutineNo].lbls[location].LblPnt;
                                    iCntS = PrgEditTask[0].PrgEditTbl[(int)subTbl[nSubrutineNo].lbls[location].LblLine].PrgChkNestInfo;
                                    iLabel = location + 1;
                                }
                            }
                            if (iLabel > 0)
                            {
                                // 自分よりネスト深い場所に飛ぼうとしていないかをチェック
                                // 途中でネスト数
                                if (PrgEditTask[0].PrgEditTbl[nLineTarget].PrgChkNestInfo < iCntS)
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }
                                else if (PrgEditTask[0].PrgEditTbl[nLineTarget].PrgChkNestInfo == iCntS)
                                {
                                    short symb1 = -1;
                                    if (nLineTarget <= (subTbl[nSubrutineNo].lbls[iLabel - 1].LblLine))
                                    {
                                        symb1 = 1;
                                    }
                                    // Any line on the path shallower than the jumping line means
                                    // the jump would leave the enclosing block, so it is rejected.
                                    for (location = nLineTarget; (0 <= (subTbl[nSubrutineNo].lbls[iLabel - 1].LblLine - location) * symb1); location += symb1)
                                    {
                                        if (PrgEditTask[0].PrgEditTbl[location].PrgChkNestInfo < PrgEditTask[0].PrgEditTbl[(int)nLineTarget].PrgChkNestInfo)
                                        {
                                            errorPoint = (short)(iCnt2 + 2);
                                            return false;
                                        }
                                    }
                                    // Each line on the path at the same depth is resolved through
                                    // getLineToPrgID. When that call returns 1, the line must have
                                    // ID 0, 1 or 3 or line type 1, or the argument fails.
                                    for (i = nLineTarget; (0 <= (subTbl[nSubrutineNo].lbls[iLabel - 1].LblLine - i) * symb1); i += symb1)
                                    {
                                        if (PrgEditTask[0].PrgEditTbl[i].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[(int)nLineTarget].PrgChkNestInfo)
                                        {
                                            // 同じネストだしちゃんと一緒になるか
                                            if (getLineToPrgID(i, out retCode, out usTempPo, out nLineType, 1, nSubrutineNo, out bRes, true) == 1)
                                            {
                                                if ((usTempPo != 0) & (usTempPo != 1) & (usTempPo != 3) & (nLineType != 1))
                                                {
                                                    errorPoint = (short)(iCnt2 + 2);
                                                    return false;
                                                }
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // For a jump to a shallower label, the walk first finds the
                                    // nearest row on the path at the label's depth. It then
                                    // applies the same two checks from that row. If no row
                                    // matches, iRow stays 0.
                                    Int16 iRow = 0;
                                    short symb1 = -1;
                                    if (nLineTarget <= (subTbl[nSubrutineNo].lbls[iLabel - 1].LblLine))
                                    {
                                        symb1 = 1;
                                    }
                                    for (i = nLineTarget; (0 <= (subTbl[nSubrutineNo].lbls[iLabel - 1].LblLine - i) * symb1); i += symb1)
                                    {
                                        if (PrgEditTask[0].PrgEditTbl[i].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[(int)subTbl[nSubrutineNo].lbls[iLabel - 1].LblLine].PrgChkNestInfo)
                                        {
                                            // 同じネストだしちゃんと一緒になるか
                                            iRow = i;
                                            break;
                                        }
                                    }
                                    for (location = iRow; (0 <= (subTbl[nSubrutineNo].lbls[iLabel - 1].LblLine - location) * symb1); location += symb1)
                                    {
                                        if (PrgEditTask[0].PrgEditTbl[location].PrgChkNestInfo < PrgEditTask[0].PrgEditTbl[(int)iRow].PrgChkNestInfo)
                                        {
                                            errorPoint = (short)(iCnt2 + 2);
                                            return false;
                                        }
                                    }
                                    for (i = iRow; (0 <= (subTbl[nSubrutineNo].lbls[iLabel - 1].LblLine - i) * symb1); i += symb1)
                                    {
                                        if (PrgEditTask[0].PrgEditTbl[i].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[(int)iRow].PrgChkNestInfo)
                                        {
                                            // 同じネストだしちゃんと一緒になるか
                                            if (getLineToPrgID(i, out retCode, out usTempPo, out nLineType, 1, nSubrutineNo, out bRes, true) == 1)
                                            {
                                                if ((usTempPo != 0) & (usTempPo != 1) & (usTempPo != 3) & (nLineType != 1))
                                                {
                                                    errorPoint = (short)(iCnt2 + 2);
                                                    return false;
                                                }
                                            }
                                        }
                                    }
                                }
                                // Writes the label pointer through the value mask. It also writes
                                // the jumping line's PrgNestInfo minus the label line's
                                // PrgChkNestInfo through LabelNestMask.
                                if (setCode(nOutSize, oCode, iNest, dumyArg1))
                                {
                                }
                                else
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }
                                if (setCode(nOutSize, oCode, PrgEditTask[0].PrgEditTbl[(int)nLineTarget].PrgNestInfo - iCntS, dumyArg2))
                                {
                                }
                                else
                                {
                                    errorPoint = (short)(iCnt2 + 2);
                                    return false;
                                }
                            }
                        }
                        else if ((stArg[iCnt2] == "I") | (stArg[iCnt2] == "i"))
                        {
                            for (location = 0; location < nOutSize; location++)
                            {
                                hexString = "&H0" + Mid(prg.mask.mask[iCnt2], 3 + location * 2, 2);        /// 16進数取得
                                dumyArg1[location] = strToByte(hexString);
                            }

                            string Istr = getGridViewToString((2 + iCnt2), nLineTarget);
                            // Text shorter than five characters is padded with spaces, so the
                            // substrings below always exist.
                            Istr = Left(Istr + "     ", 5);
                            for (location = 0; location <= 3; location++)
                            {
                                if (location == 0)
                                {
                                    // Byte 0 is the number in characters 4 and 5. Byte 1 is the
                                    // digit in character 3, with "-" meaning 0. Bytes 2 and 3 are
                                    // the character codes of characters 2 and 1. Text in
                                    // characters 4 and 5 that is not a number marks the argument
                                    // as an error.
                                    if (!byte.TryParse(Istr.Substring(3, 2), out switch_tlb1.b[location]))
                                    {
                                        errorPoint = (short)(iCnt2 + 2);
                                        return false;
                                    }
                                }
                                else if (location == 1)
                                {
                                    // A third character other than a digit or "-" makes
                                    // Convert.ToByte throw, rather than setting errorPoint.
                                    if (Istr.Substring(2, 1) == "-")
                                    {
                                        switch_tlb1.b[location] = (byte)0;
                                    }
                                    else
                                    {
                                        switch_tlb1.b[location] = Convert.ToByte(Istr.Substring(2, 1));
                                    }
                                }
                                else if (location == 2)
                                {
                                    // char.Parse of a one-character string gives that character,
                                    // and the byte cast keeps its low eight bits.
                                    switch_tlb1.b[location] = (byte)char.Parse(Istr.Substring(1, 1));
                                }
                                else if (location == 3)
                                {
                                    switch_tlb1.b[location] = (byte)char.Parse(Istr.Substring(0, 1));
                                }
                            }

                            tl tempvar = new tl();
                            // BitConverter uses machine byte order. On a little-endian machine
                            // "AB123" gives b = {23, 1, 0x42, 0x41}, which reads as 0x41420117.
                            tempvar.l = System.BitConverter.ToInt32(switch_tlb1.b, 0);
                            long ulTemp = tempvar.l;
                            if (setCode(nOutSize, oCode, ulTemp, dumyArg1))
                            {
                            }
                            else
                            {
                                errorPoint = (short)(iCnt2 + 2);
                                return false;
                            }
                        }
                        else if ((stArg[iCnt2] == "H"))
                        {
                            // For an "H" argument, each FormatTbl index whose FmtID is "H" selects
                            // the ListTbl entry with the same index. The position of the cell text
                            // in its runListNames is written. The first match ends both loops, and
                            // an unmatched name writes nothing.
                            for (location = 0; location < nOutSize; location++)
                            {
                                hexString = "&H0" + Mid(prg.mask.mask[iCnt2], 3 + location * 2, 2);        /// 16進数取得
                                dumyArg1[location] = strToByte(hexString);
                            }
                            string sName = getGridViewToString((2 + iCnt2), nLineTarget);
                            for (i = 0; i < programmingTbl.FormatTbl.Count; i++)
                            {
                                if ("H" == programmingTbl.FormatTbl[i].FmtID)
                                {
                                    bool adf = false;
                                    for (Int16 j = 0; j < ListTbl[i].runListNames.Count; j++)
                                    {
                                        if (ListTbl[i].runListNames[j] == sName)
                                        {
                                            usTempPo = j;
                                            if (setCode(nOutSize, oCode, usTempPo, dumyArg1))
                                            {
                                            }
                                            else
                                            {
                                                errorPoint = (short)(iCnt2 + 2);
                                                return false;
                                            }
                                            adf = true;
                                            break;
                                        }
                                    }
                                    if (adf)
                                    {
                                        break;
                                    }
                                }
                            }
                        }
                        else
                        {
                        }
                    }
                    // The argument bit pattern is written through ValMask only when ValMask holds
                    // at least nOutSize * 2 + 2 characters, so CodeSize 4 needs 10. Without a
                    // usable ValMask, the line fails if any argument was a constant.
                    if (!((StringLen(prg.ValMask) < nOutSize * 2 + 2)))
                    {
                        for (location = 0; location < nOutSize; location++)
                        {
                            hexString = "&H0" + Mid(prg.ValMask, 3 + location * 2, 2);        /// 16進数取得
                            dumyArg1[location] = strToByte(hexString);
                        }
                        if (setCode(nOutSize, oCode, iTempCallType, dumyArg1))
                        {
                        }
                        else
                        {
                            return false;
                        }
                    }
                    else if (iTempCallType != 0)
                    {
                        return false;
                    }

                    // **********************************
                    // Mask処理 Address
                    // **********************************
                    for (location = 0; location <= 2; location++)
                    {
                        // Each of the three address slots first resets its AddressType to "1" on
                        // the table entry itself. The "@" prefix below can then switch it to "2".
                        hexString = prg.AddressPrg[location];
                        prg.AddressType[location] = "1";
                        // An "R" address takes the text of the last argument slot whose format is
                        // "R" and writes that subroutine's SubPnt. A missing name or a SubPnt of 0
                        // writes nothing.
                        if (hexString == "R")
                        {
                            string sName = "";
                            for (i = 0; i <= 6; i++)
                            {
                                if (stArg[i] == hexString)
                                {
                                    sName = getGridViewToString((2 + i), nLineTarget);
                                }
                            }
                            if (sName != "")
                            {
                                int iNest = 0;
                                for (i = 1; i < subTbl.Count; i++)
                                {
                                    if (subTbl[i].SubName == sName)
                                    {
                                        iNest = subTbl[i].SubPnt;
                                    }
                                }
                                if (iNest != 0)
                                {
                                    if (!((StringLen(prg.AddressMask[location]) < nOutSize * 2 + 2)))
                                    {
                                        for (i = 0; i <= nOutSize - 1; i++)
                                        {
                                            hexString = "&H0" + Mid(prg.AddressMask[location], 3 + i * 2, 2);        /// 16進数取得
                                            dumyArg1[i] = strToByte(hexString);
                                        }

                                        if (setCode(nOutSize, oCode, iNest, dumyArg1))
                                        {
                                        }
                                        else
                                        {
                                            return false;
                                        }
                                    }
                                }
                            }
                        }
                        else if (hexString == "L")
                        {
                            string sName = "";
                            for (i = 0; i <= 6; i++)
                            {
                                if (stArg[i] == hexString)
                                {
                                    sName = getGridViewToString((2 + i), nLineTarget);
                                    break;
                                }
                            }
                            if (!string.IsNullOrEmpty(sName))
                            {
                                int iNest = 0;
                                for (i = 0; i < subTbl[nSubrutineNo].lbls.Count; i++)
                                {
                                    if (subTbl[nSubrutineNo].lbls[i].LblName == sName)
                                    {
                                        iNest = subTbl[nSubrutineNo].lbls[i].LblPnt;
                                        break;
                                    }
                                }
                                if (iNest != 0)
                                {
                                    if (!((StringLen(prg.AddressMask[location]) < nOutSize * 2 + 2)))
                                    {
                                        for (i = 0; i < nOutSize; i++)
                                        {
                                            hexString = "&H0" + Mid(prg.AddressMask[location], 3 + i * 2, 2);        /// 16進数取得
                                            dumyArg1[i] = strToByte(hexString);
                                        }
                                        if (setCode(nOutSize, oCode, iNest, dumyArg1))
                                        {
                                        }
                                        else
                                        {
                                            return false;
                                        }
                                    }
                                }
                            }
                        }
                        else if (!(hexString == ""))
                        {
                            // A leading "@" is stripped and marks the slot as type 2.
                            if (Left(hexString, 1) == "@")
                            {
                                hexString = Right(hexString, StringLen(hexString) - 1);
                                prg.AddressType[location] = "2";
                            }
                            // The remaining text must convert to a positive number. It goes to
                            // getPrgIDToOffset with the rows after the current line up to nLineEnd
                            // and the line's nest level, and that call yields an offset.
                            // Non-numeric or non-positive text writes nothing.
                            if (CheckCInt(hexString, out iLineNo))
                            {
                                Int16 jLine = (Int16)iLineNo;
                                if (0 < jLine)
                                {
                                    if ((getPrgIDToOffset((short)(nLineTarget + 1), nLineEnd, jLine, out iTempCallType, nSubrutineNo, PrgEditTask[0].PrgEditTbl[(int)nLineTarget].PrgNestInfo)))
                                    {
                                        // Type 2 adds only this entry's CodeSize to the offset,
                                        // and type 1 also adds CDataOffset. With CodeSize 6 and
                                        // offset 10, type 2 writes 16 and type 1 writes
                                        // CDataOffset + 16.
                                        if (System.Convert.ToDouble(prg.AddressType[location]) == 2)
                                        {
                                            iTempCallType = programmingTbl.ProgramTbl[(int)nPrgID - 1].CodeSize + iTempCallType;
                                        }
                                        else
                                        {
                                            iTempCallType = CDataOffset + programmingTbl.ProgramTbl[(int)nPrgID - 1].CodeSize + iTempCallType;
                                        }

                                        // The address mask must hold at least nOutSize * 2 + 2
                                        // characters. When it is shorter, the address is skipped
                                        // without error.
                                        if (!(StringLen(prg.AddressMask[location]) < nOutSize * 2 + 2))
                                        {
                                            for (i = 0; i < nOutSize; i++)
                                            {
                                                hexString = "&H0" + Mid(prg.AddressMask[location], 3 + i * 2, 2);
                                                dumyArg1[i] = strToByte(hexString);
                                            }
                                            if (setCode(nOutSize, oCode, iTempCallType, dumyArg1))
                                            {
                                            }
                                            else
                                            {
                                                return false;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                        }
                    }
                    // Reached only for the matching entry, after every argument and address has
                    // been written.
                    getBaseCodeGroupNo = true;
                    break;
                }
            }

            return getBaseCodeGroupNo;
        }

        /// <summary>
        /// Returns 1 with the variable's offset from its base code and its group number, 2 with a
        /// scaled constant and group 0, or -1 with both outputs 0. nCol is the argument slot; the
        /// grid column read is nCol + 2.
        /// </summary>
        private short getVariableGroupNo(Int16 nRow, Int16 nCol, int iScale, out long lVariableID, out short nGroupNo)
        {
            lVariableID = 0;
            nGroupNo = 0;
            try
            {
                string getstr = getGridViewToString(2 + nCol, nRow);
                // A trailing "=" is removed only from texts longer than two characters, so "V10="
                // becomes "V10" while "A=" stays as it is.
                if ((StringLen(getstr) > 2) && (Right(getstr, 1) == "="))
                {
                    getstr = Left(getstr, Convert.ToInt32(StringLen(getstr)) - 1);
                }
                // Exact match on display text, and the first row wins. The ID is Code minus
                // baseCode, so Code 130 with baseCode 100 gives 30.
                for (Int32 i = 0; i < programmingTbl.VariableTbl.Count; i++)
                {
                    if ((programmingTbl.VariableTbl[i].Disp == getstr))
                    {
                        short lvPnt30 = 0;
                        lvPnt30 = programmingTbl.VariableTbl[i].baseCode;
                        nGroupNo = programmingTbl.VariableTbl[i].nGroupNo;
                        lVariableID = programmingTbl.VariableTbl[i].Code - lvPnt30;
                        return 1;
                    }
                }
                double dValue, dValueWork;
                bool blRes = CheckCDbl(getstr, out dValue);
                if (blRes)
                {
                    // With scale 10, "1.5" becomes 15 and divides back to 1.5, so it is accepted.
                    // "1.25" becomes 12.5, which Convert.ToInt64 rounds to even 12, and 1.2
                    // differs from 1.25, so it returns -1.
                    dValueWork = dValue * iScale;
                    lVariableID = Convert.ToInt64(dValueWork);
                    dValueWork = (double)lVariableID / iScale;
                    // Dividing the rounded value back rejects a number with more decimal places
                    // than the scale allows.
                    if (!(dValueWork == dValue))
                    {
                        return -1;
                    }
                    nGroupNo = 0;
                    return 2;
                }
                lVariableID = 0;
                nGroupNo = 0;
                return -1;
            }
            catch (Exception)
            {
                lVariableID = 0;
                nGroupNo = 0;
                return -1;
            }
        }
    }
}
