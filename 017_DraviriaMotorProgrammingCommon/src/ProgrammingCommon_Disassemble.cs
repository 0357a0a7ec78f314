/*
 * Turns one stored program instruction into display text on gridView. checkPrgStructGroupNo looks
 * up the instruction's entry in programmingTbl.ProgramTbl and walks its format slots. For each
 * slot it decodes a field of the code bytes at iOffset and writes a label, subroutine, list,
 * parameter or variable text into row iLineNo. Field values come from getMaskToValueGroupNo, which
 * also builds a group number from group-mask bits; getMaskToVariableGroupNo turns value and group
 * into a variable name, and ByteCodeToParamID rebuilds a five-character parameter ID from a
 * value's bytes. The first failing slot stops the line and reports a numeric error type, and cells
 * already written stay in the grid.
 */
using System;
using System.Windows.Forms;
using System.Text;
using System.Globalization;

namespace Draviria.MotorProgrammingCommon
{
    public partial class ProgrammingCommon
    {
        /**
        * <summary>
        * プログラム構造ﾁｪｯｸ処理（グループフォーマット）．
        * </summary>
        */
        public bool checkPrgStructGroupNo(int iPrgID, int iOffset, int iPrgSize, int iLineNo,
                                     out int iOutLineNo, out bool bIsLabel, out int iErrType)
        {
            // Both out values start as the input row and "no error", so every return of false
            // reports iOutLineNo equal to iLineNo; only the ifs step at the end can move it down
            // one row. Error types set here are 1 for a bad program ID, 3 for an unregistered
            // format ID, 5 for an undecodable variable or parameter and 9 for an empty list entry.
            // Label and subroutine failures keep whatever getOffsetToLabelName or chkOffsetToSub
            // put in iErrType.
            iOutLineNo = iLineNo;
            bIsLabel = false;
            iErrType = 0;
            bool bCcheck = false;
            string sLabelName;
            string sResultCode;    /* 結果コード */
            short nGroupNo;     /* グループ番号 */
            string sVariable;
            // nTmpResult, tmpbytes, sResultCode and nGroupNo are scratch values reused by several
            // slot cases below.
            long nTmpResult;
            int iTmp;
            byte[] tmpbytes;
            // iFlgWord counts plain value fields across all slots of this call and is never reset
            // inside the loop, so the flag index given to getMaskToPrmFlag grows by one per such
            // field; iPrmFlgWord is recomputed before each use.
            int iFlgWord = 0, iPrmFlgWord = 0;
            // iPrgID is one-based: ID 1 selects ProgramTbl[0], while 0 or anything above the table
            // count goes to the else branch with error type 1.
            if (0 < iPrgID && iPrgID <= programmingTbl.ProgramTbl.Count)
            {
                ProgramInfo pProgInfo = programmingTbl.ProgramTbl[iPrgID - 1];
                // Format slot i is shown in grid column i + 2; in this method column 1 only
                // receives the LABEL name.
                for (int i = 0; i < 6; i++)   /* シリアルデータのコード領域展開開始 */
                {
                    /* シリアルフォーマットＩＤがデータメンテに登録されているかチェック */
                    string sFmtID = pProgInfo.FormatID.FmtID[i];
                    // An empty or "0" slot is unused and produces no cell.
                    if (string.IsNullOrEmpty(sFmtID) || sFmtID == "0")
                    {
                        continue;
                    }
                    // An unregistered format ID stops the whole line with error type 3 before
                    // anything is written for this slot.
                    if (!chkFormatID(sFmtID))
                    {
                        iErrType = 3;
                        return false;
                    }
                    // コメント行登録
                    if (sFmtID == "M")
                    {
                        // For a LABEL instruction the label number is read through the address
                        // mask rather than the slot mask and shown in column 1 as "LBL" plus that
                        // number, e.g. a decoded 12 gives "LBL12".
                        if (pProgInfo.PrgName == "LABEL")
                        {
                            bIsLabel = true;
                            nTmpResult = getMaskToValueGroupNo(iOffset, iPrgSize, pProgInfo.AddressMask[0],
                                                       pProgInfo.FormatID.FmtID[i],
                                pProgInfo.GroupMask.MaskCode[i], false, out nGroupNo);
                            gridView[1, iLineNo].Value = "LBL" + nTmpResult.ToString(CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            // Any other M slot is fixed text showing just the program name.
                            gridView[i + 2, iLineNo].Value = pProgInfo.PrgName;
                        }
                        continue;
                    }
                    // sub行
                    if (sFmtID == "P")
                    {
                        // Display text of the form "#n" names another program table entry whose
                        // slots describe this sub line; text not starting with "#" leaves the slot
                        // without a cell.
                        if (Left(pProgInfo.Disp[0].Disp[i], 1) == "#")
                        {
                            // int.Parse throws if the text after "#" is not an integer, for
                            // example "#" alone; n is one-based like iPrgID, and an out-of-range n
                            // is skipped by the check below.
                            int j = int.Parse(Mid(pProgInfo.Disp[0].Disp[i], 2));
                            // プログラムテーブル件数チェック
                            if (0 < j && j <= programmingTbl.ProgramTbl.Count)
                            {
                                // Slots 0 through 6 of program j are scanned, but masks and group
                                // masks still come from the current program pProgInfo at the same
                                // slot index; only format IDs, unsigned flags and the name come
                                // from program j.
                                for (int y = 0; y <= 6; y++)
                                {
                                    if ((programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y] == "") || (programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y] == "0"))
                                    {
                                    }
                                    else
                                    {
                                        // シリアルフォーマットＩＤがデータメンテに登録されているかチェック
                                        if (!chkFormatID(programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y]))
                                        {
                                            iErrType = 3;
                                            return false;
                                        }
                                        // コメント行登録
                                        switch (programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y])
                                        {
                                            // Program j's name is shown here, not the current
                                            // program's.
                                            case "M":
                                                gridView[y + 2, iLineNo].Value = programmingTbl.ProgramTbl[j - 1].PrgName;
                                                break;
                                            case "L":
                                                // L: the decoded value is a jump offset that
                                                // getOffsetToLabelName turns into a label name, or
                                                // fails with its own error type.
                                                int iJumpOffSet = (int)getMaskToValueGroupNo(iOffset, iPrgSize,
                                                             pProgInfo.mask.mask[y],
                                                             programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y],
                                                             pProgInfo.GroupMask.MaskCode[y], false, out nGroupNo);
                                                if (getOffsetToLabelName(iJumpOffSet, out sResultCode, out iErrType))
                                                {
                                                    gridView[y + 2, iLineNo].Value = sResultCode;
                                                }
                                                else
                                                {
                                                    return false;
                                                }
                                                break;
                                            case "R":
                                                // R: the cell shows "SUB" plus the decoded offset,
                                                // e.g. "SUB3"; the same value is decoded again with
                                                // identical arguments and must pass chkOffsetToSub.
                                                iJumpOffSet = (int)getMaskToValueGroupNo(iOffset, iPrgSize,
                                                                pProgInfo.mask.mask[y],
                                                                programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y],
                                                                pProgInfo.GroupMask.MaskCode[y],false, out nGroupNo);
                                                gridView[y + 2, iLineNo].Value = "SUB" + iJumpOffSet;
                                                iJumpOffSet = (int)getMaskToValueGroupNo(iOffset, iPrgSize,
                                                                pProgInfo.mask.mask[y],
                                                                programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y],
                                                                pProgInfo.GroupMask.MaskCode[y],false, out nGroupNo);
                                                if (!chkOffsetToSub(iJumpOffSet, out iErrType))
                                                {
                                                    return false;
                                                }
                                                break;
                                            case "H":
                                                iJumpOffSet = (int)getMaskToValueGroupNo(iOffset, iPrgSize,
                                                                pProgInfo.mask.mask[y],
                                                                programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y],
                                                                pProgInfo.GroupMask.MaskCode[y],false, out nGroupNo);
                                                sResultCode = "";
                                                iTmp = 0;
                                                // Every format table entry whose ID is H is visited
                                                // and each overwrites sResultCode, so the last H
                                                // entry decides the result; ListTbl is indexed with
                                                // the same position as FormatTbl.
                                                for (; iTmp < programmingTbl.FormatTbl.Count; iTmp++)
                                                {
                                                    if (programmingTbl.FormatTbl[iTmp].FmtID == "H")
                                                    {
                                                        // A negative or too large index gives an empty
                                                        // result, which becomes error type 9 below.
                                                        if (0 <= iJumpOffSet &&
                                                            iJumpOffSet < ListTbl[iTmp].ListNames.Count)
                                                        {
                                                            sResultCode = ListTbl[iTmp].ListNames[iJumpOffSet];
                                                        }
                                                        else
                                                        {
                                                            sResultCode = "";
                                                        }
                                                    }
                                                }
                                                if (!string.IsNullOrEmpty(sResultCode))
                                                {
                                                    gridView[y + 2, iLineNo].Value = sResultCode;
                                                }
                                                else
                                                {
                                                    iErrType = 9;
                                                    return false;
                                                }
                                                break;
                                            case "i":
                                            case "I":
                                                nTmpResult = getMaskToValueGroupNo(iOffset, iPrgSize,
                                                                pProgInfo.mask.mask[y],
                                                                programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y],
                                                                pProgInfo.GroupMask.MaskCode[y],false, out nGroupNo);
                                                iErrType = 0;
                                                // BitConverter.GetBytes on the long gives eight
                                                // bytes in machine byte order; ByteCodeToParamID
                                                // reads only the first four.
                                                tmpbytes = BitConverter.GetBytes(nTmpResult);
                                                iErrType = ByteCodeToParamID(tmpbytes, out sResultCode);
                                                // ByteCodeToParamID returns only 0 or 5, so one of
                                                // these two branches always runs.
                                                if (iErrType == 0)
                                                {
                                                    gridView[y + 2, iLineNo].Value = sResultCode;
                                                }
                                                else if (iErrType == 5)
                                                {
                                                    return false;
                                                }
                                                break;
                                            default:
                                                //  可変処理
                                                if (y == 0)
                                                {
                                                    // Slot 0 holding a plain field is the assigned
                                                    // variable, shown with a trailing "=" so the row
                                                    // reads as an assignment followed by operand cells.
                                                    bCcheck = getMaskToVariableGroupNo(iOffset, pProgInfo.CodeSize,
                                                                pProgInfo.mask.mask[y],
                                                                programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y],
                                                                pProgInfo.GroupMask.MaskCode[y],
                                                                out sVariable);
                                                    if (!bCcheck)
                                                    {
                                                        iErrType = 5;
                                                        return false;
                                                    }
                                                    gridView[y + 2, iLineNo].Value = sVariable + "=";
                                                }
                                                else
                                                {
                                                    // 符号チェック
                                                    int iWordFlg = 0;
                                                    // iWordFlg counts the set bits in ValMask bytes 1 to
                                                    // CodeSize, each byte being the two-character pair
                                                    // taken at position iTmp * 2 + 1, e.g. positions 3
                                                    // and 5 for CodeSize 2.
                                                    for (iTmp = 1; iTmp <= pProgInfo.CodeSize; iTmp++)
                                                    {
                                                        // The pair is parsed with an "&H" prefix; a pair
                                                        // parsed as 0xC0, for instance, adds two to
                                                        // iWordFlg.
                                                        int iFix = strToInt("&H" + Mid(pProgInfo.ValMask, iTmp * 2 + 1, 2));
                                                        if ((iFix & 0x80) == 0x80) { iWordFlg++; }
                                                        if ((iFix & 0x40) == 0x40) { iWordFlg++; }
                                                        if ((iFix & 0x20) == 0x20) { iWordFlg++; }
                                                        if ((iFix & 0x10) == 0x10) { iWordFlg++; }
                                                        if ((iFix & 0x08) == 0x08) { iWordFlg++; }
                                                        if ((iFix & 0x04) == 0x04) { iWordFlg++; }
                                                        if ((iFix & 0x02) == 0x02) { iWordFlg++; }
                                                        if ((iFix & 0x01) == 0x01) { iWordFlg++; }
                                                    }
                                                    // ﾌｫｰﾏｯﾄIDﾌﾗｸﾞﾁｪｯｸ
                                                    iPrmFlgWord = 0;
                                                    // iPrmFlgWord counts slots 1 to 6 of the current
                                                    // program whose format ID is none of the special
                                                    // kinds and is not empty or "0", that is the plain
                                                    // value slots after slot 0.
                                                    for (iTmp = 1; iTmp <= 6; iTmp++)
                                                    {
                                                        if ((pProgInfo.FormatID.FmtID[iTmp] != "M")
                                                            && (pProgInfo.FormatID.FmtID[iTmp] != "P")
                                                            && (pProgInfo.FormatID.FmtID[iTmp] != "L")
                                                            && (pProgInfo.FormatID.FmtID[iTmp] != "R")
                                                            && (pProgInfo.FormatID.FmtID[iTmp] != "H")
                                                            && (pProgInfo.FormatID.FmtID[iTmp] != "I")
                                                            && (pProgInfo.FormatID.FmtID[iTmp] != "i")
                                                            && (pProgInfo.FormatID.FmtID[iTmp] != "")
                                                            && (pProgInfo.FormatID.FmtID[iTmp] != "0")
                                                            )
                                                        {
                                                            // ﾌｫｰﾏｯﾄIDｶｳﾝﾀ
                                                            ++iPrmFlgWord;
                                                        }
                                                    }
                                                    // couterｶｳﾝﾄｱｯﾌﾟ
                                                    ++iFlgWord;
                                                    // The flag index here is iWordFlg - iPrmFlgWord +
                                                    // iFlgWord + 1, e.g. 10 set mask bits, 3 plain slots
                                                    // and the first such field give 10 - 3 + 1 + 1 = 9.
                                                    // True means the field is shown as a number, false
                                                    // means it is resolved to a variable name.
                                                    if (getMaskToPrmFlag(iOffset, iWordFlg - iPrmFlgWord + iFlgWord + 1, pProgInfo.CodeSize, pProgInfo.ValMask))
                                                    {
                                                        // The number is decoded with program j's unsigned
                                                        // flag for this slot and formatted by getDispValue
                                                        // according to program j's format ID.
                                                        nTmpResult = getMaskToValueGroupNo(iOffset, pProgInfo.CodeSize,
                                                                               pProgInfo.mask.mask[y],
                                                                               programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y],
                                                                               pProgInfo.GroupMask.MaskCode[y],
                                                                               programmingTbl.ProgramTbl[j - 1].FormatID.unsignedFlg[y],
                                                                               out nGroupNo);
                                                        gridView[y + 2, iLineNo].Value = getDispValue(programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y], nTmpResult);
                                                    }
                                                    else
                                                    {
                                                        // Otherwise the same field is resolved to a variable
                                                        // name, and failure ends the line with error type 5.
                                                        bCcheck = getMaskToVariableGroupNo(iOffset, pProgInfo.CodeSize,
                                                                     pProgInfo.mask.mask[y],
                                                                     programmingTbl.ProgramTbl[j - 1].FormatID.FmtID[y],
                                                                     pProgInfo.GroupMask.MaskCode[y],
                                                                     out sVariable);

                                                        if (!bCcheck)
                                                        {
                                                            iErrType = 5;
                                                            return false;
                                                        }
                                                        gridView[y + 2, iLineNo].Value = sVariable;
                                                    }
                                                }
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                        // After a P slot the outer loop moves on whether or not n was in range.
                        continue;
                    }
                    // jump行 label
                    if (sFmtID == "L")
                    {
                        // L slot: a jump to a label; a failing lookup returns with the error type
                        // set by getOffsetToLabelName.
                        int iJumpOffSet = (int)getMaskToValueGroupNo(iOffset, iPrgSize,
                                        pProgInfo.mask.mask[i],
                                        pProgInfo.FormatID.FmtID[i],
                                        pProgInfo.GroupMask.MaskCode[i],
                                        false, out nGroupNo);
                        if (getOffsetToLabelName(iJumpOffSet, out sLabelName, out iErrType))
                        {
                            gridView[i + 2, iLineNo].Value = sLabelName;

                        }
                        else
                        {
                            return false;
                        }
                        continue;
                    }
                    // call行
                    if (sFmtID == "R")
                    {
                        // R slot: a subroutine call, shown as "SUB" plus the offset decoded
                        // through the slot mask.
                        int iJumpOffSet = (int)getMaskToValueGroupNo(iOffset, iPrgSize,
                                        pProgInfo.mask.mask[i],
                                        pProgInfo.FormatID.FmtID[i],
                                        pProgInfo.GroupMask.MaskCode[i],
                                        false, out nGroupNo);
                        gridView[i + 2, iLineNo].Value = "SUB" + iJumpOffSet;
                        // Except for the sub instruction itself, the target is read again through
                        // the address mask with getMaskToValue and must pass chkOffsetToSub, whose
                        // error type is returned on failure.
                        if (pProgInfo.PrgName != "sub")
                        {
                            iJumpOffSet = (int)getMaskToValue(iOffset, iPrgSize,
                                                   pProgInfo.AddressMask[0],
                                                   pProgInfo.FormatID.FmtID[i],
                                                   false);
                            if (!chkOffsetToSub(iJumpOffSet, out iErrType))
                            {
                                return false;
                            }
                        }
                        continue;
                    }
                    // リスト行
                    if (sFmtID == "H")
                    {
                        // H slot: a list name; unlike the sub-line case this reads runListNames,
                        // with the same last-H-entry-wins lookup and error type 9 for an empty
                        // result.
                        int iJumpOffSet = (int)getMaskToValueGroupNo(iOffset, iPrgSize,
                                        pProgInfo.mask.mask[i],
                                        pProgInfo.FormatID.FmtID[i],
                                        pProgInfo.GroupMask.MaskCode[i],
                                        false, out nGroupNo);
                        sResultCode = "";
                        for (int y = 0; y < programmingTbl.FormatTbl.Count; y++)
                        {
                            if (programmingTbl.FormatTbl[y].FmtID == "H")
                            {
                                if (0 <= iJumpOffSet &&
                                     iJumpOffSet < ListTbl[y].runListNames.Count)
                                {
                                    sResultCode = ListTbl[y].runListNames[iJumpOffSet];
                                }
                                else
                                {
                                    sResultCode = "";
                                }
                            }
                        }
                        if (!string.IsNullOrEmpty(sResultCode))
                        {
                            gridView[i + 2, iLineNo].Value = sResultCode;
                        }
                        else
                        {
                            iErrType = 9;
                            return false;
                        }
                        continue;

                    }
                    // 変数
                    if (sFmtID == "I" || sFmtID == "i")
                    {
                        nTmpResult = getMaskToValueGroupNo(iOffset, iPrgSize,
                                       pProgInfo.mask.mask[i],
                                       pProgInfo.FormatID.FmtID[i],
                                       pProgInfo.GroupMask.MaskCode[i], false, out nGroupNo);
                        tmpbytes = BitConverter.GetBytes(nTmpResult);
                        iErrType = ByteCodeToParamID(tmpbytes, out sResultCode);
                        if (iErrType == 0)
                        {
                            gridView[i + 2, iLineNo].Value = sResultCode;
                        }
                        else if (iErrType == 5)
                        {
                            // Error type 5 stops the line; a result of 0 leaves iErrType at 0 and
                            // decoding continues.
                            return false;
                        }
                        continue;
                    }

                    //  可変処理
                    if (i == 0)
                    {
                        // Slot 0 holding a plain field is the assigned variable, shown with "="
                        // appended.
                        bCcheck = getMaskToVariableGroupNo(iOffset, pProgInfo.CodeSize, pProgInfo.mask.mask[i],
                                                    pProgInfo.FormatID.FmtID[i],
                                                    pProgInfo.GroupMask.MaskCode[i], out sVariable);
                        if (!bCcheck)
                        {
                            iErrType = 5;
                            return false;
                        }
                        gridView[i + 2, iLineNo].Value = sVariable + "=";
                    }
                    else
                    {
                        // 符号チェック
                        int iWordFlg = 0;
                        // A ValMask of "0" leaves iWordFlg at 0 instead of reading hex pairs from
                        // it.
                        if (pProgInfo.ValMask != "0")
                        {
                            for (iTmp = 1; iTmp <= pProgInfo.CodeSize; iTmp++)
                            {
                                int iFix = strToInt("&H" + Mid(pProgInfo.ValMask, iTmp * 2 + 1, 2));
                                if ((iFix & 0x80) == 0x80) { iWordFlg++; }
                                if ((iFix & 0x40) == 0x40) { iWordFlg++; }
                                if ((iFix & 0x20) == 0x20) { iWordFlg++; }
                                if ((iFix & 0x10) == 0x10) { iWordFlg++; }
                                if ((iFix & 0x08) == 0x08) { iWordFlg++; }
                                if ((iFix & 0x04) == 0x04) { iWordFlg++; }
                                if ((iFix & 0x02) == 0x02) { iWordFlg++; }
                                if ((iFix & 0x01) == 0x01) { iWordFlg++; }
                            }
                        }
                        // ﾌｫｰﾏｯﾄIDﾌﾗｸﾞﾁｪｯｸ
                        iPrmFlgWord = 0;
                        // Here slots 1 to 5 are counted, one fewer than the matching count in the
                        // sub-line case.
                        for (iTmp = 1; iTmp < 6; iTmp++)
                        {
                            if ((pProgInfo.FormatID.FmtID[iTmp] != "M")
                                    && (pProgInfo.FormatID.FmtID[iTmp] != "P")
                                    && (pProgInfo.FormatID.FmtID[iTmp] != "L")
                                    && (pProgInfo.FormatID.FmtID[iTmp] != "R")
                                    && (pProgInfo.FormatID.FmtID[iTmp] != "H")
                                    && (pProgInfo.FormatID.FmtID[iTmp] != "I")
                                    && (pProgInfo.FormatID.FmtID[iTmp] != "i")
                                    && (pProgInfo.FormatID.FmtID[iTmp] != "")
                                    && (pProgInfo.FormatID.FmtID[iTmp] != "0")
                                )
                            {
                                // ﾌｫｰﾏｯﾄIDｶｳﾝﾀ
                                ++iPrmFlgWord;
                            }
                        }
                        // couterｶｳﾝﾄｱｯﾌﾟ
                        ++iFlgWord;
                        // This index has no + 1, unlike the sub-line case; e.g. 4 set mask bits, 1
                        // plain slot and the first field give 4 - 1 + 1 = 4.
                        if (getMaskToPrmFlag(iOffset, iWordFlg - iPrmFlgWord + iFlgWord, pProgInfo.CodeSize, pProgInfo.ValMask))
                        {
                            // A numeric field is decoded with this slot's unsigned flag and
                            // formatted by getDispValue.
                            nTmpResult = getMaskToValueGroupNo(iOffset, pProgInfo.CodeSize,
                                                  pProgInfo.mask.mask[i],
                                                  pProgInfo.FormatID.FmtID[i],
                                                  pProgInfo.GroupMask.MaskCode[i],
                                                  pProgInfo.FormatID.unsignedFlg[i],
                                                  out nGroupNo);
                            gridView[i + 2, iLineNo].Value = getDispValue(pProgInfo.FormatID.FmtID[i], nTmpResult);
                        }
                        else
                        {
                            bCcheck = getMaskToVariableGroupNo(iOffset, pProgInfo.CodeSize,
                                                pProgInfo.mask.mask[i],
                                                pProgInfo.FormatID.FmtID[i],
                                                pProgInfo.GroupMask.MaskCode[i], out sVariable);

                            if (!bCcheck)
                            {
                                iErrType = 5;
                                return false;
                            }
                            gridView[i + 2, iLineNo].Value = sVariable;
                        }
                    }
                }
                // Ifs記述ﾁｪｯｸ
                if (pProgInfo.PrgName == "ifs")
                {
                    // After all slots an ifs instruction may need a second row; the jump data is
                    // read through the address mask with no format ID, and zero means nothing is
                    // added.
                    long lJumpData = getMaskToValue(iOffset, pProgInfo.CodeSize, pProgInfo.AddressMask[0], "", false);
                    if (0L != lJumpData)
                    {
                        // If the program ID that getCodeToPrgID finds for the jump data differs
                        // from AddressPrg[1], the program whose PrgID text equals AddressPrg[0] is
                        // written in column 2 of the next row; int.Parse throws if AddressPrg[1]
                        // is not an integer.
                        if (int.Parse(pProgInfo.AddressPrg[1]) != getCodeToPrgID((int)lJumpData))
                        {
                            for (int i = 0; i < programmingTbl.ProgramTbl.Count; i++)
                            {
                                if (programmingTbl.ProgramTbl[i].PrgID.ToString() == pProgInfo.AddressPrg[0])
                                {
                                    // Moving iLineNo here is what makes iOutLineNo one more than
                                    // the input; only the first matching program is written.
                                    iLineNo++;
                                    gridView[2, iLineNo].Value = programmingTbl.ProgramTbl[i].PrgName;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                iErrType = 1;
                return false;
            }
            iOutLineNo = iLineNo;
            return true;
        }

        /* private functions  -------------------------- */
        private int ByteCodeToParamID(byte[] nbytes, out string sParamID)
        {
            // Builds five bytes from the first four of nbytes and decodes them with EncodingInv:
            // bytes 3 and 2 are copied as they are, byte 1 becomes "-" when zero or else its
            // decimal digit, and byte 0 becomes two decimal digits. For example bytes 0 and 1
            // equal to 7 and 0 give "-07" as the last three characters, and 42 and 3 give "342".
            // Returns 0 on success and 5 on failure, with sParamID left empty on failure.
            sParamID = "";
            int iErrType = 0;
            byte[] sTmp = new byte[5];
            sTmp[0] = nbytes[3];
            sTmp[1] = nbytes[2];
            if (nbytes[1] == 0)
            {
                sTmp[2] = (byte)char.Parse("-");
            }
            else
            {
                // char.Parse takes a single character, so this expects nbytes[1] from 1 to 9;
                // two-digit text makes char.Parse throw FormatException.
                sTmp[2] = (byte)char.Parse(nbytes[1].ToString());
            }
            string tmpbyte = nbytes[0].ToString();
            // A single digit is padded with a leading "0", e.g. 5 gives "05"; values 100 to 255
            // have three digits and give error type 5.
            if (tmpbyte.Length == 1)
            {
                sTmp[3] = (byte)char.Parse("0");
                sTmp[4] = (byte)char.Parse(Mid(tmpbyte, 1, 1));
            }
            else if (tmpbyte.Length == 2)
            {
                sTmp[3] = (byte)char.Parse(Mid(tmpbyte, 1, 1));
                sTmp[4] = (byte)char.Parse(Mid(tmpbyte, 2, 1));
            }
            else
            {
                iErrType = 5;
            }
            if (iErrType == 0)
            {
                // EncodingInv decides how the five bytes map to characters, and an empty decoded
                // string counts as failure.
                Encoding ecd = EncodingInv;
                sParamID = ecd.GetString(sTmp);
                if (string.IsNullOrEmpty(sParamID))
                {
                    iErrType = 5;
                }
            }
            return iErrType;
        }

        /*
        * <summary>
        * OFFSET - グループNo - CODE領域値　DISP_VALUE <ＩＤ変数テーブル>
        * </summary>
        */
        private long getMaskToValueGroupNo(int iOffset, int iCodeSize,
                                           string sMask, string sFmtID,
                                           string sGroupMask, bool bIsMinus, out short nGroupNo)
        {
            // The returned value comes from getMaskToValue alone; the group mask only feeds
            // nGroupNo, which stays 0 unless LenB(sGroupMask) equals 2 + 2 × iCodeSize, e.g. 6 for
            // a two-byte code.
            nGroupNo = 0;
            long l = getMaskToValue(iOffset, iCodeSize, sMask, sFmtID, bIsMinus);

            // Bit masks from the most to the least significant bit, so group bits are collected in
            // that order within each byte.
            byte[] sbyteFigure = new byte[8] {
                0x80, 0x40, 0x20, 0x10, 0x08, 0x04,0x02,0x01
            };
            int iGroupCheck = (iCodeSize * 2) + 2;
            int iSetFlgCounter = 0;
            if (iGroupCheck == LenB(sGroupMask))
            {
                for (int i = 0; i < iCodeSize; i++)   /* コード領域展開開始 */
                {
                    // Each code byte's group mask is the pair at MidB position i * 2 + 3, skipping
                    // the first two characters, parsed with a "&H0" prefix.
                    string sGroupMaskWord = "&H0" + MidB(sGroupMask, i * 2 + 3, 2);
                    byte gfig = strToByte(sGroupMaskWord);
                    for (int j = 0; j < 8; j++)
                    {
                        // Every set mask bit shifts nGroupNo left by one and adds the matching
                        // data bit of checkCDatas[0].dt at iOffset + i; e.g. mask byte 0x0C and
                        // data byte 0x08 give 1 after bit 0x08 and 2 after bit 0x04, so the group
                        // number is 2.
                        if ((gfig & sbyteFigure[j]) == sbyteFigure[j])
                        {
                            iSetFlgCounter++;
                            nGroupNo *= 2;
                            if ((checkCDatas[0].dt[iOffset + i] & sbyteFigure[j]) == sbyteFigure[j])
                            {
                                // With bIsMinus the first mask bit counted is taken as a sign bit:
                                // it still shifts the group number but never adds 1.
                                if (!bIsMinus || iSetFlgCounter != 1)
                                {
                                    ++nGroupNo;
                                }
                            }
                        }
                    }
                    // Once a byte leaves nGroupNo nonzero the later bytes are not read; a zero
                    // result lets the next byte's mask bits continue the same count.
                    if (nGroupNo != 0)
                    {
                        break;
                    }
                }
            }
            return l;
        }

        /// <summary>
        /// Resolves a decoded field to a variable's display name: getMaskToValueGroupNo gives the
        /// value and group number, and the format entry for sFmtID gives type, read/write and
        /// second-type filters. The first VariableTbl entry that passes the filters, has the same
        /// group number and whose Code minus baseCode equals the value supplies sVariable. Returns
        /// false with sVariable empty when no entry matches.
        /// </summary>
        public bool getMaskToVariableGroupNo(int iOffset, int iCodeSize, string sMask,
                                            string sFmtID, string sGroupMask,
                                            out string sVariable)
        {
            sVariable = "";
            short nGroupNo;
            double l = getMaskToValueGroupNo(iOffset, iCodeSize, sMask, sFmtID, sGroupMask, false, out nGroupNo);
            /* 登録フォーマットＩＤの属性取得 */
            int iType = 0, iRW = 0, iType2 = 0;
            for (int i = 0; i < programmingTbl.FormatTbl.Count; i++)
            {
                // Only the first format entry with this ID is used; if none matches, all three
                // filters stay 0 and accept every variable.
                if (sFmtID == programmingTbl.FormatTbl[i].FmtID)
                {
                    // With an empty mask the format name itself becomes the text and no variable
                    // is searched.
                    if (sMask == "")
                    {
                        sVariable = programmingTbl.FormatTbl[i].FmtName;
                        return true;
                    }
                    else
                    {
                        iType = (int)programmingTbl.FormatTbl[i].mskType;
                        iRW = (int)programmingTbl.FormatTbl[i].mskRW;
                        iType2 = (int)programmingTbl.FormatTbl[i].mskType2;
                    }
                    break;
                }
            }
            /* 変数分類属性とビットAND演算して、ゼロ以外の変数検索を行う */
            for (int i = 0; i < programmingTbl.VariableTbl.Count; i++)
            {
                // A filter of 0 accepts any variable; otherwise the attribute must share at least
                // one bit with it, e.g. filter 0x06 accepts Type 0x02 but not 0x01.
                if (((iType == 0) || ((programmingTbl.VariableTbl[i].Type & iType) != 0)) && ((iRW == 0) || ((programmingTbl.VariableTbl[i].rw & iRW) != 0)) &&
                     ((iType2 == 0) || ((programmingTbl.VariableTbl[i].Type2 & iType2) != 0)))
                {
                    if (programmingTbl.VariableTbl[i].nGroupNo == nGroupNo)
                    {
                        // Variables match by their distance from baseCode, e.g. Code 0x105 with
                        // baseCode 0x100 matches a value of 5; a mask of "0" skips this test, so
                        // the first variable with the right group and attributes is taken.
                        if (programmingTbl.VariableTbl[i].Code - programmingTbl.VariableTbl[i].baseCode == l ||
                            sMask == "0")
                        {
                            sVariable = programmingTbl.VariableTbl[i].Disp;
                            return true;
                        }
                    }
                }
            }

            // The callers in this file turn false into error type 5.
            return false;
        }

    }
}
