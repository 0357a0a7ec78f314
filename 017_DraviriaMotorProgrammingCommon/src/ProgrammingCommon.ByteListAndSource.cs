/*
 * Converts a program between its in-memory tables and the byte image exchanged with a motor
 * device, and turns an uploaded program into CSV text. PrgCodeDataToByteList builds the download
 * image in three parts: a fixed 96-byte header, a variable area whose limit depends on
 * CodeDataSizeMax, and the code bytes. It then writes two checksums computed over the finished
 * list. ByteListToPrgCodeData walks the same layout to rebuild a PrgCodeDataTbl from uploaded
 * bytes. Both read endianness, field sizes and area limits from the shared programmingTbl
 * settings, and swap byte order when host and device disagree. ReversedSource fills one grid per
 * task of ULPrgCodeData and joins the header, the grids and the variable tables into one string.
 */
#region using

using System;
using System.IO;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using Draviria.MotorProgrammingCommon;
using Microsoft.VisualBasic;
using Draviria.MotorProgrammingCommon.Properties;

#endregion

#region namespace

/// <summary>
/// モータプログラミング共通処理
/// </summary>
namespace Draviria.MotorProgrammingCommon
{
    #region 構造

    /// <summary>
    /// タスク共通処理のデータを扱う
    /// </summary>
    public partial class ProgrammingCommon
    {
        #region struct

        /// <summary>
        /// OSバージョン情報用
        /// </summary>
        public struct OSVERSIONINFO
        {
            /// <summary>
            /// GetVersionEx
            /// </summary>
            public int dwOSVersionInfoSize;
            /// <summary>
            /// VERSION
            /// </summary>
            public int dwMajorVersion;
            /// <summary>
            /// REVISION
            /// </summary>
            public int dwMinorVersion;
            /// <summary>
            /// BUILDNUMBER
            /// </summary>
            public int dwBuildNumber;
            /// <summary>
            /// OSVERSIONINFO
            /// </summary>
            public int dwPlatformId;
            /// <summary>
            /// OSVERSIONINFO
            /// </summary>
            public char[] szCSDVersion;

            /// <summary>
            /// Arrays in a struct start out null, so Initialize must run before szCSDVersion is
            /// used; it allocates 128 chars.
            /// </summary>
            public void Initialize()
            {
                szCSDVersion = new char[128];
            }

        }   // OSVERSIONINFO

        /// <summary>
        /// TASKLOCALBASESTRUCT
        /// </summary>
        public struct tlb
        {
            public byte[] b; //	Currently active locked base TLS slots (8 bits).

            /// <summary>
            /// As with OSVERSIONINFO, b stays null until Initialize allocates its 4 bytes.
            /// </summary>
            public void Initialize()
            {
                b = new byte[4];
            }

        }   // tlb

        /// <summary>
        /// TASKLOCAL:
        /// </summary>
        public struct tl
        {
            public int l;	//	Current operational locked base TLS slot. 
        }   // tl

        /// <summary>
        /// ペア情報
        /// </summary>
        private struct PairPrgInfo
        {
            public Int16 PrgID;

        }   // PairPrgInfo

        /// <summary>
        /// プログラム情報テーブル
        /// </summary>
        public struct PrgCodeInfoTbl
        {
            public String PrgName;                          // プログラム選択番号(TextBoxのName)
            public String PrgNum;                           // プログラム番号
            public String ToolName;                         // ツール名
            public String ToolVer;                          // ツールバージョン
            public String EdStartTime;                      // 編集開始日時
            public String EdRenewTime;                      // プログラム編集終了日時
            public String DeviceType;                       // 機器タイプ名
            public Int32 prgSize;                           // プログラムサイズ
            public Int16 PrgLine;                           // プログラム行数
            public UInt16 DataSum;                          // チェックサム（変数部分）
            public UInt16 CodeSum;                          // チェックサム（コード部分）
            public String SaveTime;                         // プログラム情報保存日時
            public UInt16 TaskNum;  // 同時実行数
        }   // PrgCodeInfoTbl

        #endregion

