/*
 * Turns one edited program line into machine-code bytes, and supplies the line matching and
 * byte-offset arithmetic that this encoding needs. getBaseCode copies a table entry's base code
 * into the shared oCode buffer. It then writes each grid argument into that buffer through
 * setCode, which spreads a value's bits over the positions a hex mask selects and reports whether
 * the value fit; getBitData reads single bits for it. getLineToPrgID decides which ProgramTbl
 * entry a grid line matches, checking its cells through FormatCheck, and getCodeSize and
 * getPrgIDToOffset use it to size lines and to sum byte distances to a jump target. Failures come
 * back as false or -1, and the failing grid column is left in the shared errorPoint field.
 */
namespace Draviria.MotorProgrammingCommon
{
    using System;
    using System.Windows.Forms;
    using Microsoft.VisualBasic;

    public partial class ProgrammingCommon
    {
        /// <summary>
        /// Encodes grid line chkLine as the ProgramTbl entry PrgID and returns true once that entry
        /// is found and every argument fits. osize receives the entry's CodeSize, and the bytes are
        /// left in oCode[0..osize-1]. If no entry has PrgID, the result is false and osize is 0.
        /// subNo selects the subroutine whose labels are searched, and endLine bounds the forward
        /// scan for address targets.
        /// </summary>
        private bool getBaseCode(short PrgID, short chkLine, short endLine, out short osize, short subNo)
        {
            bool flag = false;
            flag = false;
            string addressLabel;
            int val1 = 0;
            osize = 0;
            short index = 0;
            int num = 0;
            long argValue = 0L;
            short levelLine = 0;
            short linePrgId;
            short lineAgainstPrgId;
            byte lineAgainstType;
            bool lineContinueFlg;
            // bArgVal holds either the label nest mask or the four character bytes of an I/i
            // argument, and msk holds the mask of the field being written. Each is filled again
            // before it is used.
            var bArgVal = new byte[64 + 1];
            var msk = new byte[64 + 1];
            // The first entry whose PrgID matches is encoded, and the method returns from inside
            // this loop, so later entries with the same PrgID are never used.
            while (index < (short)programmingTbl.ProgramTbl.Count)
            {
                if (programmingTbl.ProgramTbl[index].PrgID != PrgID)
                {
                    index = (short)(index + 1);
                    continue;
                }

                // osize also bounds every mask read below, so each mask walks the same number of
                // byte pairs as the base code.
                osize = programmingTbl.ProgramTbl[index].CodeSize;
                short codeByte = 0;
                while (codeByte < osize)
                {
                    // Hex strings carry two leading characters before the byte pairs, so byte k
                    // starts at 1-based position 3 + 2k; for k = 1 the pair at positions 5 and 6
                    // is read. The pair is given an "&H0" prefix before strToByte converts it.
                    string hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].baseCode, 3 + codeByte * 2, 2);
                    oCode[codeByte] = this.strToByte(hexByte);
                    codeByte = (short)(codeByte + 1);
                }
                // fmtIds and unsignedFlags hold this line's format ID and sign setting for the
                // seven argument columns 0 to 6; index 7 is never filled.
                var fmtIds = new string[8];
                var unsignedFlags = new bool[8];
                short refPrgId = 0;
                val1 = 0;
                while (val1 <= 6)
                {
                    fmtIds[val1] = programmingTbl.ProgramTbl[index].FormatID.FmtID[val1];
                    unsignedFlags[val1] = programmingTbl.ProgramTbl[index].FormatID.unsignedFlg[val1];
                    // A "P" column names a parent entry: the Disp text after its first character
                    // is parsed as that entry's PrgID. If several columns are "P", the last one
                    // wins, and short.Parse throws if the rest is not a number.
                    if (programmingTbl.ProgramTbl[index].FormatID.FmtID[val1] == "P")
                    {
                        refPrgId = short.Parse(Strings.Right(programmingTbl.ProgramTbl[index].Disp[0].Disp[val1], Strings.Len(programmingTbl.ProgramTbl[index].Disp[0].Disp[val1]) - 1));
                    }
                    val1 = (short)(val1 + 1);
                }
                // Columns the parent defines (non-empty and not "0") replace this entry's own
                // format and sign flag, except the "P" columns themselves. When no column is "P",
                // refPrgId stays 0, and any entry whose PrgID is 0 is treated as the parent.
                short parentIndex = 0;
                while (parentIndex < (short)programmingTbl.ProgramTbl.Count)
                {
                    if (programmingTbl.ProgramTbl[parentIndex].PrgID == refPrgId)
                    {
                        short parentColumn = 0;
                        while (parentColumn <= 6)
                        {
                            if (programmingTbl.ProgramTbl[parentIndex].FormatID.FmtID[parentColumn] != "" && programmingTbl.ProgramTbl[parentIndex].FormatID.FmtID[parentColumn] != "0" && fmtIds[parentColumn] != "P")
                            {
                                fmtIds[parentColumn] = programmingTbl.ProgramTbl[parentIndex].FormatID.FmtID[parentColumn];
                                unsignedFlags[parentColumn] = programmingTbl.ProgramTbl[parentIndex].FormatID.unsignedFlg[parentColumn];
                            }
                            parentColumn = (short)(parentColumn + 1);
                        }
                    }
                    parentIndex = (short)(parentIndex + 1);
                }

                // tempVal collects one bit per numeric argument column, shifting left each time in
                // column order: 1 when getVariable reported kind 2, 0 for kind 1. For example,
                // kind 2 in column 1 followed by kind 1 in column 4 gives (0*2+1)*2+0 = 2.
                var tempVal = 0;
                short column = 0;
                while (column <= 6)
                {
                    var addrFlg = this.Argument_Check(index, column);
                    if (addrFlg)
                    {
                        short maskByte = 0;
                        while (maskByte < osize)
                        {
                            string hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].mask.mask[column], 3 + maskByte * 2, 2);
                            msk[maskByte] = this.strToByte(hexByte);
                            maskByte = (short)(maskByte + 1);
                        }
                        int scale = 1;
                        short fmtIndex = 0;
                        // The last matching format entry supplies the scale. A missing entry, or a
                        // scale below 1, leaves 1, which is what getVariable then receives.
                        while ((int)fmtIndex < programmingTbl.FormatTbl.Count)
                        {
                            if (programmingTbl.FormatTbl[fmtIndex].FmtID == fmtIds[column])
                            {
                                scale = programmingTbl.FormatTbl[fmtIndex].dataScale;
                            }
                            fmtIndex = (short)(fmtIndex + 1);
                        }

