/*
 * Loads the motor-programming specification tables from per-model CSV files into programmingTbl
 * and answers lookups over them. Each loader builds a path from specDataPath, filePrefixName and
 * the UI language tag, falls back to the language-neutral folder, clears its target table, and
 * parses Unicode comma-separated rows until a row with an unexpected field count appears. The
 * loaders depend on each other. getDataInfo reads VariableTbl and sets GroupExist, which
 * getProgramInfo and getProgramItemInfo use to choose their row layout, and changeMaxSize applies
 * the limits that getDataInfo stores. setAgstInfo then copies pairing data from ProgramTbl into
 * the item table. checkAgainst walks the attached DataGridView, and setVarBtn enables variable
 * buttons by bit mask.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.Globalization;
using Microsoft.VisualBasic.FileIO;

namespace Draviria.MotorProgrammingCommon
{
    #region ProgrammingTbl

    [Serializable]
    public partial class ProgrammingCommon
    {
        #region 定数定義
        // コード設定値
        public const Int16 SUB_MAX = 128;
        public const Int16 LBL_MAX = 128;
        /// <summary>
        /// 32767 is Int16.MaxValue, the largest value the Int16 constants and code fields here can
        /// hold.
        /// </summary>
        public const Int16 VARIABLE_MAX = 32767;
        #endregion 定数定義

        #region 変数

        /// <summary>
        /// Current grid row and column, written only through setGridCSelectRow and
        /// setGridCSelectCol; NonSerialized keeps this UI state out of the serialized object, like
        /// the other marked fields.
        /// </summary>
        [NonSerialized]
        private int grdCRow;
        [NonSerialized]
        private int grdCCol;

        //プログラムデータ変換対象フォルダ名（例：1A）
        public string PrgNameToCode;
        public Int16 errorLine;  //!<エラーが検出された行
        public Int16 errorPoint;  //!<エラーが検出された桁
        public string errorMessage;  //!<エラー内容のメッセージ文字列
        
        /// <summary>
        /// 最大演算式行数(サブルーチン含む)
        /// </summary>
        public int mCompLineMax;
        
        /// <summary>
        /// 最大演算式行数計算用のオフセット
        /// </summary>
        public int mCompLineOffset;
        
        /// <summary>
        /// 最大演算式行数カウンタ
        /// </summary>
        public int mCompLineCount;

        [NonSerialized]
        public PrgCodeDataTbl PrgCodeData;  //プログラム表示コード列テーブル（実行遷移用、UDataとの切り替え）
        [NonSerialized]
        public PrgCodeDataTbl ULPrgCodeData;  //プログラム表示コード列テーブル（上位テーブル、ロード処理一時格納用）

        public Int16 UDataOffset;
        public Int16 CDataOffset;

        [NonSerialized]
        public CodeData1 cdtbuff;  //１行分のコード列（コード列の先頭からcnt位置の１行分の演算列）
        [NonSerialized]
        public PrgCodeInfoTbl PrgCodeInfo;  //プログラム表示コード列テーブル（実行遷移用、UInfoとの切り替え）
        [NonSerialized]
        public PrgCodeInfoTbl ULPrgCodeInfo;  //プログラム表示コード列テーブル（上位テーブル、ロード処理一時格納用）

        public bool mainChkFlg;
        public Int16 mainStartLine;
        public Int16 mainEndLine;
        public Int16 endPnt;
        Int16 ChkOffset;

        [NonSerialized]
        public List<CodeData> checkCDatas;

        short mainStatus;
        short subStatus;
        short pairPrgCount;
        [NonSerialized]
        int last_CNT;

        /// <summary>
        /// Holds every table the CSV loaders fill (variables, data groups, formats, programs,
        /// items, label and task settings); it is serialized with the object, unlike the grid,
        /// toolstrip and buffer fields marked NonSerialized.
        /// </summary>
        public ProgrammingInfo programmingTbl;
        [NonSerialized]
        public List<ListInfo> ListTbl;

        /// <summary>
        /// Serialized, unlike ListTbl and PrgEditTask; all three start as empty lists from the
        /// constructor.
        /// </summary>
        public List<SubroutineInfo> subTbl;
        [NonSerialized]
        public List<prgEditTaskInfo> PrgEditTask;
        /// <summary>
        /// Editor grid that checkAgainst reads; while it is null, checkAgainst returns false
        /// without touching any table.
        /// </summary>
        [NonSerialized]
        public DataGridView gridView;
        /// <summary>
        /// Toolstrip array handed in by setToolStripObject; the reference is stored as given.
        /// </summary>
        [NonSerialized]
        private ToolStrip[] mToolStrip;

        /// <summary>
        /// Output code buffer; its 4096-byte default matches mMaxCodeSize, and changeMaxSize
        /// replaces it with a zero-filled array of the loaded CodeDataSizeMax.
        /// </summary>
        [NonSerialized]
        public byte[] oCode = new byte[4096];

        /// <summary>
        /// Base folder for the spec CSVs; it is joined to "Data\\" by plain concatenation, so it
        /// needs a trailing backslash for the built paths to land inside it.
        /// </summary>
        [NonSerialized]
        private string specDataPath = string.Empty;

        [NonSerialized]
        private string outputPath = string.Empty;

        [NonSerialized]
        private PairPrgInfo[] pairPrg = new PairPrgInfo[8];

        [NonSerialized]
        private string passWord = ""; // 2010/09/23 VIS90

        [NonSerialized]
        private string devicename;

        /// <summary>
        /// Model prefix used in every CSV folder name: &lt;prefix&gt;_Program_&lt;language tag&gt;,
        /// with &lt;prefix&gt;_Program as the fallback folder.
        /// </summary>
        [NonSerialized] // ベース機種名（データフォルダ名）
        private string filePrefixName = string.Empty;

        [NonSerialized]
        public Int16 EzSQLogFlag = 1;

        [NonSerialized]
        public string caption = "";

        /// <summary>
        /// The constructor overwrites these defaults from CurrentUICulture; LanguageCode selects
        /// the localized CSV folder.
        /// </summary>
        public int mLanguageId = 0;
        public string mLanguageCode = "";
        /// <summary>
        /// 4096 and 512 hold until changeMaxSize copies CodeDataSizeMax and Line from the loaded
        /// task settings.
        /// </summary>
        public int mMaxCodeSize = 4096;
        public int mMaxLine = 512;

        //プロパティ追加
        /// <summary>
        /// 最大演算式行数プロパティ
        /// </summary>
        public int CompLineMax
        {
            get { return mCompLineMax; }
            set { mCompLineMax = value; }
        }

        /// <summary>
        /// 最大演算式行数計算用オフセットプロパティ
        /// </summary>
        public int CompLineOffset
        {
            get { return mCompLineOffset; }
            set { mCompLineOffset = value; }
        }

        /// <summary>
        /// 最大演算式行数カウンタプロパティ
        /// </summary>
        public int CompLineCount
        {
            get { return mCompLineCount; }
            set { mCompLineCount = value; }
        }

        public int Last_CNT
        {
            get { return last_CNT; }
            set { last_CNT = value; }
        }
        public string DeviceName
        {
            get { return devicename; }
            set { devicename = value; }
        }
        public string FilePrefixName
        {
            get { return filePrefixName; }
            set { filePrefixName = value; }
        }
        public string SpecDataPath
        {
            set { specDataPath = value; }
            get { return specDataPath; }
        }
        public string OutputPath
        {
            set { outputPath = value; }
            get { return outputPath; }
        }

        /// <summary>
        /// The setter writes both folders, but the getter returns only specDataPath, so reading
        /// Path after OutputPath was set separately gives the spec folder.
        /// </summary>
        [Obsolete("use another property.")]
        public string Path
        {
            set { specDataPath = value; outputPath = value; }
            get { return specDataPath; }
        }

        /// <summary>
        /// 言語ID ja-Jp などのロケールID
        /// </summary>
        public int LanguageId { get { return mLanguageId; } set { mLanguageId = value; } }

        /// <summary>
        /// 言語名 ja-JP などの言語名
        /// </summary>
        public string LanguageCode { get { return mLanguageCode; } set { mLanguageCode = value; } }

        /// <summary>
        /// タスク最大コードデータサイズ
        /// </summary>
        public int MaxCodeSize { get { return mMaxCodeSize; } set { mMaxCodeSize = value; } }

        /// <summary>
        /// タスク最大行数（エントリーポイント含む）行数
        /// </summary>
        public int MaxLine { get { return mMaxLine; } set { mMaxLine = value; } }
        #endregion 変数

        #region メンバ関数

        public ProgrammingCommon()
        {
            // Creates empty tables and buffers so the loaders can call Clear and Add at once. The
            // language comes from CurrentUICulture: a Japanese UI gives LCID 1041 and tag ja-JP,
            // so the loaders look first in <prefix>_Program_ja-JP.
            programmingTbl = new ProgrammingInfo();
            ListTbl = new List<ListInfo>();

            subTbl = new List<SubroutineInfo>();

            PrgEditTask = new List<prgEditTaskInfo>();

            cdtbuff = new CodeData1();
            ChkOffset = 0;
            PrgCodeData = new PrgCodeDataTbl();
            ULPrgCodeData = new PrgCodeDataTbl();
            checkCDatas = new List<CodeData>();

            // 2010/10/04 captionは起動時に初期化
            caption = "";

            // 2010/09/28 言語ID読込
            CultureInfo ci = CultureInfo.CurrentUICulture;
            LanguageId = ci.LCID;
            LanguageCode = ci.IetfLanguageTag;
        }

        /// <summary>
        /// アクセス機種の最大サイズ対応
        /// </summary>
        public void changeMaxSize()
        {
            //最大行数と最大コードデータサイズを取得
            MaxLine = programmingTbl.ProgramSettingTbl.programTask.Line;
            // Must run after getDataInfo, which stores Line and CodeDataSizeMax from the Line and
            // CodeDataSize rows of Data.csv.
            MaxCodeSize = programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax;

            // Both buffers are replaced, not resized, so any code already held in oCode or
            // cdtbuff.dt is lost and the new arrays start zeroed; a CodeDataSizeMax of 0 gives
            // empty buffers.
            oCode = new byte[MaxCodeSize];
            cdtbuff.dt = new byte[MaxCodeSize];
        }

        /// <summary>
        /// ツールストリップ制御オブジェクトの設定
        /// </summary>
        /// <param name="tlsp">タスク0.1.2のコントロールボタンを収めたツールストリップ</param>
        public void setToolStripObject(ToolStrip[] tlsp)
        {
            // Only the reference is kept; passing null clears it.
            mToolStrip = tlsp;
        }

        /// <summary>
        /// 仕様データパスの設定
        /// </summary>
        /// <param name="spath">設定保存フォルダ</param>
        /// <param name="opath">出力先フォルダ</param>
        public void setPath(string spath, string opath)
        {
            // Sets the two folders independently; the CSV loaders below read only specDataPath.
            specDataPath = spath;
            outputPath = opath;
        }

        /// <summary>
        /// 仕様データパスの設定
        /// </summary>
        /// <param name="spath">設定保存フォルダ</param>
        [Obsolete("use another method.")]
        public void setPath(string spath)
        {
            // One folder serves as both the spec input and the output destination.
            specDataPath = spath;
            outputPath = spath;
        }

        /// <summary>
        /// csvファイルから取り込み変更データ作成
        /// </summary>
        /// <returns></returns>
        public bool getImpChangeStringInfo()
        {
            // Reads ImportChangeWord.csv into ImpChangeStringTbl as pairs of a target string and
            // its replacement, each with an optional list of line numbers from the third field on.
            // Unlike the other loaders, it returns false without touching the table when neither
            // the localized nor the fallback file exists.
            TextFieldParser parser = null;
            string[] st;
            string strpath;
            bool bflg;
            ImpChangeString impstr;
            int i, nLine;
            bool bols;

            try
            {
                //最新データの読み込み
                strpath = specDataPath + "Data\\" + filePrefixName + "_Program_" + LanguageCode + "\\" + "ImportChangeWord.csv";
                if (!System.IO.File.Exists(strpath))
                {
                    strpath = specDataPath + "Data\\" + filePrefixName + "_Program\\" + "ImportChangeWord.csv";
                    if (!System.IO.File.Exists(strpath))
                    {
                        return false;
                    }
                }
                // Fields are read as UTF-16 text with commas as delimiters and whitespace kept, so
                // a leading space in a target string stays part of it.
                parser = new TextFieldParser(strpath, System.Text.Encoding.Unicode);

                parser.TrimWhiteSpace = false;
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters(",");

                //実行データが入っているテーブルをクリア
                programmingTbl.ImpChangeStringTbl.Clear();
                while (!parser.EndOfData)
                {
                    //パーサで１行ずつ読んでいく
                    st = parser.ReadFields();
                    // Rows with fewer than two fields are skipped, and a row whose first field
                    // begins with ! after trimming is treated as a comment line.
                    if (st.Length >= 2)
                    {
                        if (!st[0].Trim().StartsWith("!"))
                        {
                            bflg = true;
                            impstr = new ImpChangeString();
                            impstr.targetStr = st[0];
                            impstr.changeStr = st[1];
                            if (st.Length >= 2)
                            {
                                impstr.line.Clear();
                                bflg = true;
                                for (i = 2; i < st.Length; i++)
                                {
                                    bols = CheckCInt(st[i], out nLine);
                                    if (!bols)
                                    {
                                        bflg = false;
                                        break;
                                    }
                                    else
                                    {
                                        impstr.line.Add(nLine);
                                    }
                                }
                            }
                            if (bflg == true)
                            {
                                programmingTbl.ImpChangeStringTbl.Add(impstr);
                            }
                        }
                    }
                }
                parser.Close();
                parser = null;
            }
            catch (System.Exception ex)
            {
                // On any exception the table reference is set to null rather than emptied, so
                // later users must check for null.
                programmingTbl.ImpChangeStringTbl = null;
                return false;
            }
            return true;
        }

        /// <summary>
        /// csvファイルから取り込んだ後の演算式マスク値を変更するリストを作成
        /// </summary>
        /// <returns>成功判定</returns>
        public bool getVariableInfo()
        {
            // Rebuilds VariableTbl from variable.csv, one entry per variable code; getDataInfo
            // later indexes this table by code, so this loader must run first.
            TextFieldParser parser = null;
            string[] st;
            string strpath;
            VariableInfo vrinf;
            Int16 nGroupNo;

            try
            {
                //最新データの読み込み
                strpath = specDataPath + "Data\\" + filePrefixName + "_Program_" + LanguageCode + "\\variable.csv";
                if (!System.IO.File.Exists(strpath))
                {
                    // The fallback path is not checked for existence; if it is missing too, the
                    // parser constructor throws and the catch returns false with an empty table.
                    strpath = specDataPath + "Data\\" + filePrefixName + "_Program\\variable.csv";
                }
                parser = new TextFieldParser(strpath, System.Text.Encoding.Unicode);

                parser.TrimWhiteSpace = false;
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters(",");

                //実行データが入っているテーブルをクリア
                programmingTbl.VariableTbl.Clear();
                while (!parser.EndOfData)
                {
                    //パーサで１行ずつ読んでいく
                    st = parser.ReadFields();
                    // Seven fields mean a variable with group 0, and eight fields add a group
                    // number in the last field; any other count stops reading and keeps the rows
                    // stored so far.
                    if (st.Length == 7)
                    {
                        if (st[0].Trim() != "")
                        {
                            // In 7-field rows, the code must equal the current table count. Rows
                            // out of sequence are skipped, so the list index always equals Code
                            // for these rows. short.Parse throws on a non-numeric code, which ends
                            // the load with an empty table.
                            if (short.Parse(st[0]) != programmingTbl.VariableTbl.Count)
                            {
                                continue;
                            }
                            vrinf = new VariableInfo();
                            vrinf.Code = strToShort(st[0]);
                            vrinf.Type = strToShort(st[1]);
                            vrinf.rw = strToShort(st[2]);
                            vrinf.Type2 = strToShort(st[3]);

                            // 2010/09/27 ファイルの内容を符号付きに変更
                            if (st[4].StartsWith("-"))
                            {
                                // A leading minus marks a signed variable and the rest is the bit
                                // size: -16 gives a signed 16-bit variable, and 8 gives an
                                // unsigned 8-bit one.
                                vrinf.signedFlag = true;
                                vrinf.size = strToShort(st[4].Substring(1));
                            }
                            else
                            {
                                vrinf.signedFlag = false;
                                vrinf.size = strToShort(st[4]);
                            }

                            vrinf.Disp = st[5];
                            vrinf.baseCode = strToShort(st[6]);
                            vrinf.nGroupNo = 0;
                            programmingTbl.VariableTbl.Add(vrinf);
                        }
                    }
                    else if (st.Length == 8)
                    {
                        // Eight-field rows skip the sequence check that seven-field rows get, so
                        // their codes need not match the current table count.
                        nGroupNo = strToShort(st[7]);

                        if (st[0].Trim() != "")
                        {
                            vrinf = new VariableInfo();
                            vrinf.Code = strToShort(st[0]);
                            vrinf.Type = strToShort(st[1]);
                            vrinf.rw = strToShort(st[2]);
                            vrinf.Type2 = strToShort(st[3]);

                            if (st[4].StartsWith("-"))
                            {
                                vrinf.signedFlag = true;
                                vrinf.size = strToShort(st[4].Substring(1));
                            }
                            else
                            {
                                vrinf.signedFlag = false;
                                vrinf.size = strToShort(st[4]);
                            }

                            vrinf.Disp = st[5];
                            vrinf.baseCode = strToShort(st[6]);
                            vrinf.nGroupNo = nGroupNo;
                            programmingTbl.VariableTbl.Add(vrinf);
                        }
                    }
                    else
                    {
                        break;
                    }
                }
                parser.Close();
                parser = null;
            }
            catch (System.Exception ex)
            {
                // On failure the table is left empty, so a later load can fill it again.
                programmingTbl.VariableTbl.Clear();
                return false;
            }
            return true;
        }

        /// <summary>
        /// csvファイルからデータ情報を取り込みデータ格納構造を作成
        /// </summary>
        /// <returns></returns>
        public bool getDataInfo()
        {
            // Reloads the import change table first and ignores its result, so a missing
            // ImportChangeWord.csv does not stop Data.csv from loading.
            getImpChangeStringInfo();
            TextFieldParser parser = null;
            string[] st;
            string strpath;
            DataInfo dinf;
            try
            {
                //最新データの読み込み
                strpath = specDataPath + "Data\\" + filePrefixName + "_Program_" + LanguageCode + "\\" + "Data.csv";
                if (!System.IO.File.Exists(strpath))
                {
                    strpath = specDataPath + "Data\\" + filePrefixName + "_Program\\" + "Data.csv";
                }
                // As in the other loaders, a missing fallback file makes the parser throw, and
                // DataTbl is then set to null.
                parser = new TextFieldParser(strpath, System.Text.Encoding.Unicode);

                parser.TrimWhiteSpace = false;
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters(",");

                //実行データが入っているテーブルをクリア
                programmingTbl.DataTbl.Clear();
                while (!parser.EndOfData)
                {
                    //パーサで１行ずつ読んでいく
                    st = parser.ReadFields();
                    // A three-field row is either one of the Work and TaskEntryPoint size/count
                    // pairs of the task settings or a data group made of a name, a starting
                    // variable code and an element count.
                    if (st.Length == 3)
                    {
                        if (st[0] == "Work")
                        {
                            programmingTbl.ProgramSettingTbl.programTask.WorkData.Size = strToShort(st[1]);
                            programmingTbl.ProgramSettingTbl.programTask.WorkData.Count = strToShort(st[2]);
                        }
                        else if (st[0] == "TaskEntryPoint")
                        {
                            programmingTbl.ProgramSettingTbl.programTask.EntryPoint.Size = strToShort(st[1]);
                            programmingTbl.ProgramSettingTbl.programTask.EntryPoint.Count = strToShort(st[2]);
                        }
                        else
                        {
                            dinf = new DataInfo();
                            dinf.GrpName = st[0];
                            dinf.startCode = strToShort(st[1]);

                            // The start code indexes VariableTbl directly, relying on
                            // getVariableInfo having stored entries whose list index equals their
                            // code.
                            if (dinf.startCode < programmingTbl.VariableTbl.Count)
                            {
                                // バイト単位のサイズ
                                dinf.size = (Int16)(programmingTbl.VariableTbl[dinf.startCode].size / 8);
                                // The bit size is rounded up to whole bytes: 12 bits gives 12/8 =
                                // 1, then 1*8 < 12 raises it to 2, while 16 bits gives exactly 2.
                                if (dinf.size * 8 < programmingTbl.VariableTbl[dinf.startCode].size) dinf.size++;

                                // 符号付き判定をコピー
                                dinf.signedFlag = programmingTbl.VariableTbl[dinf.startCode].signedFlag;
                            }
                            else
                            {
                                // 安全策
                                dinf.size = 0;
                                // A start code past the end of VariableTbl yields a zero-byte
                                // unsigned group instead of an index exception.
                                dinf.signedFlag = false;
                            }
                            dinf.num = strToShort(st[2]);
                            programmingTbl.DataTbl.Add(dinf);
                        }
                    }
                    else if (st.Length == 2)
                    {
                        // Two-field rows set single task settings by key; a row with an
                        // unrecognized key is ignored and reading continues.
                        if (st[0] == "TaskMax")
                        {
                            programmingTbl.ProgramSettingTbl.programTask.TaskMax = strToShort(st[1]);
                        }
                        else if (st[0] == "Line")
                        {
                            programmingTbl.ProgramSettingTbl.programTask.Line = strToShort(st[1]);
                        }
                        else if (st[0] == "TaskNum")
                        {
                            programmingTbl.ProgramSettingTbl.programTask.TaskNum.Size = strToShort(st[1]);
                            // TaskNum and PassWord are single items, so only their size comes from
                            // the file and the count is fixed at 1.
                            programmingTbl.ProgramSettingTbl.programTask.TaskNum.Count = 1;
                        }
                        else if (st[0] == "PassWord")
                        {
                            programmingTbl.ProgramSettingTbl.programTask.PassWord.Size = strToShort(st[1]);
                            programmingTbl.ProgramSettingTbl.programTask.PassWord.Count = 1;
                        }
                        else if (st[0] == "CodeDataSize")
                        {
                            // The CodeDataSizeMax and Line recorded here are what changeMaxSize
                            // later applies to the buffers and limits.
                            programmingTbl.ProgramSettingTbl.programTask.CodeDataSizeMax = strToInt(st[1]);
                        }
                        else if (st[0] == "GroupExist")
                        {
                            // GroupExist decides the row width that getProgramInfo and
                            // getProgramItemInfo accept, so Data.csv must be loaded before them;
                            // any nonzero number means true.
                            programmingTbl.ProgramSettingTbl.programTask.GroupExist = (strToInt(st[1]) != 0) ? true : false;
                        }
                        else if (st[0] == "IsLittleEndian")
                        {
                            programmingTbl.ProgramSettingTbl.programTask.IsLittleEndian = (strToInt(st[1]) != 0) ? true : false;
                        }
                    }
                    else
                    {
                        // Any other field count ends the file, keeping the settings and groups
                        // already read.
                        break;
                    }
                }
                parser.Close();
                parser = null;
            }
            catch (System.Exception ex)
            {
                // Failure leaves DataTbl null, not empty.
                programmingTbl.DataTbl = null;
                return false;
            }
            return true;
        }

        /// <summary>
        /// csvファイルからフォーマット情報を取り込みフォーマット定義構造を作成
        /// </summary>
        /// <returns></returns>
        public bool getFormatInfo()
        {
            // Rebuilds FormatTbl from Format.csv. Each row must have exactly seven fields: name,
            // ID, display text, type mask, read/write mask, second type mask and data scale. The
            // first row of any other length ends reading without error.
            TextFieldParser parser = null;
            string[] st;
            string strpath;
            FormatInfo finf;

            try
            {
                //最新データの読み込み
                strpath = specDataPath + "Data\\" + filePrefixName + "_Program_" + LanguageCode + "\\" + "Format.csv";
                if (!System.IO.File.Exists(strpath))
                {
                    strpath = specDataPath + "Data\\" + filePrefixName + "_Program\\" + "Format.csv";
                }
                parser = new TextFieldParser(strpath, System.Text.Encoding.Unicode);

                parser.TrimWhiteSpace = false;
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters(",");

                //実行データが入っているテーブルをクリア
                programmingTbl.FormatTbl.Clear();
                while (!parser.EndOfData)
                {
                    //パーサで１行ずつ読んでいく
                    st = parser.ReadFields();
                    if (st.Length == 7)
                    {
                        finf = new FormatInfo();
                        finf.FmtName = st[0];
                        finf.FmtID = st[1];
                        finf.FmtDisp = st[2];
                        finf.mskType = strToShort(st[3]);
                        finf.mskRW = strToShort(st[4]);
                        finf.mskType2 = strToShort(st[5]);
                        finf.dataScale = strToInt(st[6]);
                        programmingTbl.FormatTbl.Add(finf);
                    }
                    else
                    {
                        break;
                    }
                }
                parser.Close();
                parser = null;
            }
            catch (System.Exception ex)
            {
                // Failure leaves FormatTbl null, not empty.
                programmingTbl.FormatTbl = null;
                return false;
            }
            return true;
        }

        /// <summary>
        /// csvファイルからプログラム構造を取り込みプログラム構造を作成
        /// </summary>
        /// <returns></returns>
        public bool getProgramInfo()
        {
            // Builds ProgramTbl from Program.csv, where consecutive rows with the same program ID
            // form one instruction. The first row carries all the definition columns, and each
            // following row adds only another display row from columns 17 to 23. Only the most
            // recent entry is compared, so an ID that reappears after a different one starts a new
            // entry. An entry named LABEL is also copied into LabelTbl.
            TextFieldParser parser = null;
            int i;
            string[] st;
            ProgramInfo pinf = null;
            string filename;
            Int16 nPrgID;
            prgDisp pdisp, ldisp;
            ProgramInfo pinfTmp;

            try
            {
                //最新データの読み込み
                filename = specDataPath + "Data\\" + filePrefixName + "_Program_" + LanguageCode + "\\" + "Program.csv";
                if (!System.IO.File.Exists(filename))
                {
                    filename = specDataPath + "Data\\" + filePrefixName + "_Program\\" + "Program.csv";
                }
                parser = new TextFieldParser(filename, System.Text.Encoding.Unicode);

                parser.TrimWhiteSpace = false;
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters(",");

                //実行データが入っているテーブルをクリア
                programmingTbl.ProgramTbl.Clear();
                programmingTbl.LabelTbl.Disp.Clear();
                while (!parser.EndOfData)
                {
                    //パーサで１行ずつ読んでいく
                    st = parser.ReadFields();
                    // The accepted width is 40 fields without groups and 47 with groups, as set by
                    // getDataInfo; the first mismatched row stops reading, so loading Program.csv
                    // before Data.csv can end it at the first row.
                    if ((st.Length == 40 && programmingTbl.ProgramSettingTbl.programTask.GroupExist == false) ||
                        (st.Length == 47 && programmingTbl.ProgramSettingTbl.programTask.GroupExist == true))
                    {
                        nPrgID = strToShort(st[0]);

                        // A continuation row appends its display texts and increments DispCount,
                        // so three consecutive rows with ID 5 give one entry with DispCount 3.
                        if ((pinf != null) && (nPrgID == pinf.PrgID))
                        {
                            //配列1個分のデータに鋼量

                            pdisp = new prgDisp();
                            pdisp.Disp[0] = st[17];
                            pdisp.Disp[1] = st[18];
                            pdisp.Disp[2] = st[19];
                            pdisp.Disp[3] = st[20];
                            pdisp.Disp[4] = st[21];
                            pdisp.Disp[5] = st[22];
                            pdisp.Disp[6] = st[23];
                            pinf.Disp.Add(pdisp);
                            pinf.DispCount++;

                            // For LABEL, the continuation display row is mirrored into LabelTbl
                            // and its DispCount is kept in step.
                            if ((pinf.PrgName) == "LABEL")
                            {
                                programmingTbl.LabelTbl.DispCount = pinf.DispCount;
                                ldisp = new prgDisp();
                                for (i = 0; i <= 6; i++)
                                {
                                    ldisp.Disp[i] = pdisp.Disp[i];
                                }
                                programmingTbl.LabelTbl.Disp.Add(ldisp);
                            }
                        }
                        else
                        {
                            pinfTmp = new ProgramInfo();
                            pinfTmp.PrgID = nPrgID;
                            pinfTmp.PrgName = st[1];
                            pinfTmp.AgainstPrg = strToShort(st[2]);
                            pinfTmp.AgainstType = strToByte(st[3]);
                            pinfTmp.AgainstNextType = strToShort(st[4]);
                            pinfTmp.CodeSize = strToShort(st[5]);
                            pinfTmp.baseCode = st[6];
                            pinfTmp.TypeMask = st[7];
                            pinfTmp.FuncMask = st[8];

                            // Columns 9 to 15 are the seven operand format IDs; a leading @ is
                            // stripped and marks that operand unsigned, so @D gives FmtID D with
                            // unsignedFlg true.
                            for (i = 0; i <= 6; i++)
                            {
                                //フォーマットが「unsigned（符号なし）」の場合、「@」が付いている
                                if (st[i + 9].StartsWith("@"))
                                {
                                    pinfTmp.FormatID.FmtID[i] = st[i + 9].Substring(1);
                                    pinfTmp.FormatID.unsignedFlg[i] = true;     // 2010/09/23 VIS90
                                }
                                else
                                {
                                    pinfTmp.FormatID.FmtID[i] = st[i + 9];
                                    pinfTmp.FormatID.unsignedFlg[i] = false;    // 2010/09/23 VIS90
                                }
                            }

                            pinfTmp.DispFlg = strToShort(st[16]);

                            // A new entry starts with one display row taken from columns 17 to 23.
                            pinfTmp.DispCount = 1;
                            pdisp = new prgDisp();
                            pdisp.Disp[0] = st[17];
                            pdisp.Disp[1] = st[18];
                            pdisp.Disp[2] = st[19];
                            pdisp.Disp[3] = st[20];
                            pdisp.Disp[4] = st[21];
                            pdisp.Disp[5] = st[22];
                            pdisp.Disp[6] = st[23];
                            pinfTmp.Disp.Add(pdisp);

                            // Columns 24 to 30 hold the seven operand masks; a leading @ is
                            // removed and sets valflg for that operand.
                            for (i = 0; i <= 6; i++)
                            {
                                //MaskType
                                if (st[i + 24].StartsWith("@"))
                                {
                                    pinfTmp.mask.mask[i] = st[i + 24].Substring(1);
                                    pinfTmp.mask.valflg[i] = true;
                                }
                                else
                                {
                                    pinfTmp.mask.mask[i] = st[i + 24];
                                    pinfTmp.mask.valflg[i] = false;
                                }
                            }
                            // Columns 31 to 38 hold the value mask, three address program and
                            // address mask pairs, and the label nesting mask.
                            pinfTmp.ValMask = st[31];
                            pinfTmp.AddressPrg[0] = st[32];
                            pinfTmp.AddressPrg[1] = st[33];
                            pinfTmp.AddressPrg[2] = st[34];
                            pinfTmp.AddressMask[0] = st[35];
                            pinfTmp.AddressMask[1] = st[36];
                            pinfTmp.AddressMask[2] = st[37];
                            pinfTmp.LabelNestMask = st[38];

                            //追加分　2010.09.13(24bitバーション対応不可)
                            if (programmingTbl.ProgramSettingTbl.programTask.GroupExist == true)
                            {
                                // With groups, columns 39 to 45 fill the seven group mask codes;
                                // the 40-field layout has no such columns.
                                for (i = 0; i <= 6; i++)
                                {
                                    pinfTmp.GroupMask.MaskCode[i] = st[i + 39];
                                }
                            }
                            programmingTbl.ProgramTbl.Add(pinfTmp);

                            // Remembered so the next row can be recognized as a continuation of
                            // this ID.
                            pinf = pinfTmp;

                            if ((pinfTmp.PrgName) == "LABEL")
                            {
                                // LabelTbl receives a field-by-field copy of the LABEL definition
                                // and its first display row; the operand and display arrays are
                                // copied element by element rather than shared.
                                programmingTbl.LabelTbl.PrgID = pinfTmp.PrgID;
                                programmingTbl.LabelTbl.TabNum = pinfTmp.TabNum;
                                programmingTbl.LabelTbl.BtnNum = pinfTmp.BtnNum;
                                programmingTbl.LabelTbl.PrgName = pinfTmp.PrgName;
                                programmingTbl.LabelTbl.AgainstPrg = pinfTmp.AgainstPrg;
                                programmingTbl.LabelTbl.AgainstType = pinfTmp.AgainstType;
                                programmingTbl.LabelTbl.CodeSize = pinfTmp.CodeSize;
                                programmingTbl.LabelTbl.baseCode = pinfTmp.baseCode;
                                programmingTbl.LabelTbl.TypeMask = pinfTmp.TypeMask;
                                programmingTbl.LabelTbl.FuncMask = pinfTmp.FuncMask;
                                for (i = 0; i <= 6; i++)
                                {
                                    programmingTbl.LabelTbl.FormatID.FmtID[i] = pinfTmp.FormatID.FmtID[i];
                                    // 2010/09/23 VIS90
                                    programmingTbl.LabelTbl.FormatID.unsignedFlg[i] = pinfTmp.FormatID.unsignedFlg[i];
                                }
                                programmingTbl.LabelTbl.DispFlg = pinfTmp.DispFlg;
                                programmingTbl.LabelTbl.DispCount = pinfTmp.DispCount;
                                ldisp = new prgDisp();
                                for (i = 0; i <= 6; i++)
                                {
                                    ldisp.Disp[i] = pinfTmp.Disp[0].Disp[i];
                                }
                                programmingTbl.LabelTbl.Disp.Add(ldisp);
                                for (i = 0; i <= 6; i++)
                                {
                                    programmingTbl.LabelTbl.mask.mask[i] = pinfTmp.mask.mask[i];
                                }
                                programmingTbl.LabelTbl.ValMask = pinfTmp.ValMask;
                                for (i = 0; i <= 2; i++)
                                {
                                    programmingTbl.LabelTbl.AddressPrg[i] = pinfTmp.AddressPrg[i];
                                    programmingTbl.LabelTbl.AddressMask[i] = pinfTmp.AddressMask[i];
                                }
                            }
                        }
                    }
                    else
                    {
                        break;
                    }
                }
                parser.Close();
                parser = null;
            }
            catch (System.Exception ex)
            {
                // On any parse error, ProgramTbl and the LabelTbl display rows are left empty.
                programmingTbl.ProgramTbl.Clear();
                programmingTbl.LabelTbl.Disp.Clear();
                // DispCount is reset too, so LabelTbl does not report display rows it no longer
                // holds.
                programmingTbl.LabelTbl.DispCount = 0;
                return false;
            }
            return true;
        }

        /// <summary>
        /// プログラム情報構造を修正
        /// </summary>
        public bool correctionProgramInfo()
        {
            // Gives every ProgramTbl entry whose unsignedFlg array is null a new seven-element
            // array with all flags false, and leaves existing arrays as they are. It returns true
            // also when programmingTbl or ProgramTbl is null, and returns false only if an
            // exception occurs.
            try
            {
                // null チェック
                if (programmingTbl != null && programmingTbl.ProgramTbl != null)
                {
                    // 先頭から検査し、unsignedFlg==nullだったらfalseに置き換える。
                    for (int i = 0; i < programmingTbl.ProgramTbl.Count; i++)
                    {
                        if (programmingTbl.ProgramTbl[i].FormatID.unsignedFlg == null)
                        {
                            programmingTbl.ProgramTbl[i].FormatID.unsignedFlg = new bool[7];
                            for (int j = 0; j < programmingTbl.ProgramTbl[i].FormatID.unsignedFlg.Length; j++)
                            {
                                programmingTbl.ProgramTbl[i].FormatID.unsignedFlg[j] = false;
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// csvファイルからプログラム表示部構築情報を取り込み種類別プログラム表示構造を作成
        /// </summary>
        /// <returns></returns>
        public bool getProgramItemInfo()
        {
            // Builds ProgramItemTbl, the grouped list of editor items, from ProgramItem.csv. A row
            // with a non-blank first field starts a new group named by that field. Every row, the
            // header row included, adds one item to the current group. Rows before the first
            // header are dropped.
            string[] st;
            string filename;
            prgItemInfo pinf;
            Int16 GroupNo;
            ProgramItemInfo pItem = null;
            TextFieldParser parser = null;


            try
            {
                //最新データの読み込み
                filename = specDataPath + "Data\\" + filePrefixName + "_Program_" + LanguageCode + "\\" + "ProgramItem.csv";
                if (!System.IO.File.Exists(filename))
                {
                    filename = specDataPath + "Data\\" + filePrefixName + "_Program\\" + "ProgramItem.csv";
                }
                parser = new TextFieldParser(filename, System.Text.Encoding.Unicode);

                parser.TrimWhiteSpace = false;
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters(",");

                //実行データが入っているテーブルをクリア
                programmingTbl.ProgramItemTbl.Clear();
                while (!parser.EndOfData)
                {
                    //パーサで１行ずつ読んでいく
                    st = parser.ReadFields();
                    // The layout follows GroupExist: 8 fields without groups, or 9 with the group
                    // number last; the first row of the other width ends reading.
                    if (programmingTbl.ProgramSettingTbl.programTask.GroupExist == false)
                    {
                        if (st.Length == 8)
                        {
                            if (st[0].Trim() != "")
                            {
                                pItem = new ProgramItemInfo();
                                pItem.GroupName = st[0];
                                pItem.prgItems.Clear();
                                programmingTbl.ProgramItemTbl.Add(pItem);
                            }

                            if (pItem != null)
                            {
                                pinf = new prgItemInfo();
                                pinf.itemName = st[1];
                                pinf.itemType = strToByte(st[2]);
                                pinf.prgID = strToShort(st[3]);
                                pinf.variableCode = strToShort(st[4]);
                                pinf.rwFlag = strToByte(st[5]);
                                // Only the exact text 1, after trimming, shows the item; 0, a
                                // blank field or anything else hides it.
                                if (st[6].Trim() == "1")
                                    pinf.dispFlag = true;
                                else
                                    pinf.dispFlag = false;
                                pinf.itemHelp = st[7];
                                pItem.prgItems.Add(pinf);
                            }
                        }
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        if (st.Length == 9)
                        {
                            GroupNo = strToShort(st[8]);
                            if (st[0].Trim() != "")
                            {
                                pItem = new ProgramItemInfo();
                                pItem.GroupName = st[0];
                                pItem.prgItems.Clear();
                                programmingTbl.ProgramItemTbl.Add(pItem);
                            }
                            if (pItem != null)
                            {
                                pinf = new prgItemInfo();
                                pinf.itemName = st[1];
                                pinf.itemType = strToByte(st[2]);
                                pinf.prgID = strToShort(st[3]);
                                pinf.variableCode = strToShort(st[4]);
                                pinf.rwFlag = strToByte(st[5]);
                                if (st[6].Trim() == "1")
                                {
                                    pinf.dispFlag = true;
                                }
                                else
                                {
                                    pinf.dispFlag = false;
                                }
                                pinf.itemHelp = st[7];
                                // Only the grouped layout sets GroupNo; ungrouped items keep the
                                // prgItemInfo default.
                                pinf.GroupNo = GroupNo;
                                pItem.prgItems.Add(pinf);
                            }
                        }
                        else
                        {
                            break;
                        }
                    }
                }
                parser.Close();
                parser = null;
            }
            catch (System.Exception ex)
            {
                // Failure leaves ProgramItemTbl null, not empty.
                programmingTbl.ProgramItemTbl = null;
                return false;
            }
            return true;
        }

        /// <summary>
        /// プログラムIDに一致するプログラムテーブルを取得
        /// </summary>
        /// <param name="prgid">プログラムID</param>
        /// <returns>プログラム情報テーブル</returns>
        public ProgramInfo getProgramTbl(Int16 prgid)
        {
            // Linear search that returns the first entry with the given ID, or null when none
            // matches or the table is null.
            int i;

            if (programmingTbl.ProgramTbl != null)
            {
                for (i = 0; i < programmingTbl.ProgramTbl.Count; i++)
                {
                    if (programmingTbl.ProgramTbl[i].PrgID == prgid)
                        return programmingTbl.ProgramTbl[i];
                }
            }
            return null;
        }

        /// <summary>
        /// プログラム表示部テーブルにプログラム情報を追加
        /// </summary>
        public void setAgstInfo()
        {
            // Copies AgainstPrg and AgainstType into each item from the ProgramTbl entry with the
            // same program ID. Items whose type has bit 0x40 set are groups and are skipped. Both
            // getProgramInfo and getProgramItemInfo must have succeeded first, since a null
            // ProgramItemTbl throws here. If ProgramTbl holds the same ID more than once, the last
            // match wins, and items with no match keep their previous values.
            int i, j, k;

            for (i = 0; i < programmingTbl.ProgramItemTbl.Count; i++)
            {
                for (j = 0; j < programmingTbl.ProgramItemTbl[i].prgItems.Count; j++)
                {
                    for (k = 0; k < programmingTbl.ProgramTbl.Count; k++)
                    {
                        if (((programmingTbl.ProgramItemTbl[i].prgItems[j].ItemType & 0x40) != 0x40) && //グループでなければ
                             (programmingTbl.ProgramItemTbl[i].prgItems[j].PrgID == programmingTbl.ProgramTbl[k].PrgID))
                        {
                            programmingTbl.ProgramItemTbl[i].prgItems[j].AgstID = programmingTbl.ProgramTbl[k].AgainstPrg;
                            programmingTbl.ProgramItemTbl[i].prgItems[j].AgstType = programmingTbl.ProgramTbl[k].AgainstType;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Private setters for the tracked grid row and column; the Int16 argument widens into the
        /// int field.
        /// </summary>
        private void setGridCSelectRow(Int16 selectRow)
        {
            grdCRow = selectRow;
        }
        private void setGridCSelectCol(Int16 selectCol)
        {
            grdCCol = selectCol;
        }

        private bool checkAgainst(out Int16 oprgID, out Int16 otype)
        {
            // Searches upward from the row above the current grid cell for the nearest opening
            // instruction (a program with AgainstType 1) whose block has not been closed by a
            // paired row of type 5 or more before the current row. On success it returns that
            // program's ID and the highest pairing type already seen for it. It returns false when
            // there is no grid, when the current row is the first row, or when no such opening
            // exists.
            int i, j, k, l;
            Int16 prgID, type;
            int sblstart = 0;
            string ostr_prg, ostr_reg, ostr_col;
            bool[] exclude;

            oprgID = 0;
            otype = 0;
            if (gridView == null)
            {
                return false;
            }
            // exclude marks rows that belong to a block already closed further down, so those rows
            // are ignored when outer openings are judged.
            exclude = new bool[gridView.RowCount];

            //カレントセルの行を取得
            i = gridView.CurrentCell.RowIndex;

            for (int h = 0; h < gridView.RowCount; h++)
            {
                exclude[h] = false;
            }

            //一行目はエラー
            if (i < 1)
            {
                return false;
            }

            //今書き込む行より前にあるラベル・サブルーチンを取得
            for (j = i - 1; j >= 0; j--)
            {
                ostr_prg = getGridViewToString(1, j);
                // Rows whose column 1 begins with ; are passed over; for the other rows, column 2
                // holds the instruction name matched against ProgramTbl.
                if (Left(ostr_prg, 1) != ";")
                {
                    ostr_prg = getGridViewToString(2, j);

                    //スキャンプログラムリスト中に、該当するラベルまたはサブルーチンがないかを検索
                    for (k = 0; k < programmingTbl.ProgramTbl.Count; k++)
                    {
                        if (programmingTbl.ProgramTbl[k].PrgName == ostr_prg &&
                            programmingTbl.ProgramTbl[k].AgainstType == 1)
                        {
                            //対応番号だけ埋まっているか？
                            for (l = 0; l <= 6; l++)
                            {
                                // For each operand formatted P, the display text gives a program
                                // ID with any leading # stripped, so #12 gives 12. If the grid
                                // cell for that operand names that program and the program's
                                // AgainstType is 5, the opening row is excluded.
                                if (programmingTbl.ProgramTbl[k].FormatID.FmtID[l] == "P")
                                {
                                    ostr_reg = getGridViewToString(2 + l, j);

                                    string ostr_disp = programmingTbl.ProgramTbl[k].Disp[0].Disp[l];
                                    if (Left(ostr_disp, 1) == "#")
                                    {
                                        prgID = short.Parse(Right(ostr_disp, StringLen(ostr_disp) - 1));
                                    }
                                    else
                                    {
                                        prgID = short.Parse(ostr_disp);
                                    }

                                    for (int ii = 0; ii < programmingTbl.ProgramTbl.Count; ii++)
                                    {
                                        if (programmingTbl.ProgramTbl[ii].PrgID == prgID)
                                        {
                                            if (programmingTbl.ProgramTbl[ii].PrgName == ostr_reg)
                                            {
                                                if (programmingTbl.ProgramTbl[ii].AgainstType == 5)
                                                {
                                                    exclude[j] = true;
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            // type starts at the opening's AgainstType, which is 1, and can only
                            // rise.
                            prgID = programmingTbl.ProgramTbl[k].PrgID;
                            type = programmingTbl.ProgramTbl[k].AgainstType;
                            sblstart = 0;
                            if (exclude[j] == false)
                            {
                                //次に見つかるラベルが上のラベルのネストにあるか調べる
                                for (l = j + 1; l < i; l++)
                                {
                                    // Rows between the opening and the current row that pair with
                                    // it (AgainstPrg equals its ID) raise type when their
                                    // AgainstType is higher and not 3. The first raise to 5 or
                                    // more excludes every row from the opening to that row. For an
                                    // opening at row 2 with partners of type 2 at row 4 and type 5
                                    // at row 6, type goes 1, 2, 5 and rows 2 to 6 are excluded.
                                    ostr_col = getGridViewToString(1, l);
                                    if (Left(ostr_col, 1) != ";")
                                    {
                                        ostr_col = getGridViewToString(2, l);
                                        for (int ii = 0; ii < programmingTbl.ProgramTbl.Count; ii++)
                                        {
                                            if (programmingTbl.ProgramTbl[ii].PrgName == ostr_col &&
                                                programmingTbl.ProgramTbl[ii].AgainstPrg == prgID)
                                            {
                                                if (exclude[l] == false)
                                                {
                                                    if (programmingTbl.ProgramTbl[ii].AgainstPrg == prgID &&
                                                        programmingTbl.ProgramTbl[ii].AgainstType != 3 &&
                                                        programmingTbl.ProgramTbl[ii].AgainstType > type)
                                                    {
                                                        type = programmingTbl.ProgramTbl[ii].AgainstType;
                                                        //ラベルでチェックされた部分をスキャン
                                                        if ((type >= 5) && (sblstart == 0))//サブルーチンスキャン対象行は確認しない
                                                        {
                                                            sblstart = l;
                                                            for (int m = j; m <= l; m++)
                                                            {
                                                                exclude[m] = true;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                //条件見直し
                                if ((type < 5) ||
                                    ((type >= 5) && (sblstart == 0)))
                                {
                                    // Because type starts at 1, this is reached only when no
                                    // partner raised type to 5 or more; otherwise the outer loop
                                    // goes on to openings further up.
                                    oprgID = prgID;
                                    otype = type;
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            // No qualifying opening exists above the current row.
            return false;
        }

        public bool setVarBtn(Int16 mskType, Int16 mskRW, Int16 mskType2)
        {
            // Enables the button of each variable whose Type and rw bits are nonzero and fully
            // contained in mskType and mskRW. The Type2 bits must also be contained in mskType2,
            // unless mskType2 is 0, which accepts any Type2. The method never disables a button
            // and always returns true.
            bool bflg = true;
            //型２をチェックして、スイッチ状態を変える
            for (int i = 0; i < programmingTbl.VariableTbl.Count; i++)
            {
                // Containment test: mskType 0x06 accepts Type 0x02 because 0x06 & 0x02 = 0x02, but
                // rejects Type 0x03 because 0x06 & 0x03 = 0x02, which differs from 0x03.
                if ((mskType & programmingTbl.VariableTbl[i].Type) == programmingTbl.VariableTbl[i].Type
                    && programmingTbl.VariableTbl[i].Type != 0
                    && ((mskRW & programmingTbl.VariableTbl[i].rw) == programmingTbl.VariableTbl[i].rw)
                    && programmingTbl.VariableTbl[i].rw != 0)
                {
                    if ((mskType2 == 0) || ((mskType2 & programmingTbl.VariableTbl[i].Type2) == programmingTbl.VariableTbl[i].Type2))
                    {
                        setButtonEnable(programmingTbl.VariableTbl[i].TabNum, programmingTbl.VariableTbl[i].BtnNum, true);
                    }
                }
            }
            return bflg;
        }

        #endregion メンバ関数
    }
    #endregion プロトコルオブジェクト
}