        /// <summary>
        /// プログラムクラスに格納されている情報からダウンロードデータを作成します。
        /// </summary>
        /// <param name="target"></param>
        /// <returns></returns>
        public List<Byte> PrgCodeDataToByteList(PrgCodeDataTbl target)
        {
            // The header is 16+4+12+12+14+14+16+4+2+2 = 96 bytes, the same size
            // ByteListToPrgCodeData checks for. If a value size is not 2, 4 or 8, or a code block
            // cannot be swapped in 4-byte groups, the list is cleared and returned empty.
            List<Byte> rtnList = new List<Byte>();
            Byte[] b;

            int i = 0;

            // 制御データ作成
            // プログラム名
            for (i = 0; i < 16; i++)
            {
                // Text fields are copied up to their fixed width and padded with spaces (0x20).
                // Longer input is cut, so a 20-byte name keeps only its first 16 bytes.
                if (i < target.PrgNameB.Length)
                {
                    rtnList.Add(target.PrgNameB[i]);
                }
                else
                {
                    rtnList.Add((Byte)0x20);
                }
            }
            // プログラム番号
            for (i = 0; i < 4; i++)
            {
                if (i < target.PrgNumB.Length)
                {
                    rtnList.Add(target.PrgNumB[i]);
                }
                else
                {
                    rtnList.Add((Byte)0x20);
                }
            }
            // ツール名
            for (i = 0; i < 12; i++)
            {
                if (i < target.ToolNameB.Length)
                {
                    rtnList.Add(target.ToolNameB[i]);
                }
                else
                {
                    rtnList.Add((Byte)0x20);
                }
            }
            // ツールバージョン
            for (i = 0; i < 12; i++)
            {
                if (i < target.ToolVerB.Length)
                {
                    rtnList.Add(target.ToolVerB[i]);
                }
                else
                {
                    rtnList.Add((Byte)0x20);
                }
            }
            // 編集開始日時
            for (i = 0; i < 14; i++)
            {
                if (i < target.EdStartTimeB.Length)
                {
                    rtnList.Add(target.EdStartTimeB[i]);
                }
                else
                {
                    rtnList.Add((Byte)0x20);
                }
            }
            // プログラム編集終了日時
            for (i = 0; i < 14; i++)
            {
                if (i < target.EdRenewTimeB.Length)
                {
                    rtnList.Add(target.EdRenewTimeB[i]);
                }
                else
                {
                    rtnList.Add((Byte)0x20);
                }
            }
            // 機器タイプ名
            for (i = 0; i < 16; i++)
            {
                if (i < target.DeviceTypeB.Length)
                {
                    rtnList.Add(target.DeviceTypeB[i]);
                }
                else
                {
                    rtnList.Add((Byte)0x20);
                }
            }
            // プログラムサイズ
            b = (Byte[])target.prgSizeB.Clone();
            // The clone keeps target.prgSizeB unchanged, because CheckReverseEndian reverses the
            // array in place. Numeric fields are padded with zeros, not spaces.
            CheckReverseEndian(b);
            for (i = 0; i < 4; i++)
            {
                if (i < b.Length)
                {
                    rtnList.Add(b[i]);
                }
                else
                {
                    rtnList.Add((Byte)0);
                }
            }
            // プログラム行数
            b = (Byte[])target.PrgLineB.Clone();
            CheckReverseEndian(b);
            for (i = 0; i < 2; i++)
            {
                if (i < b.Length)
                {
                    rtnList.Add(b[i]);
                }
                else
                {
                    rtnList.Add((Byte)0);
                }
            }
            // チェックサム（コード部分）
            b = System.BitConverter.GetBytes(target.CodeSum);
            // GetBytes gives host order, and b[1 - i] writes the two bytes swapped. These bytes
            // land at offsets 94–95 (word 47) and are overwritten further down by the checksum
            // computed over the whole list.
            for (i = 0; i < 2; i++)
            { // 反対の順に格納
                if (i < b.Length)
                    rtnList.Add(b[1 - i]);
                else
                    rtnList.Add(0x00);
            }

            // 変数部分データ作成

            int num;
            int j;
            // The variable area limit is 156 bytes when CodeDataSizeMax is at most 6144, otherwise
            // 412. Upload parsing uses the same rule, so both directions depend on the same
            // CodeDataSizeMax.
            int dataMaxSize = 0;
            if (!(programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax > 6 * 1024))
            {
                dataMaxSize = 78 * 2;
            }
            else
            {
                dataMaxSize = 206 * 2;
            }
            int checkSize = 0;
            // checkSize counts the bytes written to the variable area. A value that would pass
            // dataMaxSize ends only the current group, so a later group with a smaller size can
            // still be written.
            for (i = 0; i < target.UDatas.Count; i++)
            {
                for (num = 0; num < target.UDatas[i].dt.Count; num++)
                {
                    if (dataMaxSize < checkSize + target.UDatas[i].size)
                    {
                        break;
                    }

                    // Only 2-, 4- and 8-byte values are supported; any other size abandons the
                    // whole image.
                    int size = target.UDatas[i].size; // 変数バイト数
                    switch (size)
                    {
                        case 2:
                            b = BitConverter.GetBytes((Int16)target.UDatas[i].dt[num]);
                            break;

                        case 4:
                            b = BitConverter.GetBytes((Int32)target.UDatas[i].dt[num]);
                            break;

                        case 8:
                            b = BitConverter.GetBytes((Int64)target.UDatas[i].dt[num]);
                            break;

                        default:
                            rtnList.Clear();
                            return rtnList;
                    }
                    // Each value is converted in host order, then reversed if the device's
                    // endianness differs.
                    CheckReverseEndian(b);
                    for (j = 0; j < size; j++)
                    {
                        if (j < b.Length)
                        {
                            rtnList.Add(b[j]);
                        }
                        else
                        {
                            rtnList.Add((Byte)0);
                        }
                    }
                    checkSize += size;
                }
            }

            // 予約 = Work data
            int iWorkDataSum = programmingTbl.ProgramSettingTbl.programTask.WorkData.Size * programmingTbl.ProgramSettingTbl.programTask.WorkData.Count;
            // The work area is written as Size × Count zero bytes and is not checked against
            // dataMaxSize. For example, Size 2 and Count 3 give six zero bytes.
            for (i = 0; i < iWorkDataSum; i++)
            {
                rtnList.Add(0x00);
            }
            checkSize += iWorkDataSum;

            // 実行パターン数
            b = System.BitConverter.GetBytes((Int16)target.TaskNum);
            CheckReverseEndian(b);
            for (j = 0; j < 2; j++)
            {
                if (j < b.Length)
                    rtnList.Add(b[j]);
                else
                    rtnList.Add((Byte)0);
            }
            checkSize += 2;

            // エントリポイントデータ
            for (i = 0; i < target.EntryPointDatas.Count; i++)
            {
                // Entry points stop once the next one would push the variable area past
                // dataMaxSize.
                if (dataMaxSize < checkSize + programmingTbl.ProgramSettingTbl.programTask.EntryPoint.size)
                {
                    break;
                }

                int size = programmingTbl.ProgramSettingTbl.programTask.EntryPoint.size; // 変数バイト数
                switch (size)
                {
                    case 2:
                        b = BitConverter.GetBytes((Int16)target.EntryPointDatas[i]);
                        break;

                    case 4:
                        b = BitConverter.GetBytes((Int32)target.EntryPointDatas[i]);
                        break;

                    case 8:
                        b = BitConverter.GetBytes((Int64)target.EntryPointDatas[i]);
                        break;

                    default:
                        rtnList.Clear();
                        return rtnList;
                }
                CheckReverseEndian(b);
                for (j = 0; j < size; j++)
                {
                    if (j < b.Length)
                    {
                        rtnList.Add(b[j]);
                    }
                    else
                    {
                        rtnList.Add((Byte)0);
                    }
                }
                checkSize += size;
            }

            int iLength;
            iLength = 0;
            // In the large layout, each task slot left unused up to TaskMax gets two zero bytes,
            // while checkSize advances by EntryPoint.size per slot. With TaskMax 8 and 3 entry
            // points, 5 slots add 10 zero bytes.
            if (programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax > 6 * 1024)
            {
                iLength = programmingTbl.ProgramSettingTbl.programTask.TaskMax - target.EntryPointDatas.Count;
                for (i = 0; i < iLength; i++)
                {
                    rtnList.Add((Byte)0);
                    rtnList.Add((Byte)0);
                }
                checkSize += programmingTbl.ProgramSettingTbl.programTask.EntryPoint.size * iLength;
            }
            else
            {
                // In this branch dataMaxSize is always 156. The area is padded with zeros up to
                // byte 148 of the variable area, so checkSize 140 adds 8 bytes.
                if (dataMaxSize == 156)
                {
                    //EntryPointが4個未満の場合、0x00が入らないので、148バイト目まで0x00で埋める。
                    if (checkSize < 148)
                    {
                        for (i = checkSize; i < 148; i++)
                        {
                            rtnList.Add(0x00);
                            checkSize++;
                        }
                    }
                }
            }

            // パスワードサイズ
            if (!(dataMaxSize < checkSize + programmingTbl.ProgramSettingTbl.programTask.PassWord.Size))
            {
                for (i = 0; i < programmingTbl.ProgramSettingTbl.programTask.PassWord.Size; i++)
                {
                    rtnList.Add(0x00);
                }
            }
            checkSize += programmingTbl.ProgramSettingTbl.programTask.PassWord.Size;

            // 予約
            for (i = 0; i < 2; i++)
            {
                rtnList.Add(0x00);
                checkSize++;
            }

            // データチェックサム
            b = System.BitConverter.GetBytes((UInt16)target.DataSum);
            for (i = 0; i < 2; i++)
            {
                if (i < b.Length)
                {
                    rtnList.Add(b[i]);
                }
                else
                {
                    rtnList.Add(0x00);
                }
                checkSize++;
            }


            // コード部分データ作成

            // 指定されているプログラムIDに対応する各プログラムデータからデータを作る
            foreach (CodeData cd in target.CDatas)
            {
                // The bytes are copied into a new list because the swap hands back a new list
                // through ref. cd.dt itself is never reordered.
                List<Byte> codeBytes = new List<Byte>(cd.dt);
                if (!CheckReverseEndian(ref codeBytes, 4))
                {
                    rtnList.Clear();
                    return rtnList;
                }
                rtnList.AddRange(codeBytes);
            }

            // The header fills words 0–47. With a 78-word variable area at words 48–125 and
            // reserved word 126, the data checksum sits at word 127. With 206 words it sits at
            // word 255.
            int iChckDataMaxBytes = 0; // データチェックサムの位置（ワード単位）
            if (!(programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax > 6 * 1024))
            {
                iChckDataMaxBytes = 127;
            }
            else
            {
                iChckDataMaxBytes = 255;
            }
            Byte[] bDtChkSum = new Byte[2];
            int iCtrlDataSum = 0x00;
            int iCodeDataSum = 0x00;
            // Each 16-bit word is read in device order and added up. Words 48 to iChckDataMaxBytes
            // - 1 go to the data sum. Every other word except 47 and iChckDataMaxBytes goes to the
            // code sum. A trailing odd byte is not counted.
            for (i = 0; i < (rtnList.Count / 2); i++)
            {
                if ((47 + 1) <= i &&   // 変数部分のデータ
                    i < iChckDataMaxBytes)
                {
                    bDtChkSum[0] = rtnList[i * 2];
                    bDtChkSum[1] = rtnList[(i * 2) + 1];
                    CheckReverseEndian(bDtChkSum);
                    iCtrlDataSum += System.BitConverter.ToInt16(bDtChkSum, 0);
                }
                else
                {
                    if (!(i == 47 ||   // チェックサム部分を除く
                          i == iChckDataMaxBytes))
                    {
                        bDtChkSum[0] = rtnList[i * 2];
                        bDtChkSum[1] = rtnList[(i * 2) + 1];
                        CheckReverseEndian(bDtChkSum);
                        iCodeDataSum += System.BitConverter.ToInt16(bDtChkSum, 0);
                    }
                }
            }
            // チェックサム（コード部分）
            bDtChkSum = System.BitConverter.GetBytes((UInt16)iCodeDataSum);
            CheckReverseEndian(bDtChkSum);
            rtnList[(47 * 2) + 0] = bDtChkSum[0];
            rtnList[(47 * 2) + 1] = bDtChkSum[1];
            // データチェックサム
            bDtChkSum = System.BitConverter.GetBytes((UInt16)iCtrlDataSum);
            CheckReverseEndian(bDtChkSum);
            if (!(programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax > 6 * 1024))
            {
                rtnList[(iChckDataMaxBytes * 2) + 0] = bDtChkSum[0];
                rtnList[(iChckDataMaxBytes * 2) + 1] = bDtChkSum[1];
            }
            else
            {
                rtnList[(iChckDataMaxBytes * 2) + 0] = bDtChkSum[0];
                rtnList[(iChckDataMaxBytes * 2) + 1] = bDtChkSum[1];
            }

            #region H13.8.15 Added; LogFile Output Support
            //---------------------
            // ファイル出力
            //---------------------
            if (this.EzSQLogFlag == 1)
            {
                // When EzSQLogFlag is 1, the image is written as a hex dump of 16 bytes per line,
                // replacing any earlier file of this name in outputPath.
                string sLogFile = outputPath + "ProgrammingCommon.DownloadData.log";
                StreamWriter sLogWriter = new StreamWriter(sLogFile, false, EncodingLog);
                sLogWriter.WriteLine("Download data");
                string strWrite = "";
                string strTmp = "";
                for (i = 0; i <= rtnList.Count - 1; i++)
                {
                    // Conversion.Hex drops leading zeros, so one-digit results are padded; 0x0A is
                    // written as "0A ".
                    strTmp = Conversion.Hex(rtnList[i]);
                    if (Strings.Len(strTmp) == 1)
                        strWrite = strWrite + "0" + strTmp + " ";
                    else if (Strings.Len(strTmp) == 0)
                        strWrite = strWrite + "00" + " ";
                    else
                        strWrite = strWrite + strTmp + " ";

                    if ((i + 1) % 16 == 0)
                    {
                        sLogWriter.WriteLine(strWrite);
                        strWrite = "";
                    }
                }
                // This writes the last partial line; when the count is a multiple of 16 it writes
                // an empty line.
                sLogWriter.WriteLine(strWrite);
                sLogWriter.Close();
            }
            #endregion

            return rtnList;
        }

