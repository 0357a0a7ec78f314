/*
 * Decodes one instruction from the byte buffer checkCDatas[0].dt at a given offset into text in
 * gridView, driven by the program, format, variable and list tables in programmingTbl and ListTbl,
 * and supplies the VB-style string, parse and number helpers that decoding uses. checkPrgStruct
 * runs the work: for the entry PrgID it walks the entry's format slots left to right. Each slot's
 * format code picks a path that reads masked bits through getMaskToValue and then resolves a
 * label, subroutine, list entry, four-byte text, variable or scaled number, writing the result
 * into row lineNo at column 2 plus the slot. Masks are hex strings with a two-character prefix and
 * two hex digits per code byte; LenB checks their length against CodeSize*2+2 before MidB slices
 * them. A failed check returns false with an error type set by checkPrgStruct or by the label and
 * subroutine lookups, and columns written before the failure stay in the grid.
 */
using System;
using System.Runtime;
using System.Text;
using System.Windows.Forms;
using System.Globalization;

namespace Draviria.MotorProgrammingCommon {
    //変換ルール管理クラス
    public partial class ProgrammingCommon {

        //プログラム構造判定前処理
        public bool checkPrgStruct(int PrgID, int Offset, int prgSize, int lineNo, out int olineNo, out bool lblFlag, out int errtype) {
            // Result is set to true before the checks and only turns false on a failed check; each
            // failure returns at once, so columns already written for earlier slots of this row
            // are left in the grid.
            bool result = false;                         //プログラム構造判定結果（true=OK／false=NG)

            int i, j, k;
            // Receives the low four bytes of a decoded value in reversed order for the "I"/"i"
            // formats; it is allocated once and reused by both the top-level path and the
            // referenced-program path.
            byte[] b = new byte[4];                     //不要ビットマスクテンポラリ
            byte[] bytes;                               //値のバイト列テンポラリ
            string bs;                                  //不要ビットマスク判定テンポラリ
            long val;                                   //不要ビットマスクテンポラリ

            bool PosPrmFlag;
            int run_i;                                  //定位置テンポラリ
            int mask_i;                                 //マスク値テンポラリ
            int prm_no;                                 //定位置テンポラリ
            int prm_cnt;                                //定位置テンポラリ
            int fmt_cnt;                                //数値フォーマット数テンポラリ
            int sub_no;                                 //サブルーチン番号テンポラリ
            int list_no;                                //リスト番号テンポラリ

            //不要ビットマスク算出用テンポラリ
            errtype = 0;
            // prm_no counts the numeric slots handled so far on this row, so each one reads its
            // own flag bit from ValMask in slot order.
            prm_no = 0;
            // olineNo is set before any check so that every early return reports the unchanged
            // row; only the ifs step at the end advances it.
            olineNo = lineNo;
            result = true;
            lblFlag = false;

            // PrgID is 1-based, so entry PrgID - 1 describes the instruction; 0, a negative ID or
            // one past the table's count skips all decoding and returns errtype 1 without touching
            // the grid.
            if (0 < PrgID && PrgID <= programmingTbl.ProgramTbl.Count) {

                //==============================
                // フォーマットのコードを変換する
                //==============================
                for (i = 0; i < 6; i++) {
                    //フォーマットが何か格納されている場合のみ処理する
                    if (programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i] != "" && programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i] != "0") {
                        // Slots are handled left to right, and the else branch further down stops
                        // the loop at the first slot whose ID is "" or "0", so slots after a gap
                        // are never decoded; an ID other than "P" that is absent from FormatTbl
                        // ends the whole check with errtype 3.
                        if (!chkFormatID(programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i])) {
                            //存在しないフォーマットが使われている
                            errtype = 3;
                            result = false;
                            return result;
                        }
                        //switch文での代替処理↓↓↓
                        switch (programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i]) {
                            // For LABEL entries the label number is decoded from AddressMask[0]
                            // over prgSize bytes and written as "LBL" plus the number into column
                            // 1, and lblFlag reports this row as a label; any other entry puts its
                            // program name into the slot's column.
                            case "M":
                            //ラベルの場合は直接書く
                                //ラベルは直接値を格納する
                                if (programmingTbl.ProgramTbl[PrgID - 1].PrgName == @"LABEL") {
                                    lblFlag = true;
                                    this.gridView[1, lineNo].Value = @"LBL" + getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].AddressMask[0], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], false).ToString(CultureInfo.InvariantCulture);
                                }
                                else
                                //行頭のプログラムネームを格納->常に格納されているもの
                                    this.gridView[2 + i, lineNo].Value = programmingTbl.ProgramTbl[PrgID - 1].PrgName;
                                break;
                            case "P":
                                // A display text starting with "#" names a second program entry
                                // whose format slots are rendered on this row. Bits are still read
                                // with the current entry's masks (mask.mask[j], CodeSize), while
                                // the referenced entry supplies the format IDs, names and unsigned
                                // flags. Without the "#" or with a number outside the table,
                                // nothing is written for this slot.
                                if (Left(programmingTbl.ProgramTbl[PrgID - 1].Disp[0].Disp[i], 1) == "#") {
                                    //プログラムNoを特定する
                                    run_i = int.Parse(Mid(programmingTbl.ProgramTbl[PrgID - 1].Disp[0].Disp[i], 2));
                                    if (0 < run_i && run_i <= programmingTbl.ProgramTbl.Count) {
                                        // This inner loop can visit slots 0 through 6 of the
                                        // referenced entry and, like the outer loop, stops at the
                                        // first slot that is empty or "0".
                                        for (j = 0; j <= 6; j++) {
                                            if (programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j] != "" && programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j] != "0") {
                                                if (!chkFormatID(programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j])) {
                                                    //存在しないフォーマットが使われている
                                                    errtype = 3;
                                                    result = false;
                                                    return result;
                                                }
                                                //switch文での代替処理↓↓↓
                                                switch (programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j])
                                                {
                                                    case "M":
                                                        this.gridView[2 + j, lineNo].Value = programmingTbl.ProgramTbl[run_i - 1].PrgName;
                                                        break;
                                                    case "L":
                                                        // The decoded value is used as a byte offset into
                                                        // the data buffer, where getOffsetToLabelName looks
                                                        // for a LABEL instruction; on a miss the error type
                                                        // that call set is returned unchanged.
                                                        val = getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], false);
                                                        
                                                        //ラベル名が存在するか調べる
                                                        if (getOffsetToLabelName((int)val, out bs, out errtype)) {
                                                            //存在する場合は、そのラベル名
                                                            this.gridView[2 + j, lineNo].Value = bs;
                                                        } else {
                                                            //存在しない場合はエラー
                                                            result = false;
                                                            return result;
                                                        }
                                                        break;
                                                    case "R":
                                                        // The subroutine number is written first, then the
                                                        // same field is read again as an offset and checked
                                                        // with chkOffsetToSub; unlike the top-level "R"
                                                        // path, this one reads the slot mask rather than
                                                        // AddressMask[0] and makes no exception for "sub"
                                                        // entries.
                                                        sub_no = (int)getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], false);
                                                        this.gridView[2 + j, lineNo].Value = @"SUB" + sub_no;

                                                        val = getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], false);

                                                        //サブルーチンが存在するか調べる
                                                        if (!chkOffsetToSub((int)val, out errtype)) {
                                                            //存在しない場合はエラー
                                                            result = false;
                                                            return result;
                                                        }
                                                        break;
                                                    case "H":
                                                        bs = "";
                                                        // ListTbl is indexed in step with FormatTbl, so "H"
                                                        // format entry k owns ListTbl[k], and when several
                                                        // "H" entries exist the last one in the table
                                                        // decides. An index outside 0..Count-1 or an empty
                                                        // list name gives errtype 9. This path reads
                                                        // ListNames, whereas the top-level path reads
                                                        // runListNames.
                                                        list_no = (int)getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], false);
                                                        for (k = 0; k < programmingTbl.FormatTbl.Count; k++) {
                                                            if (programmingTbl.FormatTbl[k].FmtID == "H") {
                                                                //リストの最大値を拾いながら調べる
                                                                if (0 <= list_no && list_no < ListTbl[k].ListNames.Count) {
                                                                    bs = ListTbl[k].ListNames[list_no];
                                                                }
                                                                else {
                                                                    bs = "";
                                                                }
                                                            }
                                                        }
                                                        if (bs != "") {
                                                            this.gridView[2 + j, lineNo].Value = bs;
                                                        } else {
                                                            errtype = 9;
                                                            result = false;
                                                            return result;
                                                        }
                                                        break;
                                                    case "I":
                                                    case "i":
                                                        val = getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], false);
                                                        // BitConverter.GetBytes on a long gives eight bytes,
                                                        // least significant first on a little-endian
                                                        // machine; copying bytes 3..0 into b[0..3] puts the
                                                        // low 32 bits most significant first, e.g.
                                                        // 0x11223344 becomes 11 22 33 44.
                                                        bytes = BitConverter.GetBytes(val);
                                                        // All four bytes are copied, as in the top-level
                                                        // path.
                                                        for (k = 0; k <= 3; k++) {
                                                            b[k] = bytes[3 - k];
                                                        }
                                                        // The four bytes are decoded as text with
                                                        // EncodingInv, as in the top-level path.
                                                        bs = EncodingInv.GetString(b);
                                                        // An empty string from the decode gives errtype 5
                                                        // and ends the check.
                                                        if (bs != "") {
                                                            this.gridView[2 + j, lineNo].Value = bs;
                                                        } else {
                                                            errtype = 5;
                                                            result = false;
                                                            return result;
                                                        }
                                                        break;
                                                    default:
                                                        // Any other format ID is treated as numeric; the ""
                                                        // and "0" cases here cannot be reached, because the
                                                        // enclosing test already excludes them, so only the
                                                        // default branch does work.
                                                        switch (programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j])
                                                        {
                                                            //意味なしの場合は、確認不要
                                                            case "":
                                                            case "0":
                                                                //Do Nothing
                                                                break;
                                                            default:
                                                            //それ以外の数値は、正数／負数変換が発生するので、その処理を行う
                                                                if (j == 0) {
                                                                    //0番目の場合は、変数格納する形なので、flgなしで判断する
                                                                    result = getMaskToVariable(Offset, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], out bs);
                                                                    // Slot 0 is decoded without a flag check and shown
                                                                    // as the matching variable's display name with "="
                                                                    // appended; when getMaskToVariable finds no variable
                                                                    // the check ends with errtype 5.
                                                                    if (!result) {
                                                                        errtype = 5;
                                                                        result = false;
                                                                        return result;
                                                                    }
                                                                    this.gridView[2 + j, lineNo].Value = bs + "=";
                                                                } else {
                                                                    // prm_cnt becomes the number of set bits across
                                                                    // CodeSize two-character hex pairs of ValMask, read
                                                                    // from character 3 onward; a pair such as "C1" adds
                                                                    // 3.
                                                                    prm_cnt = 0;
                                                                    for (k = 1; k <= programmingTbl.ProgramTbl[PrgID - 1].CodeSize; k++) {
                                                                        //プログラムマスク
                                                                        mask_i = strToInt("&H" + Mid(programmingTbl.ProgramTbl[PrgID - 1].ValMask, k * 2 + 1, 2));
                                                                        if ((mask_i & 128) == 128) prm_cnt++;
                                                                        if ((mask_i & 64) == 64) prm_cnt++;
                                                                        if ((mask_i & 32) == 32) prm_cnt++;
                                                                        if ((mask_i & 16) == 16) prm_cnt++;
                                                                        if ((mask_i & 8) == 8) prm_cnt++;
                                                                        if ((mask_i & 4) == 4) prm_cnt++;
                                                                        if ((mask_i & 2) == 2) prm_cnt++;
                                                                        if ((mask_i & 1) == 1) prm_cnt++;
                                                                    }

                                                                    // fmt_cnt counts the current entry's numeric slots
                                                                    // among slots 1 through 6, skipping letter codes and
                                                                    // empty slots.
                                                                    fmt_cnt = 0;
                                                                    for (k = 1; k <= 6; k++) {
                                                                        switch (programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[k])
                                                                        {
                                                                            case "M":
                                                                            case "P":
                                                                            case "L":
                                                                            case "R":
                                                                            case "H":
                                                                            case "I":
                                                                            case "i":
                                                                                break;
                                                                            case "":
                                                                            case "0":
                                                                                break;
                                                                            default:
                                                                                //それ以外の数値は、ビット数を数える
                                                                                fmt_cnt++;
                                                                                break;
                                                                        }
                                                                    }
                                                                    prm_no++;
                                                                    // The flag is the (prm_cnt - fmt_cnt + prm_no +
                                                                    // 1)-th set bit of ValMask: with 6 set bits and 2
                                                                    // numeric slots, the first numeric slot reads the
                                                                    // 6th set bit.
                                                                    PosPrmFlag = getMaskToPrmFlag(Offset, prm_cnt - fmt_cnt + prm_no + 1, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].ValMask);
                                                                    // A set flag shows the slot as a number through
                                                                    // getDispValue, while a clear flag shows the
                                                                    // variable its bits select instead, with errtype 5
                                                                    // when none matches. unsignedFlg is passed as
                                                                    // getMaskToValue's minusFlag, so a true flag makes
                                                                    // the leading masked bit a sign bit.
                                                                    if (PosPrmFlag) {
                                                                        //正数の場合は、そのまま表示、プラス記号も付けない
                                                                        val = getMaskToValue(Offset, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.unsignedFlg[j]);

                                                                        this.gridView[2 + j, lineNo].Value = getDispValue(programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], val);
                                                                    } else {
                                                                        result = getMaskToVariable(Offset, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[j], programmingTbl.ProgramTbl[run_i - 1].FormatID.FmtID[j], out bs);
                                                                        
                                                                            if (!result) {
                                                                                errtype = 5;
                                                                                result = false;
                                                                                return result;
                                                                            }
                                                                        this.gridView[2 + j, lineNo].Value = bs;
                                                                    }
                                                                }
                                                                break;
                                                        }
                                                        break;
                                                }
                                            } else {
                                                break;
                                            }
                                        }
                                    }
                                }
                                break;
                            // The label field is read from the slot mask as a byte offset; the
                            // slot shows the name that getOffsetToLabelName builds, and a miss
                            // returns that call's error type.
                            case "L":
                                //ラベル名が存在するか調べる
                                val = getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[i], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], false);

                                if (getOffsetToLabelName((int)val, out bs, out errtype)) {
                                    //存在する場合は、そのラベル名
                                    this.gridView[2 + i, lineNo].Value = bs;
                                } else {
                                    //存在しない場合はエラー
                                    result = false;
                                    return result;
                                }
                                break;
                            case "R":
                                // The slot always shows "SUB" plus the decoded number, e.g.
                                // "SUB3", before any existence check runs.
                                sub_no = (int)getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[i], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], false);
                                this.gridView[2 + i, lineNo].Value = @"SUB" + sub_no;
                                // Entries named "sub" skip the check; for any other entry the
                                // offset decoded from AddressMask[0] must hold an instruction that
                                // matches the first "sub" entry in the table, otherwise
                                // chkOffsetToSub's error type is returned.
                                if (programmingTbl.ProgramTbl[PrgID - 1].PrgName != @"sub") {
                                    val = getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].AddressMask[0], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], false);

                                    //サブルーチンが存在するか調べる
                                    if (!chkOffsetToSub((int)val, out errtype)) {
                                        //存在しない場合はエラー
                                        result = false;
                                        return result;
                                    }
                                }
                                break;
                            case "H":
                                bs = "";
                                // Same lookup as the referenced-program "H" path, but it reads
                                // runListNames; the last "H" format entry wins, and an index out
                                // of range or an empty name gives errtype 9.
                                list_no = (int)getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[i], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], false);
                                for (j = 0; j < programmingTbl.FormatTbl.Count; j++) {
                                    if (programmingTbl.FormatTbl[j].FmtID == "H") {
                                        //リストの最大値を拾いながら調べる
                                        if (0 <= list_no && list_no < ListTbl[j].runListNames.Count) {
                                            bs = ListTbl[j].runListNames[list_no];
                                        }
                                        else {
                                            bs = "";
                                        }
                                    }
                                }
                                if (bs != "") {
                                    this.gridView[2 + i, lineNo].Value = bs;
                                } else {
                                    errtype = 9;
                                    result = false;
                                    return result;
                                }
                                break;
                            case "I":
                            case "i":
                                // The value's low four bytes are reordered most significant first
                                // and decoded with EncodingInv, as in the referenced-program path;
                                // an empty result gives errtype 5.
                                val = getMaskToValue(Offset, prgSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[i], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], false);
                                bytes = BitConverter.GetBytes(val);
                                for (int x = 0; x <= 3; x++) {
                                    b[x] = bytes[3 - x];
                                }

                                bs = EncodingInv.GetString(b);
                                if (bs != "")
                                {
                                    this.gridView[2 + i, lineNo].Value = bs;
                                }
                                else
                                {
                                    errtype = 5;
                                    result = false;
                                    return result;
                                }
                                break;
                            default:
                                switch (programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i])
                                {
                                    //意味なしの場合は、確認不要
                                    case "":
                                    case "0":
                                        //何もしない
                                        break;
                                    // Slot 0 becomes "variable=", and later numeric slots choose
                                    // between a number and a variable name using a per-slot flag
                                    // bit from ValMask.
                                    default:
                                        //それ以外の数値は、正数／負数変換が発生するので、その処理を行う
                                        if (i == 0) {
                                            //変数表示コードは、0番目に格納されている
                                            result = getMaskToVariable(Offset, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[i], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], out bs);
                                            //0番目の場合は、変数格納する形なので、flgなしで判断する
                                            if (!result) {
                                                errtype = 5;
                                                result = false;
                                                return result;
                                            }
                                            this.gridView[2 + i, lineNo].Value = bs + "=";
                                        } else {
                                            prm_cnt = 0;
                                            // A ValMask of exactly "0" leaves prm_cnt at 0, so the
                                            // flag index depends only on fmt_cnt and prm_no.
                                            if (programmingTbl.ProgramTbl[PrgID - 1].ValMask != "0") {
                                                for (j = 1; j <= programmingTbl.ProgramTbl[PrgID - 1].CodeSize; j++) {
                                                    //プログラムマスク
                                                    run_i = strToInt("&H" + Mid(programmingTbl.ProgramTbl[PrgID - 1].ValMask, j * 2 + 1, 2));
                                                    if ((run_i & 128) == 128) prm_cnt++;
                                                    if ((run_i & 64) == 64) prm_cnt++;
                                                    if ((run_i & 32) == 32) prm_cnt++;
                                                    if ((run_i & 16) == 16) prm_cnt++;
                                                    if ((run_i & 8) == 8) prm_cnt++;
                                                    if ((run_i & 4) == 4) prm_cnt++;
                                                    if ((run_i & 2) == 2) prm_cnt++;
                                                    if ((run_i & 1) == 1) prm_cnt++;
                                                }
                                            }

                                            // Here only slots 1 through 5 are counted, unlike the
                                            // referenced-program path, which counts slots 1
                                            // through 6.
                                            fmt_cnt = 0;
                                            for (j = 1; j < 6; j++) {
                                                switch (programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[j])
                                                {
                                                    case "M":
                                                    case "P":
                                                    case "L":
                                                    case "R":
                                                    case "H":
                                                    case "I":
                                                    case "i":
                                                        break;
                                                    case "":
                                                    case "0":
                                                        break;
                                                    default:
                                                    //それ以外の数値は、ビット数を数える
                                                        fmt_cnt++;
                                                        break;
                                                }
                                            }
                                            prm_no++;
                                            // With no +1 here, 6 set bits and 2 numeric slots make
                                            // the first numeric slot read the 5th set bit and the
                                            // second read the 6th, so the last fmt_cnt set bits
                                            // act as the slots' flags in order.
                                            PosPrmFlag = getMaskToPrmFlag(Offset, prm_cnt - fmt_cnt + prm_no, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].ValMask);
                                            if (PosPrmFlag) {
                                                //正数の場合は、そのまま表示、プラス記号も付けない
                                                val = getMaskToValue(Offset, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[i], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], programmingTbl.ProgramTbl[PrgID - 1].FormatID.unsignedFlg[i]);

                                                // getDispValue divides the raw value by the format's
                                                // dataScale before it is shown.
                                                this.gridView[2 + i, lineNo].Value = getDispValue(programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], val);
                                            } else {
                                                result = getMaskToVariable(Offset, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].mask.mask[i], programmingTbl.ProgramTbl[PrgID - 1].FormatID.FmtID[i], out bs);
                                                if (!result) {
                                                    errtype = 5;
                                                    result = false;
                                                    return result;
                                                }
                                                this.gridView[2 + i, lineNo].Value = bs;
                                            }
                                        }
                                        break;
                                }
                                break;
                        }
                    } else {
                        // An empty or "0" slot ends the slot loop, so later slots are not decoded
                        // even if they hold format IDs.
                        break;
                    }
                }

                //==============================
                // ifs直接参照判定
                //==============================
                if (programmingTbl.ProgramTbl[PrgID - 1].PrgName == @"ifs") {
                    // For an ifs entry the address field is decoded from AddressMask[0] with no
                    // format ID. When it is nonzero and the ID that getCodeToPrgID returns for it
                    // differs from AddressPrg[1], each entry whose PrgID text equals AddressPrg[0]
                    // has its name written into column 2 of the following row, and lineNo advances
                    // once per match.
                    val = getMaskToValue(Offset, programmingTbl.ProgramTbl[PrgID - 1].CodeSize, programmingTbl.ProgramTbl[PrgID - 1].AddressMask[0], @"", false);
                    if (val != 0 && int.Parse(programmingTbl.ProgramTbl[PrgID - 1].AddressPrg[1]) != getCodeToPrgID((int)val)) {
                        for (i = 0; i < programmingTbl.ProgramTbl.Count; i++) {
                            if (programmingTbl.ProgramTbl[i].PrgID.ToString() == programmingTbl.ProgramTbl[PrgID - 1].AddressPrg[0]) {
                                lineNo = lineNo + 1;
                                this.gridView[2, lineNo].Value = programmingTbl.ProgramTbl[i].PrgName;
                            }
                        }
                    }
                }
            } else {
                // Only an out-of-range PrgID reaches here; no grid cell is written.
                errtype = 1;
                result = false;
            }
            // olineNo reports the last row written, which is past the input row only when the ifs
            // step added rows.
            olineNo = lineNo;
            return result;
        }

        //フォーマットIDの存在チェック
        public bool chkFormatID(string FmtID) {
            // "P" is accepted without a table lookup. Any other ID needs an exact, case-sensitive
            // match in FormatTbl, so "I" and "i" are separate entries; an empty ID is found only
            // if some entry has an empty FmtID.
            bool result;
            //マクロ用追加処理
            if (FmtID ==  @"P") {
                result = true;
                return result;
            } else {
                //variable.csvに定義が在るかどうかcheckする
                result = false;
                for (int i = 0; i < programmingTbl.FormatTbl.Count; i++) {
                    if (FmtID == programmingTbl.FormatTbl[i].FmtID) {
                        result = true;
                        break;
                    }
                }
                return result;
            }
        }

        //現在行から参照しているオフセットがラベルに関与するものか判定する
        //ラベルの場合は該当ラベルを返却する
        public bool getOffsetToLabelName(int iOffset, out string sLabelName, out int iErrtype) {
            // Tests whether the instruction at iOffset is a label definition: each LABEL entry
            // whose TypeMask, FuncMask and baseCode all have CodeSize*2+2 bytes is compared byte
            // by byte with the data. The first entry that matches supplies the name, "LBL" plus
            // the value read through its AddressMask[0] at iOffset.
            bool result = false;                         //この関数の判定結果

            int j, k, iChkCodeLen;                  //ループ制御用
            long LValue;                                //テンポラリ
            string SWkStr;                              //テンポラリ
            byte LWkBStr1, LWkBStr2, LWkBStr3;          //テンポラリ

            bool LWkFlg;
            //戻り値初期化
            sLabelName = "";
            iErrtype = 0;

            for (j = 0; j < programmingTbl.ProgramTbl.Count; j++) {
                //ラベル（LABEL）プログラムコードを探す
                if (programmingTbl.ProgramTbl[j].PrgName == @"LABEL") {
                    // The expected length is the two-character prefix plus two hex digits per code
                    // byte, e.g. CodeSize 3 needs 8 bytes such as "&HF0FF00".
                    iChkCodeLen = programmingTbl.ProgramTbl[j].CodeSize * 2 + 2;
                    //マスク情報と基本コードのビット数チェック
                    if (iChkCodeLen == LenB(programmingTbl.ProgramTbl[j].TypeMask) && iChkCodeLen == LenB(programmingTbl.ProgramTbl[j].FuncMask) && iChkCodeLen == LenB(programmingTbl.ProgramTbl[j].baseCode)) {
                        //判定前の初期化処理
                        LWkFlg = true;
                        for (k = 0; k < programmingTbl.ProgramTbl[j].CodeSize; k++) {
                            // MidB at k*2+3 skips the prefix to reach byte k's hex pair; adding
                            // "&H0" lets strToByte parse it as hex, e.g. "FF" becomes "&H0FF",
                            // which is 255.
                            SWkStr = "&H0" + MidB(programmingTbl.ProgramTbl[j].TypeMask, k * 2 + 3, 2);
                            LWkBStr1 = strToByte(SWkStr);
                            SWkStr = "&H0" + MidB(programmingTbl.ProgramTbl[j].FuncMask, k * 2 + 3, 2);
                            LWkBStr2 = strToByte(SWkStr);
                            SWkStr = "&H0" + MidB(programmingTbl.ProgramTbl[j].baseCode, k * 2 + 3, 2);
                            LWkBStr3 = strToByte(SWkStr);
                            //基本コードの取得
                            if ((checkCDatas[0].dt[iOffset + k] & (LWkBStr1 | LWkBStr2)) != LWkBStr3) {
                                LWkFlg = false;
                                break;
                            }
                        }
                        //ラベルに参照していた場合は、現在の行の変数からラベル番号をチェックする
                        if (LWkFlg) {
                            LValue = getMaskToValue(iOffset, programmingTbl.ProgramTbl[j].CodeSize, programmingTbl.ProgramTbl[j].AddressMask[0], programmingTbl.ProgramTbl[j].FormatID.FmtID[0], false);
                            sLabelName = @"LBL" + LValue.ToString(CultureInfo.InvariantCulture);
                            result = true;
                            break;
                        } else {
                            // A byte mismatch sets 4 and a length mismatch sets 2; when no LABEL
                            // entry matches, the code from the last LABEL entry checked remains,
                            // and 0 is returned when the table holds no LABEL entries.
                            iErrtype = 4;
                        }
                    } else {
                        iErrtype = 2;
                    }
                }
            }
            return result;
        }

        //現在行から参照しているオフセットがサブルーチンに関与するものか判定する
        public bool chkOffsetToSub(int Offset, out int errtype) {
            // Applies the same byte-pattern test as getOffsetToLabelName, but only against the
            // first "sub" entry in ProgramTbl; errtype is 2 for mask lengths that do not fit, 4
            // for a byte mismatch, and 0 when no "sub" entry exists.
            int i, j;
            string SWkStr;
            int iChkCodeLen;
            bool LWkFlg;
            bool result = false;
            errtype = 0;

            for (i = 0; i < programmingTbl.ProgramTbl.Count; i++) {
                if (programmingTbl.ProgramTbl[i].PrgName == @"sub") {
                    iChkCodeLen = programmingTbl.ProgramTbl[i].CodeSize * 2 + 2;
                    //マスク情報と基本コードのビット数チェック
                    if (iChkCodeLen == LenB(programmingTbl.ProgramTbl[i].TypeMask) && iChkCodeLen == LenB(programmingTbl.ProgramTbl[i].FuncMask) && iChkCodeLen == LenB(programmingTbl.ProgramTbl[i].baseCode)) {
                        //判定前の初期化処理
                        LWkFlg = true;
                        for (j = 0; j < programmingTbl.ProgramTbl[i].CodeSize; j++) {
                            SWkStr = "&H0" + MidB(programmingTbl.ProgramTbl[i].TypeMask, j * 2 + 3, 2);
                            byte LWkBStr1 = strToByte(SWkStr);
                            SWkStr = "&H0" + MidB(programmingTbl.ProgramTbl[i].FuncMask, j * 2 + 3, 2);
                            byte LWkBStr2 = strToByte(SWkStr);
                            SWkStr = "&H0" + MidB(programmingTbl.ProgramTbl[i].baseCode, j * 2 + 3, 2);
                            byte LWkBStr3 = strToByte(SWkStr);

                            //基本コードの取得
                            if ((checkCDatas[0].dt[Offset + j] & (LWkBStr1 | LWkBStr2)) != LWkBStr3) {
                                LWkFlg = false;
                                break;
                            }
                        }
                        //ラベルに関与していた場合は、ラベル変数情報をTrueにする
                        if (LWkFlg) {
                            result = true;
                            break;
                        } else {
                            errtype = 4;
                        }
                    } else {
                        errtype = 2;
                    }
                    // The loop ends after the first "sub" entry, whether or not it matched, so
                    // later "sub" entries are never tried.
                    break;
                }
            }
            return result;
        }

        //現在行の変数が該当フォーマット登録されているかを判断する
        public bool getMaskToVariable(int Offset, int prgSize, string mask, string fID, out string oVariable) {
            // Maps the bits under mask to a variable name. The raw value is read unsigned and
            // compared with Code - baseCode of each VariableTbl entry that passes the format's
            // type, read/write and second-type filters, and the first entry to match supplies its
            // Disp text.
            bool result = false;                         //この関数の判定結果
            int j;                                      //ループ制御変数
            int i = 0, k = 0, l = 0;                    //ループ制御変数

            //戻り値初期化
            oVariable = "";

            //対象の値を取得する
            double DValue = getMaskToValue(Offset, prgSize, mask, fID, false);

            //プログラム情報を取得する
            for (j = 0; j < programmingTbl.FormatTbl.Count; j++) {
                // An empty mask returns the format's FmtName at once, whatever the data holds. If
                // fID matches no format, the three filters stay 0 and every variable passes them.
                if (fID == programmingTbl.FormatTbl[j].FmtID) {
                    if (mask == "") {
                        //マスクなしの場合は、メッセージをそのまま設定
                        oVariable = programmingTbl.FormatTbl[j].FmtName;
                        result = true;
                        return result;
                    } else {
                        i = programmingTbl.FormatTbl[j].mskType;
                        k = programmingTbl.FormatTbl[j].mskRW;
                        l = programmingTbl.FormatTbl[j].mskType2;
                        break;
                    }
                }
            }
            //変数情報を参照し、フォーマットIDと合致する変数が何か調べる
            bool m;
            for (j = 0; j < programmingTbl.VariableTbl.Count; j++) {
                
                // A filter value of 0 accepts every variable; otherwise the variable's field must
                // share a bit with it, e.g. mskType 3 accepts Type 2 (2 & 3 = 2) but rejects Type
                // 4. m stays false only when the Type, rw and Type2 tests all pass.
                if (i == 0 || programmingTbl.VariableTbl[j].Type != 0 && (programmingTbl.VariableTbl[j].Type & i) != 0)
                    if (k == 0 || programmingTbl.VariableTbl[j].rw != 0 && (programmingTbl.VariableTbl[j].rw & k) != 0)
                    {
                        m = l != 0 && (programmingTbl.VariableTbl[j].Type2 & l) == 0;
                    }
                    else
                    {
                        m = true;
                    }
                else
                {
                    m = true;
                }

                if (!m) {
                    // A variable matches when its Code minus baseCode equals the decoded value,
                    // e.g. Code 0x105 with baseCode 0x100 matches a value of 5; a mask of "0"
                    // accepts the first variable that passes the filters.
                    if (programmingTbl.VariableTbl[j].Code - programmingTbl.VariableTbl[j].baseCode == DValue || mask == "0") {
                        oVariable = programmingTbl.VariableTbl[j].Disp;
                        result = true;
                        break;
                    }
                }
            }
            return result;

        }

        //現在行が正数判定を行うかどうか調べる
        public bool getMaskToPrmFlag(int Offset, int chkNum, int prgSize, string mask) {
            // Returns whether the chkNum-th set bit of mask (counting from 1, leftmost byte and
            // highest bit first) is also set in the data byte it covers; a chkNum of 0 or less, a
            // mask of the wrong length, or a chkNum past the mask's set bits all give false.
            bool result = false;                             //この関数の実行結果
            byte[] wkMask = new byte[8];                    //ビットマスクテンポラリ配列
            int d_cnt;                                      //ループ制御用
            string SWkStr;                                
            string SWkByte;
            byte LWkBStr;
            //戻り値初期化
            result = false;
            if (0 >= chkNum) return result;

            //初期化処理
            wkMask[0] = 128;
            wkMask[1] = 64;
            wkMask[2] = 32;
            wkMask[3] = 16;
            wkMask[4] = 8;
            wkMask[5] = 4;
            wkMask[6] = 2;
            wkMask[7] = 1;

            d_cnt = 0;
            //対象の値を検索する
            int LWkLen = prgSize * 2 + 2;
            SWkStr = mask;
            //マスク情報のビット数チェック
            if (LWkLen == LenB(SWkStr)) {
                for (int i = 0; i < prgSize; i++) {
                    // Unlike the other mask readers, this one prefixes only "&H", so the pair is
                    // parsed as a two-digit hex byte.
                    SWkByte = "&H" + MidB(SWkStr, i * 2 + 3, 2);
                    LWkBStr = strToByte(SWkByte);
                    for (int j = 0; j < 8; j++) {
                        //対象のビット位置の場合だけ処理する
                        if ((LWkBStr & wkMask[j]) == wkMask[j]) {
                            d_cnt = d_cnt + 1;
                            // E.g. a mask "&HC1" with chkNum 3 reaches the third set bit, 0x01,
                            // and the result is bit 0 of data byte Offset.
                            if (d_cnt == chkNum) {
                                //現在行のバイトと比較する
                                if ((checkCDatas[0].dt[Offset + i] & wkMask[j]) == wkMask[j]) result = true;
                                return result;
                            }
                        }
                    }
                }
            }
            return result;
        }

        //ファイルオフセット位置とビットマスクから値を取得する
        //正数／負数変換は行わない
        //用途は、ラベル、サブルーチン指標表示
        //mask内容を確認し、1ビット目以上を左1開始で、該当するバイト位置から値を読み取る
        private long getMaskToValue(int Offset, int prgSize, string mask, string fID, bool minusFlag) {
            // Gathers the data bits under the set bits of mask into one integer, highest mask bit
            // of the first byte first, so the masked bits need not be contiguous. With minusFlag
            // the first gathered bit is a two's complement sign bit. A mask whose byte length is
            // not prgSize*2+2 yields 0; fID is not read.
            byte[] wkMask = new byte[8];                //ビットマスクテンポラリ
            long val;                                   //戻り値となる取得値
            byte wkHex;                                 //ビットマスクテンポラリ
            bool chk_flg;                               //判定可否フラグ
            int d_cnt;                                  //ループ制御用
           
           string SWkStr;
           string SWkByte;
           //ビットマスクテンポラリ配列
            wkMask[0] = 128;
            wkMask[1] = 64;
            wkMask[2] = 32;
            wkMask[3] = 16;
            wkMask[4] = 8;
            wkMask[5] = 4;
            wkMask[6] = 2;
            wkMask[7] = 1;

            val = 0;
            chk_flg = false;
            d_cnt = 0;
            //対象の値を検索する
            int LWkLen = prgSize * 2 + 2;
            SWkStr = mask;
            //マスク情報のビット数チェック
            if (LWkLen == LenB(SWkStr)) {
                for (int i = 0; i < prgSize; i++) {
                    SWkByte = "&H0" + MidB(SWkStr, i * 2 + 3, 2);
                    wkHex = strToByte(SWkByte);
                    for (int j = 0; j < 8; j++) {
                        //対象のビット位置の場合だけ処理する
                        if ((wkHex & wkMask[j]) == wkMask[j]) {
                            d_cnt = d_cnt + 1;
                            // Each masked bit shifts the result left and adds the data bit: mask
                            // "&H0F80" over data 05 80 gathers 0,1,0,1 and then 1, giving 11 from
                            // five bits.
                            val = val * 2;
                            if ((checkCDatas[0].dt[Offset + i] & wkMask[j]) == wkMask[j]) {
                                // A set leading bit under minusFlag is left out of the sum and
                                // only recorded, so the remaining bits form the magnitude before
                                // the sign correction below.
                                if (minusFlag && d_cnt == 1) {
                                    //先頭の場合は\[80000001]を加算する為にフラグを立てる
                                    chk_flg = true;
                                } else {
                                    val = val + 1;
                                }
                            }
                        }
                    }
                }
            }
            // The sign correction subtracts 2^(d_cnt-1): bits 1011 give 011 = 3, then 3 - 8 = -5,
            // the 4-bit two's complement value. A single masked bit that is set returns 1 instead.
            if (chk_flg) {
                //先頭が0判定の場合は、\[80000001]表記
                if (d_cnt == 1) {
                    val = 1;
                } else {
                    long lWkChc = 1;
                    for (int i = 2; i <= d_cnt; i++) {
                        lWkChc = lWkChc * 2;
                    }
                    val = val - lWkChc;
                }
            }
            return val;
        }

        //値をデータ倍率で割り、表示用の文字列にする
        private string getDispValue(string fID, long val) {

            // Finds the format for fID and scales val by its dataScale: scale 1 gives the integer
            // text, any other nonzero scale gives val / scale through double (1234 with scale 100
            // gives 12.34), and scale 0 gives "0". An unknown fID returns an empty string. Both
            // conversions use the current culture's number format.
            string result = "";
            //プログラム情報を調べ、マスクにデータを設定する
            for (int i = 0; i < programmingTbl.FormatTbl.Count; i++) {
                //フォーマット情報をひろいながら、該当IDが無いかを調べる
                if (fID == programmingTbl.FormatTbl[i].FmtID) {
                    //データ倍率をセッティングする
                    if (programmingTbl.FormatTbl[i].dataScale == 1) {
                        result = val.ToString();
                    } else if (programmingTbl.FormatTbl[i].dataScale != 0) {
                        result = ((double)val / programmingTbl.FormatTbl[i].dataScale).ToString();
                    } else {
                        result = "0";
                    }
                    break;
                }
            }
            return result;
        }
        //byte型変換処理↓↓↓
        //strを変換する(&H付きは16進数)
        public byte strToByte(string str) {
            // Text starting with "&H" is parsed as hex and anything else as decimal; an empty
            // string, null (through the caught exception) and text that does not parse or fit in a
            // byte, such as "&H100", all return 0.
            byte result = 0;
            try
            {
                if (str != "")
                {
                    if (str.StartsWith("&H"))
                        result = byte.Parse(str.Substring(2), NumberStyles.HexNumber);
                    else
                        result = byte.Parse(str);
                }

            }
            catch (Exception ex)
            {
                return result;
            }
            return result;
        }

        //short型変換処理↓↓↓
        //strを変換する(&H付きは16進数)
        public Int16 strToShort(string str)
        {
            // Same rules as strToByte for a 16-bit value; hex text such as "&HFFFF" parses to -1,
            // and any failure returns 0.
            short result = 0;
            try
            {
                if (str != "")
                {
                    if (str.StartsWith("&H"))
                        result = short.Parse(str.Substring(2), NumberStyles.HexNumber);
                    else
                        result = short.Parse(str);
                }
            }
            catch (Exception ex)
            {
                return result;
            }
            return result;
        }

        //int型変換処理↓↓↓
        //strを変換する(&H付きは16進数)
        public int strToInt(string str) {
            // Same rules as strToByte for a 32-bit value; a ValMask pair like "&HC1" gives 193,
            // and "&H" alone fails to parse and returns 0.
            int result = 0;
            try {
                if (str != "") {
                    if (str.StartsWith("&H"))
                        result = int.Parse(str.Substring(2), NumberStyles.HexNumber);
                    else
                        result = int.Parse(str);
                }
            }
            catch (Exception ex)
            {
                return result;
            }
            return result;
        }

        //long型変換処理↓↓↓
        //strを変換する(&H付きは16進数)
        public long strToLong(string str)
        {
            // Same rules as strToByte for a 64-bit value; any parse failure or overflow returns 0.
            long result = 0;
            try
            {
                if (str != "")
                {
                    if (str.StartsWith("&H"))
                        result = long.Parse(str.Substring(2), NumberStyles.HexNumber);
                    else
                        result = long.Parse(str);
                }
            }
            catch (Exception ex)
            {
                return result;
            }
            return result;
        }

        //---------------------
        //2進数⇒10進数コンバートを行う。
        //基本10進数⇒2進数変換を利用する為、
        //2進数⇒16進数⇒10進数の経路を辿る必要がある為、MOTORMAIDの共通関数を使用する
        //変換が面倒なため、必要なバイト数に変換ではなく、マイナス判定として切替え
        //判定対象はビット数のいずれの場合でも、一致すれば24ビット目を評価する
        //int byte $\[80]
        //short word $\[8000]
        //integer long $\[80000000]
        //---------------------
        public int BinToDec(string Bin, int sz) {
            // Sums the last sz*8 characters of Bin as binary digits (each "1" at distance i from
            // the end adds 2^i), then reads the result as a signed value of sz bytes. The sign is
            // taken from character 25, 17 or 1, which is the top bit of the low byte, low word or
            // whole value of a 32-character string. A size other than 1, 2 or 4 returns 0.
            int result = 0;
            double shtFullBit = 0;
            sbyte spbyte = 0;
            short spword = 0;

            for (short i = 0; i <= sz * 8 - 1; i++) {
                if (Mid(Bin, (StringLen(Bin) - i), 1) == "1") { shtFullBit = shtFullBit + Math.Pow(2, i); }
            }

            switch (sz) {
                case 1:
                    // E.g. a 32-character string whose last eight characters are all "1" has
                    // character 25 set, so sz 1 gives 255 - 256 = -1.
                    if (Mid(Bin, 25, 1) == "0") {
                        spbyte = (sbyte)shtFullBit;
                    } else {
                        spbyte = (sbyte)(shtFullBit - Math.Pow(2, 8));
                    }
                    result = spbyte;
                    break;
                case 2:
                    // A 1 at character 17 makes the low 16 bits negative, e.g. a sum of 0x8000
                    // gives 32768 - 65536 = -32768.
                    if (Mid(Bin, 17, 1) == "0")
                    {
                        spword = (short)shtFullBit;
                    }
                    else
                    {
                        spword = (short)(shtFullBit - Math.Pow(2, 16));
                    }
                    result = spword;
                    break;
                case 4:
                    // For 4 bytes the first character is the sign bit, and 2^32 is subtracted from
                    // the sum when it is not "0".
                    if (Mid(Bin, 1, 1) == "0") {
                        result = (int)shtFullBit;
                    } else {
                        result = (int)(shtFullBit - Math.Pow(2, 32));
                    }
                    break;
                default:
                    result = 0;
                    break;
            }

            return result;
        }

        //short 変換ルーチン
        public bool CheckCSht(string str, out short osht) {
            // short.Parse in the current culture; any exception, including overflow and null,
            // returns false with osht set to 0.
            try {
                osht = short.Parse(str);
            }
            catch (Exception ex)
            {
                osht = 0;
                return false;
            }
            return true;
        }

        //doubleかの判定ルーチン
        public bool CheckCDbl(string str, out double odbl) {
            // TryParse failure returns false with odbl set to 0; the value uses the current
            // culture's number format.
            try {
                if (!double.TryParse(str, out odbl))
                {
                    odbl = 0;
                    return false;
                }
            }
            catch (Exception ex)
            {
                odbl = 0;
                return false;
            }
            return true;
        }

        //intに変換できるかどうか
        public bool CheckCInt(string str, out int oint)
        {
            // Same pattern as CheckCSht for int: any exception gives false and 0.
            try
            {
                oint = int.Parse(str);
            }
            catch (Exception ex)
            {
                oint = 0;
                return false;
            }
            return true;
        }

        //CheckCLng(str, ref x)等の呼出に合わせ、引数は４通りになります。
        //long値へ変換できるかどうかを可否だけ判定する
        public bool CheckCLng(string str, out long olg) {
            // The error number is discarded; the result is a plain long.Parse check.
            int dd;
            return CheckCLng(str, out olg, out dd);
        }

        //intの値に倍率をかけてlongに変換できるかどうか
        public bool CheckCLng(string str, int scl, out long olg) {
            // The error number is discarded; scl multiplies the parsed value before the long
            // check.
            int dd;
            return CheckCLng(str, scl, out olg, out dd);
        }

        //倍率をかけた値がlongに変換できるかどうか(エラー番号付き)
        public bool CheckCLng(string str, int scl, out long olg, out int errno) {
            // A nonzero scl parses str as a double, multiplies it and hands the double's text to
            // the long check, so "2.5" with scl 10 gives 25 while "2.25" gives 22.5, which does
            // not parse as a long and returns false with errno 0. A scl of 0 skips scaling and
            // checks str directly.
            errno = 0;
            if (0 != scl)
            {
                double d;
                //値型チェック
                bool retval = CheckCDbl(str, out d);
                if (false == retval)
                {
                    olg = 0;
                    return false;
                }

                d = d * scl;
                str = d.ToString();
            }
            else
                olg = 0;
            return CheckCLng(str, out olg, out errno);
        }

        //long型long値へ変換できるかどうかを可否だけ判定する
        public bool CheckCLng(string str, out long olg, out int errno)
        {
            // Overflow is the only failure that sets errno, to 6; any other parse failure returns
            // false with errno 0, and olg is 0 on every failure.
            errno = 0;
            try
            {
                olg = long.Parse(str);
            }
            catch (OverflowException ex)
            {
                errno = 6;
                olg = 0;
                return false;
            }
            catch (Exception ex)
            {
                olg = 0;
                return false;
            }
            return true;
        }



        //VB標準のLenB関数(バイト数を返す)
        public int LenB(string checkStr) {
            // Byte length under EncodingInv, which the mask readers compare with CodeSize*2+2
            // before slicing.
            return EncodingInv.GetByteCount(checkStr);
        }

        //VB標準のMidB関数(バイト位置で部分文字列を取得する)
        public string MidB(string checkStr, int startPoint, int sz) {
            // startPoint is 1-based in bytes, so MidB(s, 3, 2) returns bytes 3 and 4; a range past
            // the end of the encoded bytes throws, which is why the mask readers check LenB first.
            string result;
            Encoding sjis2 = EncodingInv;
            byte[] sjisBytes = sjis2.GetBytes(checkStr);
            result = sjis2.GetString(sjisBytes, startPoint - 1, sz);
            return result;
        }

        //フォームのleft関数
        public string Left(string stTarget, int iLength) {
            //引数に検索開始位置の制限を実施
            if (iLength <= stTarget.Length) {
                // A length longer than the string returns the whole string; a negative length
                // throws from Substring.
                return stTarget.Substring(0, iLength);
            } else {
                return stTarget;
            }
        }

        //フォームのmid関数
        public string Mid(string stTarget, int iStart) {
            //引数に検索開始位置の制限を実施
            if (iStart <= stTarget.Length) {
                // iStart is 1-based, so Mid("#12", 2) gives "12"; a start past the end gives an
                // empty string.
                return stTarget.Substring(iStart - 1);
            } else {
                return string.Empty;
            }
        }

        //フォームのmid関数
        public string Mid(string stTarget, int iStart, int iLength) {
            //引数に検索開始位置の制限を実施
            if (iStart <= stTarget.Length) {
                // A length that runs past the end is cut to the end, e.g. Mid("&HC1", 3, 2) gives
                // "C1" and Mid("&HC", 3, 2) gives "C".
                if (iStart + iLength - 1 <= stTarget.Length) {
                    return stTarget.Substring(iStart - 1, iLength);
                } else {
                    return stTarget.Substring(iStart - 1);
                }
            } else {
                return string.Empty;
            }
        }

        //フォームのright関数
        public string Right(string stTarget, int iLength) {
            // A length longer than the string returns the whole string.
            if (iLength <= stTarget.Length) {
                return stTarget.Substring(stTarget.Length - iLength);
            } else {
                return stTarget;
            }
        }

        //文字列の長さを返す(nullは0)
        public int StringLen(string stTarget) {
            // A null string counts as length 0, so BinToDec sees no digits in it.
            if (stTarget == null) return 0;
            return stTarget.Length;
        }
    }
}