                        if (scale < 1)
                        {
                            scale = 1;
                        }

                        var argKind = this.getVariable(chkLine, column, out argValue, scale);
                        // Kind 1 is always encoded unsigned, so a negative value makes setCode
                        // fail. Kind 2 is allowed only where the column's valflg is set, and a "K"
                        // column rejects 0. Any other kind fails the line.
                        if (argKind == 1)
                        {
                            num = 0;
                            // Kind 1 adds a 0 bit to tempVal.
                            var written = this.setCode(osize, oCode, argValue, msk, false);
                            if (!written)
                            {
                                // errorPoint is set to the grid column of the argument, because
                                // argument column c is shown in grid column c + 2.
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                        }
                        else
                        {
                            if (argKind != 2)
                            {
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                            // valflg on the column's mask decides whether a kind 2 argument may
                            // appear in this column at all.
                            if (!programmingTbl.ProgramTbl[index].mask.valflg[column])
                            {
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                            num = 1;
                            if (fmtIds[column] == "K" && argValue == 0)
                            {
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                            // The column's unsignedFlg is passed as setCode's signMode, so a true
                            // flag selects the signed encoding and its narrower range.
                            var written = this.setCode(osize, oCode, argValue, msk, unsignedFlags[column]);
                            if (!written)
                            {
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                        }
                        // Only columns that Argument_Check accepts shift tempVal, so its bit count
                        // equals the number of such columns.
                        tempVal *= 2;
                        tempVal += num;
                    }
                    else if (fmtIds[column] == "R")
                    {
                        short maskByte = 0;
                        while (maskByte < osize)
                        {
                            string hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].mask.mask[column], 3 + maskByte * 2, 2);
                            msk[maskByte] = this.strToByte(hexByte);
                            maskByte = (short)(maskByte + 1);
                        }
                        // The subroutine name is looked up from index 1, so subTbl[0] is never
                        // matched; the last matching name wins, and its table index is encoded. An
                        // unknown name leaves the field as it is in the base code and is not an
                        // error.
                        string subName = this.getGridViewToString((short)(2 + (short)column), chkLine);
                        var foundSub = -1;
                        short subIndex = 1;
                        while ((int)subIndex < subTbl.Count)
                        {
                            if (subName == subTbl[subIndex].SubName)
                            {
                                foundSub = subIndex;
                            }
                            subIndex = (short)(subIndex + 1);
                        }
                        if (foundSub > 0)
                        {
                            var written = this.setCode(osize, oCode, (long)foundSub, msk, false);
                            if (!written)
                            {
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                        }
                    }
                    else if (fmtIds[column] == "L")
                    {
                        short maskByte = 0;
                        while (maskByte < osize)
                        {
                            string hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].mask.mask[column], 3 + maskByte * 2, 2);
                            msk[maskByte] = this.strToByte(hexByte);
                            maskByte = (short)(maskByte + 1);
                        }
                        // LabelNestMask selects a second field, which receives the nesting
                        // difference between this line and the label.
                        short nestMaskByte = 0;
                        while (nestMaskByte < osize)
                        {
                            var hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].LabelNestMask, 3 + nestMaskByte * 2, 2);
                            bArgVal[nestMaskByte] = this.strToByte(hexByte);
                            nestMaskByte = (short)(nestMaskByte + 1);
                        }
                        // The label name is the text of this column's grid cell.
                        var labelName = this.getGridViewToString((short)(2 + (short)column), (short)chkLine);
                        var labelNo = -1;
                        short labelLevel = 0;
                        num = 0;
                        short labelIndex = 0;
                        // Only labels of subroutine subNo are searched, and a later duplicate name
                        // overrides an earlier one. labelNo is the label's index + 1, so 0 or less
                        // means not found, and the column is then left unencoded without error.
                        while (labelIndex < (short)subTbl[subNo].lbls.Count)
                        {
                            if (labelName == subTbl[subNo].lbls[labelIndex].LblName)
                            {
                                num = subTbl[subNo].lbls[labelIndex].LblPnt;
                                labelLevel = PrgEditTask[0].PrgEditTbl[(int)subTbl[subNo].lbls[labelIndex].LblLine].PrgChkNestInfo;
                                labelNo = labelIndex + 1;
                            }
                            labelIndex = (short)(labelIndex + 1);
                        }
                        if (labelNo > 0)
                        {
                            // A label whose PrgChkNestInfo is deeper than this line's fails the
                            // column.
                            if (PrgEditTask[0].PrgEditTbl[chkLine].PrgChkNestInfo < labelLevel)
                            {
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                            // Same level: step is +1 or -1, so the scan walks from this line
                            // toward the label line, both ends included. Multiplying both sides by
                            // step lets one comparison serve both directions.
                            if (PrgEditTask[0].PrgEditTbl[chkLine].PrgChkNestInfo == labelLevel)
                            {
                                int step;
                                // A label at or below this line in the grid gives step 1, and a
                                // label above it gives step -1.
                                if ((int)chkLine <= subTbl[subNo].lbls[labelNo - 1].LblLine)
                                {
                                    step = 1;
                                }
                                else
                                {
                                    step = -1;
                                }
                                short line = chkLine;
                                while ((int)line * step <= subTbl[subNo].lbls[labelNo - 1].LblLine * step)
                                {
                                    // First pass: any line between here and the label, both ends
                                    // included, that is shallower than this line fails the column.
                                    if (PrgEditTask[0].PrgEditTbl[line].PrgChkNestInfo < PrgEditTask[0].PrgEditTbl[chkLine].PrgChkNestInfo)
                                    {
                                        errorPoint = (short)(column + 2);
                                        return false;
                                    }
                                    line = (short)(line + step);
                                }
                                // The second pass starts again at this line, because the first
                                // pass has moved line past the label.
                                line = chkLine;
                                while ((int)line * step <= subTbl[subNo].lbls[labelNo - 1].LblLine * step)
                                {
                                    // Second pass: a matched program line at this line's level
                                    // fails the column when its AgainstPrg is anything but 0, 1 or
                                    // 3 and its AgainstType is not 1.
                                    if (PrgEditTask[0].PrgEditTbl[line].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[chkLine].PrgChkNestInfo
                                        && this.getLineToPrgID(line, out linePrgId, out lineAgainstPrgId, out lineAgainstType, 1, subNo, out lineContinueFlg, true) == 1
                                        && lineAgainstPrgId != 0 && lineAgainstPrgId != 1 && lineAgainstPrgId != 3 && lineAgainstType != 1)
                                    {
                                        errorPoint = (short)(column + 2);
                                        return false;
                                    }
                                    line = (short)(line + step);
                                }
                            }
                            else
                            {
                                // The label is shallower than this line. The scan first finds the
                                // nearest line toward the label that is already at the label's
                                // level (levelLine), then applies the same two checks from there.
                                int step;
                                if ((int)chkLine <= subTbl[subNo].lbls[labelNo - 1].LblLine)
                                {
                                    step = 1;
                                }
                                else
                                {
                                    step = -1;
                                }
                                var line = (int)chkLine;
                                while (line * (int)step <= subTbl[subNo].lbls[labelNo - 1].LblLine * (int)step)
                                {
                                    // If no line at the label's level is found, levelLine keeps its
                                    // earlier value, which starts at 0.
                                    if (PrgEditTask[0].PrgEditTbl[line].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[(int)subTbl[subNo].lbls[(int)((short)(labelNo - 1))].LblLine].PrgChkNestInfo)
                                    {
                                        levelLine = (short)line;
                                        break;
                                    }
                                    line = (int)((short)(line + (int)step));
                                }
                                line = (int)levelLine;
                                // From levelLine on, both checks compare against levelLine's
                                // depth, which equals the label's. With this line at depth 2, the
                                // label at depth 1, and the first depth-1 line two lines further
                                // on, the checks cover that line through the label.
                                while (line * (int)step <= subTbl[subNo].lbls[labelNo - 1].LblLine * (int)step)
                                {
                                    if (PrgEditTask[0].PrgEditTbl[line].PrgChkNestInfo < PrgEditTask[0].PrgEditTbl[levelLine].PrgChkNestInfo)
                                    {
                                        errorPoint = (short)(column + 2);
                                        return false;
                                    }
                                    line = (short)(line + (int)step);
                                }
                                line = (int)levelLine;
                                while (line * (int)step <= subTbl[subNo].lbls[labelNo - 1].LblLine * (int)step)
                                {
                                    if (PrgEditTask[0].PrgEditTbl[line].PrgChkNestInfo == PrgEditTask[0].PrgEditTbl[levelLine].PrgChkNestInfo
                                        && this.getLineToPrgID((short)line, out linePrgId, out lineAgainstPrgId, out lineAgainstType, 1, subNo, out lineContinueFlg, true) == 1
                                        && lineAgainstPrgId != 0 && lineAgainstPrgId != 1 && lineAgainstPrgId != 3 && lineAgainstType != 1)
                                    {
                                        errorPoint = (short)(column + 2);
                                        return false;
                                    }
                                    line = (short)(line + (int)step);
                                }
                            }
                            // The label's LblPnt goes into the column mask, and this line's
                            // PrgNestInfo minus labelLevel goes into the nest mask. Both writes
                            // are unsigned, so a negative difference fails the column.
                            var written = this.setCode(osize, oCode, (long)num, msk, false);
                            if (!written)
                            {
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                            var nestWritten = this.setCode(osize, oCode, (long)(PrgEditTask[0].PrgEditTbl[chkLine].PrgNestInfo - labelLevel), bArgVal, false);
                            if (!nestWritten)
                            {
                                errorPoint = (short)(column + 2);
                                return false;
                            }
                        }
                    }
                    else if (fmtIds[column] == "I" | fmtIds[column] == "i")
                    {
                        short maskByte = 0;
                        while (maskByte < osize)
                        {
                            string hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].mask.mask[column], 3 + maskByte * 2, 2);
                            msk[maskByte] = this.strToByte(hexByte);
                            maskByte = (short)(maskByte + 1);
                        }
                        var cellText = this.getGridViewToString((short)(2 + (short)column), (short)chkLine);
                        // The text is padded with spaces and cut to exactly four characters, and
                        // each char is cast to a byte, keeping only its low 8 bits. Character k
                        // goes to bArgVal[3 - k], so on a little-endian machine ToInt32 puts the
                        // first character in the top byte: "AB" becomes bytes 20 20 42 41 and the
                        // value 0x41422020.
                        var paddedText = Strings.Left(cellText + "    ", 4);
                        short charNo = 0;
                        while (charNo <= 3)
                        {
                            bArgVal[3 - charNo] = (byte)char.Parse(paddedText.Substring((int)charNo, 1));
                            charNo = (short)(charNo + 1);
                        }
                        int chars = BitConverter.ToInt32(bArgVal, 0);
                        var written = this.setCode(osize, oCode, (long)chars, msk, false);
                        if (!written)
                        {
                            errorPoint = (short)(column + 2);
                            return false;
                        }
                    }
                    else if (fmtIds[column] == "H")
                    {
                        short maskByte = 0;
                        while (maskByte < osize)
                        {
                            var hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].mask.mask[column], 3 + maskByte * 2, 2);
                            msk[maskByte] = this.strToByte(hexByte);
                            maskByte = (short)(maskByte + 1);
                        }
                        var listName = this.getGridViewToString((short)(2 + (short)column), (short)chkLine);
                        short fmtIndex = 0;
                        num = 0;
                        // Only format entries with ID "H" are searched, each through the ListTbl
                        // entry at the same index. The first name found is encoded as its position
                        // in runListNames. A name found nowhere writes nothing and raises no
                        // error.
                        while ((int)fmtIndex < programmingTbl.FormatTbl.Count)
                        {
                            if ("H" == programmingTbl.FormatTbl[fmtIndex].FmtID)
                            {
                                var listFound = false;
                                short listIndex = 0;
                                while (listIndex < this.ListTbl[fmtIndex].runListNames.Count)
                                {
                                    if (this.ListTbl[fmtIndex].runListNames[listIndex] == listName)
                                    {
                                        num = listIndex;
                                        listFound = this.setCode(osize, oCode, (long)num, msk, false);
                                        if (!listFound)
                                        {
                                            errorPoint = (short)(column + 2);
                                            return false;
                                        }
                                        break;
                                    }
                                    listIndex = (short)(listIndex + 1);
                                }
                                if (listFound)
                                {
                                    break;
                                }
                            }
                            fmtIndex = (short)(fmtIndex + 1);
                        }
                    }

                    column = (short)(column + 1);
                }
                // ValMask is used only when it holds the two leading characters plus two per code
                // byte, for example 10 characters when osize is 4. Without such a mask, any kind 2
                // column makes the line fail. These failures, and the address failures below,
                // leave errorPoint unchanged.
                if (Strings.Len(programmingTbl.ProgramTbl[index].ValMask) >= (short)((int)osize * 2 + 2))
                {
                    // 可変数値にマスクを作成 & 可変番号を書き込む
                    short maskByte = 0;
                    while ((int)maskByte < (int)osize)
                    {
                        var hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].ValMask, 3 + (int)maskByte * 2, 2);
                        msk[maskByte] = this.strToByte(hexByte);
                        maskByte = (short)(maskByte + 1);
                    }
                    // tempVal is written unsigned, so the ValMask field needs one bit per numeric
                    // column: three columns all of kind 2 give 7, which fits 3 bits.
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
                // Up to three address fields follow. Each slot's AddressType is reset to "1" on
                // the shared table entry itself and becomes "2" only for an "@" target, so every
                // call rewrites these values.
                short addressNo = 0;
                while (addressNo <= 2)
                {
                    var addressPrg = programmingTbl.ProgramTbl[index].AddressPrg[addressNo];
                    programmingTbl.ProgramTbl[index].AddressType[addressNo] = "1";
                    // An "R" address takes the subroutine name from the last grid column whose
                    // format is "R" and encodes that subroutine's SubPnt. An empty cell, an
                    // unknown name, a SubPnt of 0 or a short AddressMask writes nothing and still
                    // counts as success.
                    if (addressPrg == "R")
                    {
                        var addressSub = "";
                        short fmtColumn = 0;
                        while (fmtColumn <= 6)
                        {
                            if (fmtIds[fmtColumn] == addressPrg)
                            {
                                addressSub = this.getGridViewToString((short)(2 + fmtColumn), (short)chkLine);
                            }
                            fmtColumn = (short)(fmtColumn + 1);
                        }

                        if (addressSub != "")
                        {
                            num = 0;
                            short subIndex = 1;
                            while ((int)subIndex < subTbl.Count)
                            {
                                if (subTbl[subIndex].SubName == addressSub)
                                {
                                    num = subTbl[subIndex].SubPnt;
                                }
                                subIndex = (short)(subIndex + 1);
                            }
                            if (num != 0)
                            {
                                if (Strings.Len(programmingTbl.ProgramTbl[index].AddressMask[addressNo]) >= (short)((int)osize * 2 + 2))
                                {
                                    short maskByte = 0;
                                    while ((int)maskByte <= (int)osize - 1)
                                    {
                                        string hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].AddressMask[addressNo], 3 + (int)maskByte * 2, 2);
                                        msk[maskByte] = this.strToByte(hexByte);
                                        maskByte = (short)(maskByte + 1);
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
                        // An "L" address encodes the LblPnt of the first label in subroutine subNo
                        // with that name. This loop stops at the first match, while the argument
                        // column search above keeps the last one. A LblPnt of 0 writes nothing.
                        if (addressPrg == "L")
                        {
                            addressLabel = "";
                            short fmtColumn = 0;
                            while (fmtColumn <= 6)
                            {
                                if (fmtIds[fmtColumn] == addressPrg)
                                {
                                    addressLabel = this.getGridViewToString((short)(2 + fmtColumn), (short)chkLine);
                                }
                                fmtColumn = (short)(fmtColumn + 1);
                            }

                            if (addressLabel != "")
                            {
                                num = 0;
                                short labelIndex = 0;
                                while ((int)labelIndex < subTbl[subNo].lbls.Count)
                                {
                                    if (subTbl[subNo].lbls[labelIndex].LblName == addressLabel)
                                    {
                                        num = subTbl[subNo].lbls[labelIndex].LblPnt;
                                        break;
                                    }
                                    labelIndex = (short)(labelIndex + 1);
                                }
                                if (num != 0)
                                {
                                    if (Strings.Len(programmingTbl.ProgramTbl[index].AddressMask[addressNo]) >= (short)((int)osize * 2 + 2))
                                    {
                                        short maskByte = 0;
                                        while ((int)maskByte < (int)osize)
                                        {
                                            string hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].AddressMask[addressNo], 3 + (int)maskByte * 2, 2);
                                            msk[maskByte] = this.strToByte(hexByte);
                                            maskByte = (short)(maskByte + 1);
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
                        else if (addressPrg != "")
                        {
                            // Any other non-empty text is the PrgID to jump to. A leading "@" is
                            // stripped and marks the slot as type "2", which below leaves out
                            // CDataOffset.
                            if (Strings.Left(addressPrg, 1) == "@")
                            {
                                addressPrg = Strings.Right(addressPrg, Strings.Len(addressPrg) - 1);
                                programmingTbl.ProgramTbl[index].AddressType[addressNo] = "2";
                            }
                            val1 = 0;
                            // A value that CheckCInt cannot convert, or one of 0 or less, writes
                            // nothing.
                            if (this.CheckCInt(addressPrg, out val1))
                            {
                                refPrgId = (short)val1;
                                if (0 < (int)refPrgId)
                                {
                                    int jumpOffset;
                                    // The target is searched from the next line to endLine at this
                                    // line's PrgNestInfo. getPrgIDToOffset counts the bytes
                                    // between the end of this instruction and the target, so this
                                    // instruction's CodeSize, read at index PrgID - 1, is added.
                                    // With CodeSize 4 and 6 bytes in between, type 2 encodes 10
                                    // and type 1 encodes CDataOffset + 10.
                                    if (this.getPrgIDToOffset((short)(chkLine + 1), endLine, refPrgId, out jumpOffset, (short)subNo, PrgEditTask[0].PrgEditTbl[chkLine].PrgNestInfo))
                                    {
                                        if (double.Parse(programmingTbl.ProgramTbl[index].AddressType[addressNo]) == 2.0)
                                        {
                                            jumpOffset = (int)programmingTbl.ProgramTbl[(int)PrgID - 1].CodeSize + jumpOffset;
                                        }
                                        else
                                        {
                                            jumpOffset = CDataOffset + (int)programmingTbl.ProgramTbl[(int)PrgID - 1].CodeSize + jumpOffset;
                                        }
                                        // A short AddressMask skips the write, but the line still
                                        // encodes successfully.
                                        if (Strings.Len(programmingTbl.ProgramTbl[index].AddressMask[addressNo]) >= (short)((int)osize * 2 + 2))
                                        {
                                            short maskByte = 0;
                                            while ((int)maskByte < (int)osize)
                                            {
                                                string hexByte = "&H0" + Strings.Mid(programmingTbl.ProgramTbl[index].AddressMask[addressNo], 3 + (int)maskByte * 2, 2);
                                                msk[maskByte] = this.strToByte(hexByte);
                                                maskByte = (short)(maskByte + 1);
                                            }
                                            if (!this.setCode(osize, oCode, (long)jumpOffset, msk, false))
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

                    addressNo = (short)(addressNo + 1);
                }
                // Reached only after the matching entry has been fully encoded.
                return true;
            }
            // No entry had PrgID: flag is still false and osize is 0.
            return flag;
        }

        /// <summary>
        /// Writes val into bCode at the bit positions set in mskCode, and returns whether val fits
        /// the field those positions form. Bytes are visited from size - 1 down to 0, and within
        /// each byte from bit 0 up to bit 7. Each masked position takes the next bit of val, so the
        /// lowest value bits land in the last byte. With mask bytes 00 F0 and val 5, byte 1 keeps
        /// its low nibble and gets 0101 in its high nibble.
        /// </summary>
        private bool setCode(short size, byte[] bCode, long val, byte[] mskCode, bool signMode)
        {
            byte[] valCode;
            bool inRange = false;
            long magnitude = 0L;
            bool negative;
            // Signed mode writes a negative value as the complement of |val| - 1, which is its
            // two's-complement form: -3 has magnitude 2 (0010), and its field bits become 1101.
            if (signMode)
            {
                if (val < 0L)
                {
                    negative = true;
                    magnitude = Math.Abs(val) - 1L;
                }
                else
                {
                    negative = false;
                    magnitude = Math.Abs(val);
                }
                // BitConverter gives the eight bytes in machine order, and getBitData reads bit k
                // from byte k / 8, which is the value's bit k on a little-endian machine.
                valCode = BitConverter.GetBytes(magnitude);
            }
            else
            {
                // Unsigned mode refuses a negative value before it touches bCode.
                if (val < 0L)
                {
                    return false;
                }
                negative = false;
                valCode = BitConverter.GetBytes(val);
            }
            inRange = true;
            var tempValue = 0;
            short index = (short)(size - 1);
            while (index >= 0)
            {
                // The eight blocks below differ only in the bit they test. tempValue counts the
                // masked bits seen so far, which makes it both the index of the next value bit
                // and, at the end, the field width.
                if ((mskCode[index] & 1) == 1)
                {
                    var bit = this.getBitData((short)tempValue, valCode);
                    // For a negative value, only the masked bits whose magnitude bit is 0 are set;
                    // the others keep their bCode value, so the result is the two's-complement
                    // field only where those bits start at 0.
                    if (negative)
                    {
                        if (bit == 0)
                        {
                            bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 1)) + 1);
                        }
                    }
                    else
                    {
                        // (b - (b & 1)) + bit clears bit 0 of the byte and puts the value bit
                        // there, keeping the other seven bits; the later blocks do the same with
                        // 2, 4 and so on up to 128.
                        bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 1)) + (int)bit);
                    }
                    tempValue++;
                }
                if ((mskCode[index] & 2) == 2)
                {
                    var bit = this.getBitData((short)tempValue, valCode);
                    if (negative)
                    {
                        if (bit == 0)
                        {
                            bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 2)) + 2);
                        }
                    }
                    else
                    {
                        bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 2)) + (int)(2 * bit));
                    }
                    tempValue++;
                }
                if ((mskCode[index] & 4) == 4)
                {
                    var bit = this.getBitData((short)tempValue, valCode);
                    if (negative)
                    {
                        if (bit == 0)
                        {
                            bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 4)) + 4);
                        }
                    }
                    else
                    {
                        bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 4)) + (int)(4 * bit));
                    }
                    tempValue++;
                }
                if ((mskCode[index] & 8) == 8)
                {
                    var bit = this.getBitData((short)tempValue, valCode);
                    if (negative)
                    {
                        if (bit == 0)
                        {
                            bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 8)) + 8);
                        }
                    }
                    else
                    {
                        bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 8)) + (int)(8 * bit));
                    }
                    tempValue++;
                }
                if ((mskCode[index] & 0x10) == 16)
                {
                    var bit = this.getBitData((short)tempValue, valCode);
                    if (negative)
                    {
                        if (bit == 0)
                        {
                            bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 16)) + 16);
                        }
                    }
                    else
                    {
                        bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 16)) + (int)(16 * bit));
                    }
                    tempValue++;
                }
                if ((mskCode[index] & 0x20) == 32)
                {
                    var bit = this.getBitData((short)tempValue, valCode);
                    if (negative)
                    {
                        if (bit == 0)
                        {
                            bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 32)) + 32);
                        }
                    }
                    else
                    {
                        bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 32)) + (int)(32 * bit));
                    }
                    tempValue++;
                }
                if ((mskCode[index] & 0x40) == 64)
                {
                    var bit = this.getBitData((short)tempValue, valCode);
                    if (negative)
                    {
                        if (bit == 0)
                        {
                            bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 64)) + 64);
                        }
                    }
                    else
                    {
                        bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 64)) + (int)(64 * bit));
                    }
                    tempValue++;
                }
                if ((mskCode[index] & 0x80) == 128)
                {
                    var bit = this.getBitData((short)tempValue, valCode);
                    if (negative)
                    {
                        if (bit == 0)
                        {
                            bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 128)) + 128);
                        }
                    }
                    else
                    {
                        bCode[index] = (byte)((bCode[index] - (int)(bCode[index] & 128)) + (int)(128 * bit));
                    }
                    tempValue++;
                }
                index = (short)(index - 1);
            }
            // The range is checked after the bits are written, so a false result leaves bCode
            // holding the low bits of the value. Signed fields allow magnitudes up to 2^(width-1)
            // - 1: width 4 gives 7, so 7 and -8 pass while 8 and -9 fail. A width of 0 or 1 gives
            // a limit of 0, and the check is skipped.
            if (signMode)
            {
                double limit = 1.0;
                var bitNo = 1;
                while (bitNo < tempValue)
                {
                    limit *= 2.0;
                    bitNo++;
                }
                limit -= 1.0;
                if (0.0 < limit && limit < (double)magnitude)
                {
                    inRange = false;
                }
            }
            else
            {
                // Unsigned fields allow values up to 2^width - 1: width 4 gives 15, so 16 fails.
                // An empty mask gives a limit of 0, and the check is skipped.
                var limit = 1.0;
                var bitNo = 1;
                while (bitNo <= tempValue)
                {
                    limit *= 2.0;
                    bitNo++;
                }
                limit -= 1.0;
                if (0.0 < limit && limit < (double)val)
                {
                    inRange = false;
                }
            }
            return inRange;
        }

        /// <summary>
        /// Returns bit Offset % 8 of byte Offset / 8 of valtb as 0 or 1; Offset 10 reads bit 2 of
        /// byte 1. valtb needs more than Offset / 8 bytes.
        /// </summary>
        private short getBitData(short Offset, byte[] valtb)
        {
            short bit = 0;
            short bitNo = Convert.ToInt16(Offset % 8);
            var byteNo = (short)((Offset - bitNo) / 8);
            if (bitNo == 0)
            {
                if ((valtb[byteNo] & 1) == 1)
                {
                    bit = 1;
                }
            }
            else if (bitNo == 1)
            {
                if ((valtb[byteNo] & 2) == 2)
                {
                    bit = 1;
                }
            }
            else if (bitNo == 2)
            {
                if ((valtb[byteNo] & 4) == 4)
                {
                    bit = 1;
                }
            }
            else if (bitNo == 3)
            {
                if ((valtb[byteNo] & 8) == 8)
                {
                    bit = 1;
                }
            }
            else if (bitNo == 4)
            {
                if ((valtb[byteNo] & 16) == 16)
                {
                    bit = 1;
                }
            }
            else if (bitNo == 5)
            {
                if ((valtb[byteNo] & 32) == 32)
                {
                    bit = 1;
                }
            }
            else if (bitNo == 6)
            {
                if ((valtb[byteNo] & 64) == 64)
                {
                    bit = 1;
                }
            }
            else if (bitNo == 7 && (valtb[byteNo] & 128) == 128)
            {
                bit = 1;
            }
            return bit;
        }

        /// <summary>
        /// Counts code bytes from grid line chkLine up to the target line and returns them in
        /// ooffset. Every label cell that is non-empty and does not start with ';' adds
        /// LabelTbl.CodeSize, and every matched line adds its entry's CodeSize. A line that matches
        /// no entry returns false, and if no target is found by endLine the result is true with
        /// ooffset 0.
        /// </summary>
        private bool getPrgIDToOffset(short chkLine, short endLine, short PrgID, out int ooffset, short subNo, short Nest)
        {
            bool result = false;
            result = true;
            short againstPrg = 0;
            short arg0 = 0;
            ooffset = 0;
            short index = 0;
            // If the entry for PrgID has a positive AgainstPrg, the search looks for its paired
            // line instead of PrgID itself; the last such entry supplies againstPrg and arg0, its
            // AgainstType.
            while ((int)index < programmingTbl.ProgramTbl.Count)
            {
                if (programmingTbl.ProgramTbl[index].PrgID == PrgID && 0 < (int)programmingTbl.ProgramTbl[index].AgainstPrg)
                {
                    againstPrg = programmingTbl.ProgramTbl[index].AgainstPrg;
                    arg0 = programmingTbl.ProgramTbl[index].AgainstType;
                }
                index = (short)(index + 1);
            }
            short prgId;
            short lineAgainstPrg;
            byte flg;
            bool continueFlg;
            if (againstPrg == 0)
            {
                ooffset = 0;
                var offset = 0;
                short index2 = chkLine;
                while ((int)index2 <= (int)endLine)
                {
                    string labelCell = this.getGridViewToString(1, index2);
                    // A label is counted before its line's instruction is tested, so the offset
                    // includes the target's own label code. For an instruction of size 4 followed
                    // by a labelled target with label size 2, ooffset is 6.
                    if (labelCell != "" && Strings.Left(labelCell, 1) != ";")
                    {
                        offset += programmingTbl.LabelTbl.CodeSize;
                    }

                    var lineKind = (short)this.getLineToPrgID(index2, out prgId, out lineAgainstPrg, out flg, 1, subNo, out continueFlg, true);
                    if (lineKind == 1 & (int)PrgID == (int)prgId)
                    {
                        ooffset = offset;
                        return result;
                    }
                    // Kind 0 lines (blank, or ';' comments) add nothing. Kind -1 leaves prgId at 0
                    // and fails the search.
                    if (lineKind != 0)
                    {
                        if (0 < prgId)
                        {
                            // Sizes are read from the entry at index prgId - 1, as getBaseCode and
                            // getCodeSize also do.
                            offset += programmingTbl.ProgramTbl[(int)(prgId - 1)].CodeSize;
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
                var offset = 0;
                short index2 = chkLine;
                while ((int)index2 <= (int)endLine)
                {
                    string labelCell = this.getGridViewToString(1, index2);
                    if (labelCell != "" && Strings.Left(labelCell, 1) != ";")
                    {
                        offset += programmingTbl.LabelTbl.CodeSize;
                    }
                    var lineKind = (short)this.getLineToPrgID(index2, out prgId, out lineAgainstPrg, out flg, 1, subNo, out continueFlg, true);

                    // Paired search: the target must sit at nesting Nest, carry the same
                    // AgainstPrg and have an AgainstType of at least arg0. Its own PrgID is not
                    // compared.
                    if (lineKind == 1 & PrgEditTask[0].PrgEditTbl[index2].PrgNestInfo == Nest && (int)againstPrg == (int)lineAgainstPrg & (int)arg0 <= (int)flg)
                    {
                        ooffset = offset;
                        return result;
                    }
                    if (lineKind != 0)
                    {
                        if (0 < (int)prgId)
                        {
                            offset += programmingTbl.ProgramTbl[(int)(prgId - 1)].CodeSize;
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
        /// Finds the first ProgramTbl entry that grid line ln fits. Returns 1 with that entry's
        /// PrgID, AgainstPrg and AgainstType; 0 for a blank line or, when lblchkFlg is set, a line
        /// whose label cell starts with ';'; and -1 when no entry fits. md 1 also checks argument
        /// text through FormatCheck, while other md values accept any text there. oContinueFlg
        /// reports a ':' continuation cell.
        /// </summary>
        public short getLineToPrgID(
            short ln, out short oprgID, out short oAgainstPrgID,
            out byte oAgainstType, short md, short subNo, out bool oContinueFlg, bool lblchkFlg)
        {
            var fmtIds = new string[8];
            oprgID = 0;
            oAgainstPrgID = 0;
            oAgainstType = 0;
            oContinueFlg = false;
            short result = -1;
            bool matches;
            if (lblchkFlg && Strings.Left(this.getGridViewToString(1, ln), 1) == ";")
            {
                matches = true;
                result = 0;
            }
            else if (this.getGridViewToString(2, ln) == "" && this.getGridViewToString(3, ln) == "" && this.getGridViewToString(4, ln) == "" && this.getGridViewToString(5, ln) == "" && this.getGridViewToString(6, ln) == "" && this.getGridViewToString(7, ln) == "" && this.getGridViewToString(8, ln) == "")
            {
                // Blank means grid columns 2 to 8, the seven argument cells, are all empty; the
                // label cell is not looked at here.
                matches = true;
                result = 0;
            }
            else
            {
                oContinueFlg = false;
                short prgIndex = 0;
                var prgTblCount = programmingTbl.ProgramTbl.Count;
                while (prgIndex < prgTblCount)
                {
                    // Format IDs are inherited from a "P" parent in the same way getBaseCode
                    // inherits them, but without the sign flags.
                    short refPrgId = 0;
                    short i = 0;
                    while (i <= 6)
                    {
                        fmtIds[i] = programmingTbl.ProgramTbl[prgIndex].FormatID.FmtID[i];
                        if (programmingTbl.ProgramTbl[prgIndex].FormatID.FmtID[i] == "P")
                        {
                            refPrgId = short.Parse(Strings.Right(programmingTbl.ProgramTbl[prgIndex].Disp[0].Disp[i], Strings.Len(programmingTbl.ProgramTbl[prgIndex].Disp[0].Disp[i]) - 1));
                        }
                        i = (short)(i + 1);
                    }
                    i = 0;
                    while (i < programmingTbl.ProgramTbl.Count)
                    {
                        if (programmingTbl.ProgramTbl[i].PrgID == refPrgId)
                        {
                            var parentColumn = 0;
                            while (parentColumn <= 6)
                            {
                                if (programmingTbl.ProgramTbl[i].FormatID.FmtID[parentColumn] != "" && programmingTbl.ProgramTbl[i].FormatID.FmtID[parentColumn] != "0" && fmtIds[parentColumn] != "P")
                                {
                                    fmtIds[parentColumn] = programmingTbl.ProgramTbl[i].FormatID.FmtID[parentColumn];
                                }
                                parentColumn++;
                            }
                        }
                        i = (short)(i + 1);
                    }
                    matches = true;
                    i = 0;
                    // Only columns 0 to 5 are compared here. matches turning false skips the
                    // remaining columns of this entry.
                    while (i < 6)
                    {
                        if (matches)
                        {
                            var fmtId = fmtIds[i];
                            var cellText = this.getGridViewToString((short)(i + 2), ln);
                            // A trailing '=' is dropped before comparing, but only from text
                            // longer than two characters, so "A=" stays as it is.
                            if (Strings.Len(cellText) > 2)
                            {
                                if (Strings.Right(cellText, 1) == "=")
                                {
                                    cellText = Strings.Left(cellText, Strings.Len(cellText) - 1);
                                }
                            }
                            // A column without a format must be empty, or hold ':' as the last
                            // non-empty cell right after a non-empty one; a ':' in the first
                            // column skips the left-hand test. Once set, oContinueFlg is not
                            // cleared if this entry later fails, so a later match may return it as
                            // true.
                            if (fmtId == "" || fmtId == "0")
                            {
                                if (cellText != "" && cellText != ":")
                                {
                                    matches = false;
                                }
                                else if (cellText == ":")
                                {
                                    var doContinue = true;
                                    short laterColumn = (short)(i + 1);
                                    while (laterColumn <= 6)
                                    {
                                        var otherCell = this.getGridViewToString((short)(laterColumn + 2), ln);
                                        if (otherCell != "")
                                        {
                                            doContinue = false;
                                            matches = false;
                                            // Setting laterColumn to 6 ends the loop after the
                                            // increment.
                                            laterColumn = 6;
                                        }
                                        laterColumn = (short)(laterColumn + 1);
                                    }
                                    if (doContinue)
                                    {
                                        if (0 < (int)i)
                                        {
                                            var otherCell = this.getGridViewToString((short)(i + 2 - 1), ln);
                                            if (otherCell == "")
                                            {
                                                doContinue = false;
                                                matches = false;
                                            }
                                            else
                                            {
                                                oContinueFlg = true;
                                            }
                                        }
                                    }
                                }
                            }
                            else if (fmtId == "M" && cellText != programmingTbl.ProgramTbl[prgIndex].PrgName)
                            {
                                // The cell differs from the entry's PrgName, which is the exact
                                // text an "M" column must hold.
                                matches = false;
                            }
                            else if (md == 1)
                            {
                                var valflg = false;
                                bool formatOk;
                                // A "P" column is checked as an "M" value, not against the
                                // parent's formats.
                                if (fmtId == "P")
                                {
                                    valflg = false;
                                    formatOk = this.FormatCheck("M", cellText, subNo, programmingTbl.ProgramTbl[prgIndex].mask.valflg[i], out valflg);
                                }
                                else
                                {
                                    formatOk = this.FormatCheck(fmtId, cellText, subNo, programmingTbl.ProgramTbl[prgIndex].mask.valflg[i], out valflg);
                                }
                                if (!formatOk)
                                {
                                    matches = false;
                                    // && binds before ||, so errorPoint is set when the first
                                    // column is "M" and this is a later column, or when
                                    // FormatCheck reported eval false. Only the first such failure
                                    // is kept, even if a later entry matches.
                                    if (fmtIds[0] == "M" && 0 < (int)i || !valflg)
                                    {
                                        if ((int)errorPoint == 0)
                                        {
                                            errorPoint = (short)(2 + (int)i);
                                        }
                                    }
                                }
                                else
                                {
                                    matches = true;
                                }
                            }
                        }
                        i = (short)(i + 1);
                    }
                    if (matches)
                    {
                        // The first fitting entry wins, so ProgramTbl order decides between
                        // entries that accept the same text.
                        oprgID = programmingTbl.ProgramTbl[prgIndex].PrgID;
                        oAgainstPrgID = programmingTbl.ProgramTbl[prgIndex].AgainstPrg;
                        oAgainstType = programmingTbl.ProgramTbl[prgIndex].AgainstType;
                        return 1;
                    }
                    prgIndex = (short)(prgIndex + 1);
                }
            }
            return result;
        }

        /// <summary>
        /// Returns the CodeSize of the entry that line ln matches, or 0 for blank, comment or
        /// unmatched lines. subNo -1 makes FormatCheck accept any label name, so label columns do
        /// not depend on which subroutine the line is in.
        /// </summary>
        private short getCodeSize(short ln)
        {
            var result = 0;
            var lineKind = (short)this.getLineToPrgID(ln, out var prgId, out var againstPrg, out byte b, 1, -1, out bool continueFlg, true);
            if (lineKind == 1 && 0 < (int)prgId)
            {
                result = (short)programmingTbl.ProgramTbl[(int)(prgId - 1)].CodeSize;
            }
            else
            {
                result = 0;
            }
            return (short)result;
        }

        /// <summary>
        /// Checks whether setStr is a valid value for format fID, trying each FormatTbl entry with
        /// that ID in turn and returning true on the first acceptance. "R" accepts a subroutine
        /// name from subTbl[1] on, and "L" accepts a label name. Any other format accepts a name
        /// from the ListTbl entry at the same index, or a number that CheckCLng converts, the
        /// number only when valflg is set. eval becomes false only when CheckCLng reports errno 6,
        /// which ends the check at once.
        /// </summary>
        private bool FormatCheck(string fID, string setStr, short subNo, bool valflg, out bool eval)
        {
            var width = false;
            eval = true;
            short fmtIndex = 0;
            while ((int)fmtIndex < this.programmingTbl.FormatTbl.Count)
            {
                if (fID == this.programmingTbl.FormatTbl[fmtIndex].FmtID)
                {
                    if (fID == "R")
                    {
                        short subIndex = 1;
                        while ((int)subIndex < this.subTbl.Count)
                        {
                            if (setStr == this.subTbl[subIndex].SubName)
                            {
                                return true;
                            }
                            subIndex = (short)(subIndex + 1);
                        }
                    }
                    else
                    {
                        if (fID != "L")
                        {
                            short nameIndex = 0;
                            // Names in runListNames are tried before ListNames; both lists belong
                            // to the ListTbl entry at the same index as the format entry.
                            while (nameIndex < (short)this.ListTbl[fmtIndex].runListNames.Count)
                            {
                                if (setStr == this.ListTbl[fmtIndex].runListNames[nameIndex])
                                {
                                    return true;
                                }
                                nameIndex = (short)(nameIndex + 1);
                            }
                            nameIndex = 0;
                            while (nameIndex < this.ListTbl[fmtIndex].ListNames.Count)
                            {
                                if (setStr == this.ListTbl[fmtIndex].ListNames[nameIndex])
                                {
                                    return true;
                                }
                                nameIndex = (short)(nameIndex + 1);
                            }
                            // Numeric text is converted with this format's dataScale. A converted
                            // number is accepted only when valflg is true; otherwise the loop
                            // moves on, and the text is refused unless another entry with this ID
                            // accepts it.
                            var cLngResult = this.CheckCLng(setStr, this.programmingTbl.FormatTbl[fmtIndex].dataScale, out var scaled, out var errno);
                            if (cLngResult)
                            {
                                if (valflg)
                                {
                                    return true;
                                }
                            }
                            else if ((int)errno == 6)
                            {
                                eval = false;
                                return false;
                            }
                        }
                        else
                        {
                            // subNo 0 to 128 searches that subroutine's labels, and -1 accepts any
                            // text, as getCodeSize relies on. Any other value searches the labels
                            // of every subroutine, subTbl[0] included.
                            if (0 <= (int)subNo && (int)subNo <= 128)
                            {
                                short labelIndex = 0;
                                while ((int)labelIndex < (int)this.subTbl[subNo].lbls.Count)
                                {
                                    if (setStr == this.subTbl[subNo].lbls[labelIndex].LblName)
                                    {
                                        return true;
                                    }
                                    labelIndex = (short)(labelIndex + 1);
                                }
                            }
                            else
                            {
                                if (subNo == -1)
                                {
                                    return true;
                                }
                                short subIndex = 0;
                                while ((int)subIndex < this.subTbl.Count)
                                {
                                    short labelIndex = 0;
                                    while ((int)labelIndex < this.subTbl[subIndex].lbls.Count)
                                    {
                                        if (setStr == this.subTbl[subIndex].lbls[labelIndex].LblName)
                                        {
                                            return true;
                                        }
                                        labelIndex = (short)(labelIndex + 1);
                                    }
                                    subIndex = (short)(subIndex + 1);
                                }
                            }
                        }
                    }
                }
                fmtIndex = (short)(fmtIndex + 1);
            }
            // No format entry accepted the text, so the result is false.
            return width;
        }
    }
}