        /// <summary>
        /// バイト配列をエンディアンの矛盾のない配列に変換します
        /// </summary>
        /// <param name="bytes">バイト配列</param>
        /// <returns>バイト配列</returns>
        public Byte[] CheckReverseEndian(byte[] bytes)
        {
            // Reverses the whole array in place when host and device endianness differ, and
            // returns the same array. For example, GetBytes(0x01020304) on a little-endian host
            // gives 04 03 02 01, which becomes 01 02 03 04 for a big-endian device.
            if (BitConverter.IsLittleEndian != programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian)
            {//PCのビットオーダが機器と矛盾する場合のビットオーダを反転する
                Array.Reverse(bytes);
            }
            return bytes;
        }

        /// <summary>
        /// バイナリコードリストをエンディアンの矛盾のない配列に変換します
        /// </summary>
        /// <param name="oTargetList">List:バイナリコードリスト</param>
        /// <param name="iCutNum">Integer: 切り取りバイト数</param> 
        /// <returns></returns><remarks></remarks>
        private bool CheckReverseEndian<T>(ref List<T> oTargetList, int iCutNum)
        {
            // When no swap is needed, the list is left as it is and true is returned; otherwise
            // ReverseEndian decides.
            if (BitConverter.IsLittleEndian != programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian)
            {//PCのビットオーダが機器と矛盾する場合のビットオーダを反転する
                return ReverseEndian(ref oTargetList, iCutNum);
            }
            return true;
        }

        /// <summary>
        /// バイナリコードリストのエンディアンを反転させます
        /// </summary>
        /// <param name="oTargetList">List:バイナリコードリスト</param>
        /// <param name="iCutNum">Integer: 切り取りバイト数</param>
        /// <returns></returns><remarks></remarks>
        private bool ReverseEndian<T>(ref List<T> oTargetList, int iCutNum)
        {
            // Reverses each run of iCutNum elements, so 1..8 with iCutNum 4 becomes 4 3 2 1 8 7 6
            // 5. A length that is not a multiple of iCutNum returns false and leaves the caller's
            // list alone. An empty list returns true, and iCutNum 0 throws DivideByZeroException
            // at the modulo.
            int cnt = 0;
            List<T> tmpList = new List<T>();
            List<T> rtnList = new List<T>();
            foreach (T b in oTargetList)
            {
                tmpList.Add(b);
                cnt++;
                if (cnt % iCutNum == 0)
                {
                    tmpList.Reverse();
                    rtnList.AddRange(tmpList);
                    tmpList.Clear();
                    cnt = 0;
                }
            }
            if (tmpList.Count != 0)
            {
                return false;
            }
            // The caller's variable is pointed at a new list rather than changed in place.
            oTargetList = rtnList;
            return true;
        }

        /// <summary>
        /// アップロードで受信したデータをプログラムクラスに入れます。
        /// </summary>
        /// <param name="target"></param>
        /// <returns></returns>
        public PrgCodeDataTbl ByteListToPrgCodeData(List<Byte> target)
        {
            Int32 n_DataSize;
            // Reads the layout that PrgCodeDataToByteList writes. It returns null when the data is
            // too short, a field size is not 2, 4 or 8, there are fewer entry points than
            // patterns, or a code block runs past the end.
            PrgCodeDataTbl rtnData = new PrgCodeDataTbl();

            #region H13.8.15 Added; LogFile Output Support
            //---------------------
            // ファイル出力
            //---------------------
            // アップロードデータのログを取る
            if (this.EzSQLogFlag == 1)
            {
                // Logging works as in the download: the received bytes are dumped 16 per line,
                // replacing any earlier file.
                string sLogFile = outputPath + "ProgrammingCommon.UploadData.log";
                StreamWriter sLogWriter = new StreamWriter(sLogFile, false, EncodingLog);
                sLogWriter.WriteLine("Upload data");
                string strWrite = "";
                string strTmp = "";
                for (int i = 0; i <= target.Count - 1; i++)
                {
                    strTmp = Conversion.Hex(target[i]);
                    if (Strings.Len(strTmp) == 1)
                        strWrite = strWrite + "0" + strTmp + " ";
                    else if (Strings.Len(strTmp) == 0)
                        strWrite = strWrite + "00" + " ";
                    else
                        strWrite = strWrite + strTmp + " ";

                    if ((i + 1) % 16 == 0)
                    {
                        sLogWriter.WriteLine(strWrite);
                        strWrite = "";
                    }
                }
                sLogWriter.WriteLine(strWrite);
                sLogWriter.Close();
            }
            #endregion

            #region ------ VERを判断し処理を追加 
            /***********************************
             *   制御データ部分 
             ***********************************/

            // 制御データ部分のサイズに満たない場合
            if (target.Count < 16 + 4 + 12 + 12 + 14 + 14 + 16 + 4 + 2 + 2)
            {
                rtnData = null;
                return null;
            }

            // start is the read offset; the length check above guarantees the 96 header bytes
            // exist.
            int start = 0;
            // プログラム名
            for (int i = 0; i < 16; i++)
            {
                // Header bytes are copied raw into the byte arrays of rtnData, so text fields keep
                // their space padding.
                rtnData.PrgNameB[i] = target[start + i];
            }
            start += 16;

            // プログラム番号
            for (int i = 0; i < 4; i++)
            {
                rtnData.PrgNumB[i] = target[start + i];
            }
            start += 4;

            // ツール名
            for (int i = 0; i < 12; i++)
            {
                rtnData.ToolNameB[i] = target[start + i];
            }
            start += 12;

            // ツールバージョン
            for (int i = 0; i < 12; i++)
            {
                rtnData.ToolVerB[i] = target[start + i];
            }
            start += 12;

            // 編集開始日時
            for (int i = 0; i < 14; i++)
            {
                rtnData.EdStartTimeB[i] = target[start + i];
            }
            start += 14;

            // プログラム終了日時
            for (int i = 0; i < 14; i++)
            {
                rtnData.EdRenewTimeB[i] = target[start + i];
            }
            start += 14;

            // 機器タイプ名
            for (int i = 0; i < 16; i++)
            {
                rtnData.DeviceTypeB[i] = target[start + i];
            }
            start += 16;

            // プログラムサイズ
            for (int i = 0; i < 4; i++)
            {
                rtnData.prgSizeB[i] = target[start + i];
            }
            // For big-endian devices the bytes are reversed before ToInt32 reads them. The
            // reversed order stays in rtnData.prgSizeB. n_DataSize is the code byte total that
            // sizes the last task below.
            if (programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian == false)
            {
                Array.Reverse(rtnData.prgSizeB);
            }
            Byte[] bytes = (Byte[])rtnData.prgSizeB.Clone();
            n_DataSize = System.BitConverter.ToInt32(bytes, 0);
            start += 4;

            // プログラム行数
            for (int i = 0; i < 2; i++)
            {
                rtnData.PrgLineB[i] = target[start + i];
            }
            start += 2;
            if (programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian == false)
            {
                Array.Reverse(rtnData.PrgLineB);
            }

            // チェックサム（コード部分）
            Byte[] byteCode = new Byte[2];
            byteCode[0] = target[start];
            byteCode[1] = target[start + 1];
            if (programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian == false)
            {
                Array.Reverse(byteCode);
            }

            // The code checksum comes from bytes 94–95 (word 47).
            rtnData.CodeSum = BitConverter.ToUInt16(byteCode, 0);
            start += 2;

            /***********************************
             * 変数, 制御部分 
             ***********************************/

            int dataMaxSize = 0;
            if (!(programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax > 6 * 1024))
            {
                dataMaxSize = 78 * 2;
            }
            else
            {
                dataMaxSize = 206 * 2;
            }
            // sizeC counts bytes consumed in the variable area, measured from start = 96. The
            // check below requires header, variable area, reserved word and data checksum: 96 +
            // 156 + 4 = 256 bytes in the small layout, 512 in the large one.
            Int32 sizeC = 0;// chk用カウンタ

            // 変数, 制御部分と予約、データチェックサムのサイズに満たない場合
            if (target.Count < start + dataMaxSize + 4)
            {
                rtnData = null;
                return null;
            }

            // データ取得
            rtnData.UDatas.Clear();
            // One UserData per DataTbl group is added, even when the area limit leaves it empty.
            for (int i = 0; i < programmingTbl.DataTbl.Count; i++)
            {
                UserData ud = new UserData();
                ud.name = programmingTbl.DataTbl[i].GrpName;
                // A group of size 0 takes its byte size from the VariableTbl entry at startCode,
                // rounded up from bits: 16 bits gives 2, and 12 bits gives 1 and then 2. The size
                // and signedFlag are written back into the shared DataTbl, so later calls find
                // them already set.
                if (0 == programmingTbl.DataTbl[i].size && programmingTbl.DataTbl[i].startCode < programmingTbl.VariableTbl.Count)
                {
                    // VariableTbl.DefSize : ビット単位、Size : バイト単位
                    programmingTbl.DataTbl[i].size = (short)(programmingTbl.VariableTbl[programmingTbl.DataTbl[(int)i].startCode].size / 8);

                    //サイズが割り切れなかったら、１バイト増やす
                    if (((int)programmingTbl.DataTbl[i].size) * 8 < programmingTbl.VariableTbl[(int)programmingTbl.DataTbl[(int)i].startCode].size)
                        programmingTbl.DataTbl[i].size++;
                    programmingTbl.DataTbl[i].signedFlag = programmingTbl.VariableTbl[(int)programmingTbl.DataTbl[i].startCode].signedFlag;
                }
                ud.size = programmingTbl.DataTbl[i].size;

                for (int j = 0; j < programmingTbl.DataTbl[i].num; j++)
                {
                    // As on the download side, passing dataMaxSize ends only this group's values.
                    if (dataMaxSize < sizeC + programmingTbl.DataTbl[i].size)
                    {
                        break;
                    }

                    Int16 n_Size = programmingTbl.DataTbl[i].size;
                    // バイナリデータを数値に変換
                    if (
                        (n_Size != 2) &&
                        (n_Size != 4) &&
                        (n_Size != 8)
                       )
                    {//対応しないバイトサイズのバイナリ値の場合
                        rtnData = null;
                        return null;
                    }

                    Byte[] wb = new Byte[n_Size];
                    for (int k = 0; k < n_Size; k++)
                    {
                        wb[k] = target[(start + sizeC) + k];
                    }
                    // Values arrive in device order, so a big-endian device's bytes are reversed
                    // before BitConverter reads them.
                    if (programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian == false)
                    {
                        Array.Reverse(wb);
                    }
                    // 符号をつけるかつけないか
                    if (programmingTbl.DataTbl[i].signedFlag == true)
                    {
                        switch (n_Size)
                        {
                            case 2:
                                ud.dt.Add(System.BitConverter.ToInt16(wb, 0));
                                break;
                            case 4:
                                ud.dt.Add(System.BitConverter.ToInt32(wb, 0));
                                break;
                            case 8:
                                ud.dt.Add(System.BitConverter.ToInt64(wb, 0));
                                break;
                        }
                    }
                    else
                    {
                        switch (n_Size)
                        {
                            case 2:
                                ud.dt.Add(System.BitConverter.ToUInt16(wb, 0));
                                break;
                            case 4:
                                ud.dt.Add(System.BitConverter.ToUInt32(wb, 0));
                                break;
                            case 8:
                                ud.dt.Add(System.BitConverter.ToUInt64(wb, 0));
                                break;
                        }
                    }
                    sizeC += n_Size;
                }
                rtnData.UDatas.Add(ud);
            }

            // WorkArea
            // 予約 = Work data
            if (dataMaxSize > sizeC)
            {
                UserData ud = new UserData();
                ud.name = "Work";
                ud.size = programmingTbl.ProgramSettingTbl.programTask.WorkData.size;
                if (0 < programmingTbl.ProgramSettingTbl.programTask.WorkData.Count)
                {
                    for (int m_Num = 0; m_Num < programmingTbl.ProgramSettingTbl.programTask.WorkData.Count; m_Num++)
                    {
                        if (dataMaxSize < sizeC + ud.size)
                        {
                            break;
                        }

                        Int16 n_Size = (Int16)ud.size;
                        // バイナリデータを数値に変換
                        if (
                            (n_Size != 2) &&
                            (n_Size != 4) &&
                            (n_Size != 8)
                           )
                        {// 対応しないバイトサイズのバイナリ値の場合
                            rtnData = null;
                            return null;
                        }
                        Byte[] wb = new Byte[n_Size];
                        for (int k = 0; k < n_Size; k++)
                        {
                            wb[k] = target[start + sizeC + k];
                        }
                        if (programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian == false)
                        {
                            Array.Reverse(wb);
                        }
                        switch (n_Size)
                        {
                            case 2:
                                ud.dt.Add(System.BitConverter.ToUInt16(wb, 0));
                                break;
                            case 4:
                                ud.dt.Add(System.BitConverter.ToUInt32(wb, 0));
                                break;
                            case 8:
                                ud.dt.Add(System.BitConverter.ToUInt64(wb, 0));
                                break;
                        }
                        sizeC += n_Size;
                    }
                }
                rtnData.ReserveDatas.Add(ud);
            }

            // 実行パターン数
            if (dataMaxSize > sizeC + programmingTbl.ProgramSettingTbl.programTask.TaskNum.Size)
            {
                Int16 n_Size = programmingTbl.ProgramSettingTbl.programTask.TaskNum.Size;
                if (
                    (n_Size != 2) &&
                    (n_Size != 4) &&
                    (n_Size != 8)
                   )
                {//対応しないバイトサイズのバイナリ値の場合
                    rtnData = null;
                    return null;
                }

                Byte[] wb = new Byte[n_Size];
                for (int k = 0; k < n_Size; k++)
                {
                    wb[k] = target[start + sizeC + k];
                }
                if (programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian == false)
                {
                    Array.Reverse(wb);
                }
                switch (n_Size)
                {
                    case 2:
                        rtnData.TaskNum = BitConverter.ToUInt16(wb, 0);
                        break;
                    case 4:
                        rtnData.TaskNum = (UInt16)System.BitConverter.ToInt32(wb, 0);
                        break;
                    case 8:
                        rtnData.TaskNum = (UInt16)System.BitConverter.ToInt64(wb, 0);
                        break;
                }
                sizeC += n_Size;
            }

            // エントリポイントのデータ
            if (dataMaxSize > sizeC)
            {
                // Up to EntryPoint.Count entry points are read and stored as Int16, so wider
                // values keep only their low 16 bits.
                if (0 < programmingTbl.ProgramSettingTbl.programTask.EntryPoint.Count)
                {
                    for (int m_Num = 0; m_Num < programmingTbl.ProgramSettingTbl.programTask.EntryPoint.Count; m_Num++)
                    {
                        if (dataMaxSize < sizeC + programmingTbl.ProgramSettingTbl.programTask.EntryPoint.size)
                        {
                            break;
                        }

                        Int16 n_Size = programmingTbl.ProgramSettingTbl.programTask.EntryPoint.size;
                        // バイナリデータを数値に変換
                        if (
                            (n_Size != 2) &&
                            (n_Size != 4) &&
                            (n_Size != 8)
                           )
                        {// 対応しないバイトサイズのバイナリ値の場合
                            rtnData = null;
                            return null;
                        }
                        Byte[] wb = new Byte[n_Size];
                        for (int k = 0; k < n_Size; k++)
                        {
                            wb[k] = target[start + sizeC + k];
                        }
                        if (programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian == false)
                        {
                            Array.Reverse(wb);
                        }
                        switch (n_Size)
                        {
                            case 2:
                                rtnData.EntryPointDatas.Add(System.BitConverter.ToInt16(wb, 0));
                                break;
                            case 4:
                                rtnData.EntryPointDatas.Add((Int16)System.BitConverter.ToInt32(wb, 0));
                                break;
                            case 8:
                                rtnData.EntryPointDatas.Add((Int16)System.BitConverter.ToInt64(wb, 0));
                                break;
                        }
                        sizeC += n_Size;
                    }
                }
            }

            // パスワード
            if (!(dataMaxSize < sizeC + programmingTbl.ProgramSettingTbl.programTask.PassWord.size) &&
                start + sizeC + (int)programmingTbl.ProgramSettingTbl.programTask.PassWord.size <= target.Count)
            {
                Byte[] wb = target.GetRange(start + sizeC, (int)programmingTbl.ProgramSettingTbl.programTask.PassWord.size).ToArray();
                rtnData.PassWordData = System.BitConverter.ToString(wb);
            }
            // start jumps over the whole variable area however many bytes were read. With the
            // reserved word skipped, it lands on the data checksum at word 127 or 255.
            start += dataMaxSize;

            /***********************************
             * Data(コード)部分
             ***********************************/

            // 予約
            start += 2;

            byteCode[0] = target[start];
            byteCode[1] = target[start + 1];
            if (programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian == false)
            {
                Array.Reverse(byteCode);
            }

            rtnData.DataSum = BitConverter.ToUInt16(byteCode, 0);
            start += 2;

            // コード部分 
            if (0 == rtnData.TaskNum) rtnData.TaskNum = 1;

            // エントリポイント数が実行パターン数に満たない場合
            if (rtnData.EntryPointDatas.Count < rtnData.TaskNum)
            {
                rtnData = null;
                return null;
            }

            // A TaskNum of 0 was turned into 1 above. For 3 tasks at offsets 0, 40 and 100 with
            // n_DataSize 160, the blocks are 40, 60 and 60 bytes. The first block is sized by
            // EntryPointDatas[1] alone, and a single task takes n_DataSize - EntryPointDatas[0].
            for (int i = 0; i < rtnData.TaskNum; i++)
            {
                int codeSize = 0;
                if (i == (rtnData.TaskNum) - 1)
                {
                    codeSize = n_DataSize - rtnData.EntryPointDatas[i];
                }
                else if (i == 0)
                {
                    codeSize = rtnData.EntryPointDatas[i + 1];
                }
                else
                {
                    codeSize = rtnData.EntryPointDatas[i + 1] - rtnData.EntryPointDatas[i];
                }

                // コードサイズが受信データの範囲外の場合
                if (codeSize < 0 || codeSize > target.Count - start)
                {
                    rtnData = null;
                    return null;
                }

                CodeData cd = new CodeData();
                for (int j = 0; j < codeSize; j++)
                {
                    cd.dt.Add(target[start + j]);
                }
                start += codeSize;

                // 機器（ビットオーダ違い）に対応
                this.CheckReverseEndian(ref cd.dt, 0x04);

                // The 4-byte swap just above runs only when host and device endianness differ. A
                // block whose length is not a multiple of 4 is added unswapped.
                rtnData.CDatas.Add(cd);
            }

            return rtnData;
        }

        #region 逆アセンブル機能所有クラス
        /// <summary>
        /// 文字コード変換用EncodingインスタンスSHIFT-JIS用、操作ログ出力機能用
        /// </summary>
        private Encoding EncodingLog
        {
            get
            {
                // Log files are written in the system's default encoding.
                return Encoding.Default;
            }
        }

        /// <summary>
        /// 文字コード変換用EncodingインスタンスSHIFT-JIS用
        /// </summary>
        public static Encoding EncodingInv
        {
            get
            {
                // If GetEncoding throws, UTF-8 is used instead of Shift_JIS.
                Encoding ret = null;
                try
                {
                    ret = Encoding.GetEncoding("Shift_JIS");
                }
                catch
                {
                    ret = Encoding.UTF8;
                }
                return ret;
            }
        }

        /// <summary>
        /// 逆アセンブルを行い、プログラムデータをＣＳＶ形式の文字列に変換
        /// </summary>
        /// <returns></returns>
        public string ReversedSource()
        {
            // 編集用テーブル
            string outString = string.Empty;
            // All task grids are kept until the loop ends so the CSV can be written afterwards.
            // The shared gridView field points at the current task's grid while the helpers run.
            DataGridView[] programDataGridViews = new DataGridView[ULPrgCodeData.TaskNum];

            for (int taskNumber = 0; taskNumber < ULPrgCodeData.TaskNum; taskNumber++)
            {
                // GridView
                gridView = new DataGridView();
                gridView.ColumnCount = 10;

                programDataGridViews[taskNumber] = gridView;

                // checkCDatas holds only a copy of this task's code, so the byte reversal below
                // leaves ULPrgCodeData unchanged.
                checkCDatas.Clear();

                // オブジェクトをコピー
                CodeData CodeData = new CodeData();
                CodeData.dt.Clear();
                CodeData.dt.AddRange(ULPrgCodeData.CDatas[taskNumber].dt);
                checkCDatas.Add(CodeData);

                clearPrgError();

                int c = 0;
                bool loop = true;

                int line = 0;
                int getSize = 0;

                // Here every 4-byte group is reversed regardless of host and device endianness,
                // and the return value is not checked.
                this.ReverseEndian(ref checkCDatas[0].dt, 0x04);
                // getSize is the byte offset into the task's code and c the current grid row. Each
                // pass looks up the id at getSize, expands it, and advances by its size. It stops
                // on an id or size of 0 or less, or when a helper returns false.
                while (checkCDatas[0].dt.Count > getSize && loop)
                {
                    // Rows are added until at least c + 3 exist, with column 0 numbered from 1.
                    while (gridView.Rows.Count <= (c + 2))
                    {
                        int rtn = gridView.Rows.Add();
                        gridView[0, rtn].Value = (rtn + 1).ToString();
                    }

                    // ラベルを表示するかどうかのフラグ
                    bool NameCheck = false;

                    // 指定されているプログラムIDに対応するデータを探す
                    int PRGID = getCodeToPrgID(getSize);
                    if (0 >= PRGID){
                        loop = false;
                        continue;
                    }

                    int itemSize = getPrgSize(PRGID);
                    if (0 >= itemSize)
                    {
                        loop = false;
                        continue;
                    }

                    int pm_line = 0;
                    if (programmingTbl.ProgramSettingTbl.programTask.GroupExist == true)
                    {
                        // 分割型の場合
                        // 指定されているプログラムIDに対応する命令データを展開する
                        if (!checkPrgStruct(PRGID, getSize, itemSize, c, out pm_line, out NameCheck, out line))
                        {
                            loop = false;
                            continue;
                        }
                    }
                    else
                    {
                        // 一体型の場合
                        // 指定されているプログラムIDに対応する命令データを展開する
                        if (!checkPrgStruct(PRGID, getSize, itemSize, c, out pm_line, out NameCheck, out line))
                        {
                            loop = false;
                            continue;
                        }
                    }
                    c = pm_line;

                    getSize += itemSize;

                    // プログラムエラーのチェック
                    if (!checkPrgError(PRGID, out line))
                    {
                        loop = false;
                        continue;
                    }

                    // When NameCheck is true, c stays at the row pm_line gave.
                    if (NameCheck == false) c++;
                }

                if (!loop)
                {
                    // The line value from the last helper call chooses the message: 5 reports an
                    // illegal instruction, anything else an illegal variable.
                    if (line == 5)
                    {
                        MessageBox.Show(Messages.InstructionIllegal, Messages.DecompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    else
                    {
                        MessageBox.Show(Messages.VariableIllegal, Messages.DecompileResultTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }   

            // タスクごとに作られたテーブルごとに行、列数の処理を付加して一つの文字列にする
			Encoding enc;
            // The text has twelve header lines. Each task then has a "rows,columns" line, a header
            // row and its quoted cells. Each variable group has a count line, a header and one row
            // per value.
            using (StringWriter sw = new StringWriter())
            {
                enc = Encoding.UTF8;

                // プログラム情報の書き出し
                sw.WriteLine(ULPrgCodeInfo.PrgName);
                sw.WriteLine(ULPrgCodeInfo.PrgNum);
                sw.WriteLine(ULPrgCodeInfo.ToolName);
                sw.WriteLine(ULPrgCodeInfo.ToolVer);
                sw.WriteLine(ULPrgCodeInfo.EdStartTime);
                sw.WriteLine(ULPrgCodeInfo.EdRenewTime);
                sw.WriteLine(this.DeviceName);
                sw.WriteLine(ULPrgCodeInfo.prgSize.ToString());
                sw.WriteLine(ULPrgCodeInfo.PrgLine.ToString());
                // Checksums are written as hex without leading zeros.
                sw.WriteLine(Conversion.Hex(ULPrgCodeInfo.DataSum));
                sw.WriteLine(Conversion.Hex(ULPrgCodeInfo.CodeSum));
                sw.WriteLine(ULPrgCodeInfo.SaveTime);

                for(int taskCount = 0; taskCount < ULPrgCodeData.TaskNum; taskCount++)
                {
                    DataGridView programTargetGridView = programDataGridViews[taskCount];

                    // 行数,列数
                    outString = (programTargetGridView.Rows.Count - 1).ToString() + "," +
                                programTargetGridView.ColumnCount.ToString();
                    sw.WriteLine(outString);

                    // ヘッダ
                    outString = "\"Line\"" + "," + "\"Label\"" + "," + "\"Mnemonic\"" + "," + "\"Parameter1\"" + "," + "\"Parameter2\"" + "," +
                                    "\"Parameter3\"" + "," + "\"Parameter4\"" + "," + "\"Parameter5\"" + "," + "\"Parameter6\"" + "," + "\"Comment\"";
                    sw.WriteLine(outString);

                    // データ
                    for (int i = 0; i < programTargetGridView.Rows.Count - 1; i++)
                    {
                        outString = "";

                        for (int j = 0; j < programTargetGridView.ColumnCount; j++)
                        {
                            // Null cells are replaced in the grid itself so the string cast below
                            // yields empty text.
                            if (programTargetGridView[j, i].Value == null)
                            {
                                // nullが入っていたら空の文字列に書き換える
                                programTargetGridView[j, i].Value = string.Empty;
                            }

                            if (0 == j)
                                outString = "\"" + ChangeExportCsvString((string)programTargetGridView[j, i].Value) + "\"";
                            else
                                outString = outString + ",\"" + ChangeExportCsvString((string)programTargetGridView[j, i].Value) + "\"";
                        }

                        sw.WriteLine(outString);
                    }
                }

                // ユーザ定義変数テーブル

                for (int i = 0; i < ULPrgCodeData.UDatas.Count; i++)
                {
                    // 行数,列数
                    outString = ULPrgCodeData.UDatas[i].dt.Count.ToString() + ",4";
                    sw.WriteLine(outString);

                    // ヘッダ
                    outString = "\"Variable\"" + "," + "\"Definition\"" + "," + "\"Result\"" + "," + "\"Comment\"";
                    sw.WriteLine(outString);

                    // データ 2
                    for (int j = 0; j < ULPrgCodeData.UDatas[i].dt.Count; j++)
                    {
                        // A "()" in the group name becomes the two-digit index, so "A()" with j =
                        // 3 gives "A(03)". The value fills both Definition and Result, and Comment
                        // is left empty.
                        outString = ULPrgCodeData.UDatas[i].name;
                        outString = "\"" + ChangeExportCsvString(outString.Replace("()", "(" + j.ToString("D2") + ")")) + "\",";
                        outString += "\"" + ULPrgCodeData.UDatas[i].dt[j].ToString() + "\"" + "," + "\"" + ULPrgCodeData.UDatas[i].dt[j].ToString() + "\"" + "," + "\"\"";

                        sw.WriteLine(outString);
                    }
                }

                // The text is taken from the writer before the using block disposes it.
                outString = sw.ToString();
                sw.Close();
            }

			return outString;
        }


        /// <summary>
        /// CSVに出力する時の、出力変換文字列を返す
        /// </summary>
        /// <param name="orgstring">変換対象文字列</param>
        /// <returns>変換処理を行った文字列</returns>
        private string ChangeExportCsvString(string orgstring)
        {
            // Doubles each double quote for CSV, so a"b becomes a""b. An empty string is returned
            // unchanged, and null throws at orgstring.Length.
            string outstring = orgstring;

            if (0 < orgstring.Length)
            {
                //"→""に変換
                string[] seps = outstring.Split(new char[1] { '\"' });
                outstring = "";
                for (int i = 0; i < seps.Length; i++)
                {
                    if (0 == i) outstring = seps[i];
                    else outstring = outstring + "\"\"" + seps[i];
                }
            }

            return outstring;
        }
        #endregion

        #endregion
    }

    #endregion
}

#endregion
