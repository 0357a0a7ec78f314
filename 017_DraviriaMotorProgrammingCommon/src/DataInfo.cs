using System;
using System.Collections.Generic;

/// <summary>
/// プログラム関連のクラスのクラス
/// </summary>
namespace Draviria.MotorProgrammingCommon
{
	#region 構造体定義
	/// <summary>
	/// 初期定義データ
	/// </summary>
	[Serializable]
	public class DataBasic
	{
		/// <summary>
		/// データーサイズ
		/// </summary>
		public short size;

		/// <summary>
		/// モニター表示DOT数  or 配列数
		/// </summary>
		public short count;

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public DataBasic()
		{
			// Zero in both means no size and no count until definition data is loaded.
			size = 0;
			count = 0;
		}

		/// <summary>
		/// サイズにアクセスできるプロパティ設定
		/// </summary>
		public short Size
		{
			get { return size; }
			set { size = value; }
		}

		/// <summary>
		/// モニター表示DOT数 or 配列数にアクセスできるプロパティ設定
		/// </summary>
		public short Count
		{
			get { return count; }
			set { count = value; }
		}
	};


	/// <summary>
	/// プログラム台数等の情報データ
	/// </summary>
	[Serializable]
	public class ProgramTaskInfo
	{
		/// <summary>
		/// プログラム台数最大値
		/// DGN_DrvMax
		/// </summary>
		public short TaskMax;

		/// <summary>
		///  最大ライン数(行数)
		///  DGN_Program_Line
		/// </summary>
		public short Line;

		/// <summary>
		/// 作業用データ
		/// </summary>
		public DataBasic WorkData;

		/// <summary>
		///  他プログラムポインタデータ
		/// </summary>
		public DataBasic TaskNum;

		/// <summary>
		/// エントリーポイントデータ
		/// </summary>
		public DataBasic EntryPoint;

		/// <summary>
		/// パスワードデータ
		/// </summary>
		public DataBasic PassWord;

		/// <summary>
		/// コードデータ最大サイズ
		/// </summary>
		public int CodeDataSizeMax = 1024 * 6;

		/// <summary>
		/// グループサポート(true:あり, false:なし)
		/// </summary>
		public bool GroupExist = false;

		/// <summary>
		/// エンディアン(true:リトル, false:ビッグ)
		/// </summary>
		public bool IsLittleEndian = false; 

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public ProgramTaskInfo()
		{
			// Defaults describe a single task with 1024 lines and a 6 KB code limit, in big-endian
			// order, until values read from a driver replace them.
			TaskMax = 1;
			Line = 1024;
			WorkData = new DataBasic();
			TaskNum = new DataBasic();
			EntryPoint = new DataBasic();
			PassWord = new DataBasic();
			// Repeats the field initializer, so both places must be changed together if the
			// default code size limit changes.
			CodeDataSizeMax = 1024 * 6;
			GroupExist = false;
			IsLittleEndian = false;
		}
	};


	/// <summary>
	/// ドライバ変数情報構造体
	/// </summary>
	[Serializable]
	public class VariableInfo
	{
		/// <summary>
		/// 変数コード
		/// </summary>
		public short Code;		    // 変数コード

		/// <summary>
		/// データの種類
		/// </summary>
		public short Type;	        // データの種類
		/*
			0	数値
			1	コメント文字列
			2	オフ/オン
			3	変位データ(1)
			4	変位データ(2)
		*/

		/// <summary>
		/// R/W識別ビット
		/// </summary>
		public short rw;		       // R/W識別ビット

		/// <summary>
		/// MACRO LADDER用データ種類
		/// </summary>
		public short Type2;	       // MACRO LADDER用データ種類
		
		/// <summary>
		/// データサイズ
		/// </summary>
		public short size;		// データサイズ

		/// <summary>
		/// サイズフラグ
		/// </summary>
		public bool signedFlag;

		/// <summary>
		/// 表示メッセージ
		/// </summary>
		public string Disp;      // 表示するメッセージ

		/// <summary>
		/// 回数変数のベースコード値
		/// </summary>
		public short baseCode = 0;

		/// <summary>
		/// プログラムテーブルにおけるタブ番号
		/// </summary>
		public short TabNum = 0;

		/// <summary>
		/// プログラムテーブルにおける取得ボタン番号
		/// </summary>
		public short BtnNum = 0;

		/// <summary>
		/// 属するグループID
		/// クローンの場合には属していたグループのIDを返す
		/// </summary>
		public short nGroupNo = 0;

	};

	/// <summary>
	/// データ初期定義情報
	/// </summary>
	[Serializable]
	public class DataInfo
	{
		/// <summary>
		/// データ名称
		/// </summary>
		public string GrpName;

		/// <summary>
		/// データの開始コード
		/// </summary>
		public short startCode;

		/// <summary>
		/// データ数
		/// </summary>
		public short num;

		/// <summary>
		/// データ変数サイズ
		/// </summary>
		public short size;

		/// <summary>
		/// サイズフラグ
		/// </summary>
		public bool signedFlag;

		/// <summary>
		/// データ配列
		/// </summary>
		public double[] values;	// データ配列

		public DataInfo() : base()
		{
			// Only num is reset here; values stays null until Initialize runs, and GrpName stays
			// null.
			num = 0;
		}

		/// <summary>
		/// データ配列を初期化します。
		/// </summary>
		public void Initialize()
		{
			// Zero or a negative count leaves values as null rather than an empty array, so
			// readers must check for null before indexing. Initialize must be called after num is
			// set, because the constructor does not allocate the array.
			if (0 < num)
			{
				values = new double[num];
			}
			else
			{
				values = null;
			}
		}
	};




	/// <summary>
	/// プログラムフォーマット情報表示文字列
	/// フォーマット種別文字列	フォーマット文字列	msk_ptr_tbl
	/// </summary>
	[Serializable]
	public class FormatInfo
	{
		/// <summary>
		/// フォーマット種別文字列
		/// </summary>
		public string FmtName;

		/// <summary>
		/// フォーマットID
		/// </summary>
		public string FmtID;

		/// <summary>
		/// 文字列
		/// </summary>
		public string FmtDisp;

		/// <summary>
		/// typeマスクデータ
		/// </summary>
		public short mskType;

		/// <summary>
		/// R/Wマスクデータ
		/// </summary>
		public short mskRW;

		/// <summary>
		/// Type2マスクデータ
		/// </summary>
		public short mskType2;

		/// <summary>
		/// 数値データ表示設定
		/// </summary>
		public int dataScale;
	};

	/// <summary>
	/// プログラムフォーマットの文字列を保持する構造体
	/// </summary>
	[Serializable]
	public class prgFormat
	{
		/// <summary>
		/// プログラムで設定しているフォーマットを保持する。
		/// ※フォーマットIDで渡す
		/// </summary>
		public string[] FmtID;

		/// <summary>
		/// プログラムで設定したフォーマットが符号つき無い場合、符号なしに設定する　true
		/// ※設定できないフォーマットなら符号つきに設定する
		/// </summary>
		public bool[] unsignedFlg;

		public prgFormat()
		{
			// Seven slots per program line, matching the seven entries in prgDisp, prgMask and
			// GroupMaskCode; code indexing these arrays together relies on all four having the
			// same length.
			FmtID = new string[7];
		    unsignedFlg = new bool[7];
		}
	};

	/// <summary>
	/// プログラムの表示文字列(最大2つまで)を保持する構造体
	/// </summary>
	[Serializable]
	public class prgDisp
	{
		public string[] Disp;

		public prgDisp() 
		{
			// Seven slots, kept the same length as the format and mask arrays of a program entry.
			Disp = new string[7];
		}
	};

	/// <summary>
	/// プログラムの文書を保持する構造体
	/// </summary>
	[Serializable]
	public class prgMask
	{
		public string[] mask;	    // コード以降の文書

		//プログラム文書の代入データの数値が正常かチェックする(範囲設定を行う)
		//true:チェックする,false:しない
		// ※Data_Selectで選択可能な場合はチェック不要(リストで選択するので、リストから外れたものは表示されない)
		// ※モニタ表示する場合は代入チェック不要(単位文字列が含まれる)
		public bool[] valflg;

		public prgMask() 
		{
			// mask and valflg are parallel: valflg[i] says whether the value for mask[i] is
			// range-checked, so both must stay the same length.
			mask = new string[7];
			valflg = new bool[7];
		}
	};

	/// <summary>
	/// プログラム文書から、グループを取得した時の文書を保持する構造体
	/// ※prgMask構造体と同じ機能を持たせるもの
	/// </summary>
	[Serializable]
	public class GroupMaskCode
	{
		public string[] MaskCode;	    // コード以降の文書
		public GroupMaskCode()
		{
			// Same length as prgMask.mask so a group-substituted text can stand in for the
			// original slot by slot.
			MaskCode = new string[7];
		}
	};


	/// <summary>
	/// プログラム情報構造体
	/// </summary>
	[Serializable]
	public class ProgramInfo
	{
		/// <summary>
		/// プログラムID
		/// </summary>
		public short PrgID;

		/// <summary>
		/// プログラムテーブルを拡張した場合のタブ番号
		/// </summary>
		public short TabNum = 0;

		/// <summary>
		/// プログラムテーブルを拡張した場合の取得ボタン番号
		/// </summary>
		public short BtnNum = 0;

		/// <summary>
		/// プログラム名
		/// </summary>
		public string PrgName;
		
		/// <summary>
		/// 対象プログラムのプログラムID
		/// </summary>
		public short AgainstPrg;

		/// <summary>
		/// 参照種別
		/// 		0xff:　		親
		/// 		0x00-0x0F：	孫
        ///         0x00-0x1f:  孫(ParameterBox_M)
		/// </summary>
		public byte AgainstType;

		/// <summary>
		/// 親プログラムの次の取得データの種別
		/// </summary>
		public short AgainstNextType;

		/// <summary>
		/// コードサイズ
		/// </summary>
		public short CodeSize;

		/// <summary>
		/// ベースコード
		/// </summary>
		public string baseCode;

		/// <summary>
		/// データ種類
		/// </summary>
		public string TypeMask;

		/// <summary>
		/// 機能
		/// </summary>
		public string FuncMask;

		/// <summary>
		/// フォーマット
		/// </summary>
		public prgFormat FormatID;

		/// <summary>
		/// コード以降の文書
		/// </summary>
		public prgMask mask;	

		/// <summary>
		/// プログラムの表示フラグ
		/// </summary>
		public short DispFlg;

		/// <summary>
		/// プログラム表示個数
		/// </summary>
		public short DispCount = 0;

		/// <summary>
		/// 関数マスクのプログラム指定
		/// </summary>
		public List<prgDisp> Disp;

		public string ValMask;

		/// <summary>
		/// マスクで指定した対象プログラムID
		/// </summary>
		public string[] AddressPrg;

		/// <summary>
		/// マスクで指定した参照先
		/// </summary>
		public string[] AddressType;

		/// <summary>
		/// 孫プログラムの先頭を表示するっためのマスク(先頭に表示させない場合は除く)
		/// </summary>
        public string[] AddressMask;

		/// <summary>
		/// 「ラベル,(次のラベルへ),NEST」のマスクの保存用
		/// </summary>
		public string LabelNestMask;

        /// <summary>
        /// マスク文書に「!group(番号)」が含まれていた場合、変更後のマスク文書を保持する構造体
        /// </summary>
        public GroupMaskCode GroupMask;



		public ProgramInfo() 
		{
			// Starts empty; DispCount is not kept in step with this list automatically.
			Disp = new List<prgDisp> { };
			// Three target program IDs, three reference types and three head masks are parallel
			// arrays indexed together.
			AddressPrg = new string[3];
			AddressType = new string[3];
            AddressMask = new string[3];
			FormatID = new prgFormat();
			mask = new prgMask();
            GroupMask = new GroupMaskCode();
		}

	};

	/// <summary>
	/// 各プログラム初期定義情報
	/// </summary>
	[Serializable]
	public class prgItemInfo
	{
		/// <summary>
		/// タイトル名称
		/// </summary>
		public string itemName;

		/// <summary>
		/// ToolTipメッセージ
		/// </summary>
		public string itemHelp;

		/// <summary>
		/// 画面表示の有無
		/// </summary>
		public bool dispFlag;

		/// <summary>
		/// 項目種別
		/// </summary>
		public byte itemType;

		/// <summary>
		/// プログラムID
		/// </summary>
		public short prgID;

		/// <summary>
		/// 参照するプログラムの先頭から数えた項目ID
		/// </summary>
		public short agstID;

		/// <summary>
		/// 参照種別 
		///   0xff：親
		///   0x00～0x1F：孫
		/// </summary>
		public byte agstType;

		/// <summary>
		/// 入出力変数
		/// </summary>
		public short variableCode;

		/// <summary>
		/// 入出力フラグ 
		///   bit0:Read	
		///   bit1:Write	
		/// </summary>
		public byte rwFlag;

		/// <summary>
		/// 属するグループのID
		/// 0と40000番台はグループ対象外のデータ
		/// </summary>
		public short nGroupNo;



        /// <summary>
		/// タイトル名称
		/// </summary>
		public string ItemName
		{
			get { return itemName; }
		}

		/// <summary>
		/// helpメッセージ
		/// </summary>
		public string ItemHelp
		{
			get { return itemHelp; }
		}

		/// <summary>
		/// 画面表示の有無
		/// </summary>
		public bool DispFlag
		{
			get { return dispFlag; }
		}

		/// <summary>
		/// 項目種別
		/// </summary>
		public byte ItemType
		{
			get { return itemType; }
		}

		/// <summary>
		/// プログラムID
		/// </summary>
		public short PrgID
		{
			get { return prgID; }
		}

		/// <summary>
		/// 参照するプログラムの先頭から数えた項目ID
		/// </summary>
		public short AgstID
		{
			get { return agstID; }
			set { agstID = value; }
		}

		/// <summary>
		/// 参照種別 
		///   0xff：親
		///   0x00～0x1F：孫
		/// </summary>
		public byte AgstType
		{
			get { return agstType; }
			set { agstType = value; }
		}

		/// <summary>
		/// 入出力変数
		/// </summary>
		public short VariableCode
		{
			get { return variableCode; }
			set { variableCode = value; }
		}

		/// <summary>
		/// 入出力フラグ 
		///   bit0:Read	
		///   bit1:Write	
		/// </summary>
		public byte RwFlag
		{
			get { return rwFlag; }
			set { rwFlag = value; }
		}

		/// <summary>
		/// 属するグループのID
		/// 0と40000番台はグループ対象外のデータ
		/// </summary>
		public short GroupNo
		{
			get { return nGroupNo; }
			set { nGroupNo = value; }
		}

	};

    /// <summary>
    /// 文字列変更用データを保存する構造体
    /// </summary>
    [Serializable]
    public class ImpChangeString
    {

        /// <summary>
        /// 変更対象文字列
        /// </summary>
        public string targetStr;

        /// <summary>
        /// 変更後文字列
        /// </summary>
        public string changeStr; 

        /// <summary>
        /// 該当行番号リスト
        /// </summary>
        public List<int> line;

        /// <summary>
        /// 変更対象文字列
        /// </summary>
        public string TargetStr
        {
            get { return targetStr; }
        }

        /// <summary>
        /// 変更後文字列
        /// </summary>
		public string ChangeStr
        {
            get { return changeStr; }
        }

        public ImpChangeString()
        {
            // The line list starts empty, and targetStr and changeStr stay null until assigned.
            line = new List<int> { };
        } 
    }

	/// <summary>
	/// ドライバプログラム情報構造体
	/// </summary>
	[Serializable]
	public class ProgramItemInfo
	{
	    /// <summary>
		/// プログラム情報
		/// </summary>
		public List<prgItemInfo> prgItems;

        /// <summary>
		/// グループ名
		/// </summary>
		public string GroupName;

		public ProgramItemInfo() 
		{
			// GroupName stays null until assigned.
			prgItems = new List<prgItemInfo> { };
		}
	};
	#endregion

	#region クラス定義

	/// <summary>
	/// 汎用の文字列リスト保持クラス
	/// </summary>
	public class ListInfo
	{
		/// <summary>
		/// ドライバ上で走っている
		/// または、走っていた可能性のあるプログラムのプログラム名リスト
		/// </summary>
		public List<string> runListNames;

		/// <summary>
		/// ドライバ上で走っているかいないかに関わらず、
		/// ドライバに現在ロードされているプログラムのプログラム名リスト
		/// </summary>
		public List<string> ListNames;

		public ListInfo()
		{
			// Both name lists start empty.
			runListNames = new List<string> { };
			ListNames = new List<string> { };
		}
	};


	/// <summary>
	/// ドライバプログラムラベル情報構造体
	/// </summary>
	public class LabelInfo
	{
		/// <summary>
		/// ラベル名
		/// </summary>
		public string lblName;

		/// <summary>
		/// 該当プログラムポインタ
		/// </summary>
		public short lblPnt;

		/// <summary>
		/// 該当ライン
		/// </summary>
		public short lblLine;

		public LabelInfo() 
		{ 
			// The name starts empty rather than null; the pointer and line stay zero until set.
			lblName = "";
		}

		/// <summary>
		/// ラベル名目
		/// </summary>
		public string LblName
		{
			get { return lblName; }

			set { lblName = value; }
		}

		/// <summary>
		/// 該当プログラムポインタ
		/// </summary>
		public short LblPnt
		{
			get { return lblPnt; }
			set { lblPnt = value; }
		}

		/// <summary>
		/// 該当ライン
		/// </summary>
		public short LblLine
		{
			get { return lblLine; }
			set { lblLine = value; }
		}
	};


	/// <summary>
	/// ドライバプログラムのサブルーチン構造体
	/// </summary>
	[Serializable]
	public class SubroutineInfo
	{
		/// <summary>
		/// サブルーチン名
		/// </summary>
		public string subName;

		/// <summary>
		/// 開始ライン
		/// </summary>
		public short subStartLine;

		/// <summary>
		/// 終了ライン
		/// </summary>
		public short subEndLine;

		/// <summary>
		/// 該当プログラムポインタ
		/// </summary>
		public short subPnt;

		/// <summary>
		/// サブルーチン内使用中のラベル
		/// </summary>
		public List<LabelInfo> lbls;

		public SubroutineInfo()
		{
			// Starts with no labels; the start and end lines stay zero until set.
			lbls = new List<LabelInfo> { };
		}

		/// <summary>
		/// サブルーチン名
		/// </summary>
		public string SubName
		{
			get { return subName; }

			set { subName = value; }
		}

		/// <summary>
		/// 開始ライン
		/// </summary>
		public short SubStartLine
		{
			get { return subStartLine; }
			set { subStartLine = value; }
		}

		/// <summary>
		/// 終了ライン
		/// </summary>
		public short SubEndLine
		{
			get { return subEndLine; }
			set { subEndLine = value; }
		}

		/// <summary>
		/// 該当プログラムポインタ
		/// </summary>
		public short SubPnt
		{
			get { return subPnt; }
			set { subPnt = value; }
		}

	};



	/// <summary>
	/// 初期定義情報管理用クラス
	/// </summary>
	[Serializable]
	public class ProgrammingInfo
	{
		/// <summary>
		/// ドライバ変数情報
		/// </summary>
		public List<VariableInfo> VariableTbl;

		/// <summary>
		/// データ初期定義情報
		/// </summary>
		public List<DataInfo> DataTbl;

		/// <summary>
		/// プログラムフォーマット情報表示文字列
		/// </summary>
		public List<FormatInfo> FormatTbl;

		/// <summary>
		/// プログラム情報
		/// </summary>
		public List<ProgramInfo> ProgramTbl;

		/// <summary>
		/// 各プログラム初期定義情報
		/// </summary>
		public List<ProgramItemInfo> ProgramItemTbl;

		/// <summary>
		/// ドライバプログラムラベル情報
		/// </summary>
		public ProgramInfo LabelTbl;

		/// <summary>
		/// プログラムテーブル情報
		/// </summary>
		public ProgramSettingInfo ProgramSettingTbl;

		/// <summary>
		/// 文字列変更リスト情報
		/// </summary>
		public List<ImpChangeString> ImpChangeStringTbl;

		/// <summary>
		/// エクセルシートの編集情報(保存ファイル名と同一ではない)
		/// </summary>
		public string path;

		public ProgrammingInfo()
		{
			VariableTbl = new List<VariableInfo>() { };
			DataTbl = new List<DataInfo>() { };
			FormatTbl = new List<FormatInfo>() { };
			ProgramTbl = new List<ProgramInfo>() { };
			ProgramItemTbl = new List<ProgramItemInfo>() { };
			// LabelTbl reuses the ProgramInfo shape so label commands carry the same format and
			// mask fields as other program entries.
			LabelTbl = new ProgramInfo();
			// Also creates a default ProgramTaskInfo, so the task settings are never null even
			// before anything is read from a driver.
			ProgramSettingTbl = new ProgramSettingInfo();

            ImpChangeStringTbl = new List<ImpChangeString>() { };
		}
	};

	/// <summary>
	/// 編集情報を保持するクラス
	/// </summary>
	public class prgEditInfo
	{
		/// <summary>
		/// プログラムのネスト数
		/// </summary>
		public short prgNestInfo;

		/// <summary>
		/// プログラムリスト上で、表記のネスト数チェック用
		/// </summary>
		public short prgChkNestInfo;

		/// <summary>
		/// プログラム１ライン時のコードサイズ
		/// </summary>
		public short prgOffset;

		/// <summary>
		/// プログラムのネスト数
		/// </summary>
		public short PrgNestInfo
		{
			get { return prgNestInfo; }
			set { prgNestInfo = value; }
		}

		/// <summary>
		/// プログラムリスト上で、表記のネスト数チェック用
		/// </summary>
		public short PrgChkNestInfo
		{
			get { return prgChkNestInfo; }
			set { prgChkNestInfo = value; }
		}

		/// <summary>
		/// プログラム１ライン時のコードサイズ
		/// </summary>
		public short PrgOffset
		{
			get { return prgOffset; }
			set { prgOffset = value; }
		}
	};

	/// <summary>
	/// タスク毎のプログラム編集の情報を取得するクラス
	/// </summary>
	public class prgEditTaskInfo
	{
		/// <summary>
		/// タスク名
		/// </summary>
		public string taskName;

		/// <summary>
		/// プログラム行数
		/// </summary>
		public int prgLine;

		/// <summary>
		/// プログラムサイズ
		/// </summary>
		public int prgSize;

		/// <summary>
		/// JUMP_ForInstruction関数で求められるタスクごとの相対値
		/// </summary>
		public int prgOffset;

		/// <summary>
		/// プログラムの編集情報保持用
		/// </summary>
		public List<prgEditInfo> PrgEditTbl;

        public prgEditTaskInfo()
        {
            // Every counter starts at zero and the name is empty, so a new task reads as an empty
            // program.
            taskName = "";
            PrgEditTbl = new List<prgEditInfo> { };

            prgLine = 0;
            prgSize = 0;
            prgOffset = 0;
        }

		/// <summary>
		/// タスク名
		/// </summary>
		public string TaskName
		{
			get { return taskName; }
			set { taskName = value; }
		}

		/// <summary>
		/// プログラム行数
		/// </summary>
		public int PrgLine
		{
			get { return prgLine; }
			set { prgLine = value; }
		}

		/// <summary>
		/// プログラムサイズ
		/// </summary>
		public int PrgSize
		{
			get { return prgSize; }
			set { prgSize = value; }
		}

		/// <summary>
		/// JUMP_ForInstruction関数で求められるタスクごとの相対値
		/// </summary>
		public int PrgOffset
		{
			get { return prgOffset; }
			set { prgOffset = value; }
		}
	};


	/// <summary>
	/// CODEデータの実体を保存するクラス
	/// </summary>
	public class CodeData1
	{
		/// <summary>
		/// 変更用CODEデータ保持文字列
		/// </summary>
		public byte[] dt;

		public CodeData1()
		{
			// The buffer is always 4096 bytes regardless of how much code is stored; callers have
			// to track the used length themselves, since nothing here records it.
			dt = new byte[4096];
		}
	};

	public class CodeData
	{
		/// <summary>
		/// 変更用CODEデータ保持文字列
		/// </summary>
		public List<byte> dt;

        public CodeData()
		{
			// Unlike CodeData1, this holds code as a growable list, so its Count is the actual
			// code length and starts at zero.
			dt = new List<byte> { };
		}
	};


	/// <summary>
	/// USERデータの実体を保存するクラス
	/// </summary>
	public class UserData
	{
		/// <summary>
		/// 変数の種類
		/// </summary>
		public string name;

		/// <summary>
		/// 変数の使用数
		/// </summary>
		public int size;

		/// <summary>
		/// 変更用USERデータ保持配列
		/// </summary>
		public List<double> dt;

		public UserData()
		{
			// name stays null and size stays zero; size is kept separately from dt.Count.
			dt = new List<double> { };
		}
	};



	/// <summary>
	/// CODEBLOCKデータを保存するクラス
	/// </summary>
	public class PrgCodeDataTbl
	{
		/// <summary>
		/// プログラム名
		/// </summary>
		public byte[] PrgNameB;

		/// <summary>
		/// モニタNo
		/// </summary>
		public byte[] PrgNumB;

		/// <summary>
		/// 作成ツール名
		/// </summary>
		public byte[] ToolNameB;

		/// <summary>
		/// ツールVer情報
		/// </summary>
		public byte[] ToolVerB;

		/// <summary>
		/// 編集開始時間
		/// </summary>
		public byte[] EdStartTimeB;

		/// <summary>
		/// 保存時間
		/// </summary>
		public byte[] EdRenewTimeB;

		/// <summary>
		/// DeviceType作成情報
		/// </summary>
		public byte[] DeviceTypeB;

		/// <summary>
		/// コードプログラムサイズ
		/// </summary>
		public byte[] prgSizeB;

		/// <summary>
		/// コードプログラムライン数
		/// </summary>
		public byte[] PrgLineB;

		/// <summary>
		/// コードサム
		/// </summary>
		public ushort CodeSum;

		/// <summary>
		/// データサム
		/// </summary>
		public ushort DataSum;

		/// <summary>
		/// CODEデータ
		/// </summary>
		public List<CodeData> CDatas;

		/// <summary>
		/// USERデータ
		/// </summary>
		public List<UserData> UDatas;

		/// <summary>
		/// RESERVEDATAデータ
		/// </summary>
		public List<UserData> ReserveDatas;

		/// <summary>
		/// 他プログラム台数
		/// </summary>
		public ushort TaskNum;

		/// <summary>
		/// エントリーポイントデータ
		/// </summary>
		public List<short> EntryPointDatas;

		/// <summary>
		/// パスワードデータ
		/// </summary>
		public string PassWordData;

		public PrgCodeDataTbl() 
		{
			// Fixed header field widths in bytes: name 16, monitor number 4, tool name 12, tool
			// version 12, each time 14, device type 16, program size 4, line count 2. Code that
			// fills or reads these arrays must copy exactly these lengths, so changing one shifts
			// every field after it in any layout built from them in this order.
			PrgNameB = new byte[16];
			PrgNumB = new byte[4];
			ToolNameB = new byte[12];
			ToolVerB = new byte[12];
			EdStartTimeB = new byte[14];
			EdRenewTimeB = new byte[14];
			DeviceTypeB = new byte[16];
			prgSizeB = new byte[4];
			PrgLineB = new byte[2];
            CDatas = new List<CodeData> { };
			UDatas = new List<UserData> { };
			ReserveDatas = new List<UserData> { };
			// Checksums and the task count start at zero; EntryPointDatas starts empty and the
			// password starts as an empty string rather than null.
			TaskNum = 0;
			EntryPointDatas = new List<short>{};			
			PassWordData = "";
        }
    };

	/// <summary>
	/// プログラムテーブルのユーザが保持したくないデータを選択する情報を保持する構造体
	/// </summary>
	[Serializable]
	public class SettingInfo
	{
		/// <summary>
		/// 表示個数
		/// </summary>
		public byte data;

		/// <summary>
		/// ドライバプログラム保存時のheader情報に保存するかどうかの判定
		/// </summary>
		public bool programFlag;
 
		/// <summary>
		/// Excel保存時に保存するかどうかの判定
		/// </summary>
		public bool csvFlag;

		public SettingInfo()
		{
			// All flags start false, so by default no header item is written to the driver program
			// header or to the Excel output until the user selects it.
			data = 0;
			programFlag = false;
			csvFlag = false;
		}
	}

	/// <summary>
	/// プログラムテーブルのユーザが保持したくないデータを選択する情報を保持する構造体
	/// これらの情報は保存の有無に関わらず、ドライバから取得したデータを保持する
	/// </summary>
	[Serializable]
	public class ProgramSettingInfo
	{
		/// <summary>
		/// ドライバから取得したリモコン情報
		/// </summary>
		public ProgramTaskInfo programTask;

		/// <summary>
		/// プログラム名の可否
		/// </summary>
		public SettingInfo prgName;

		/// <summary>
		/// モニタ番号の可否
		/// </summary>
		public SettingInfo monitorNo;

		/// <summary>
		/// 作成ツール名の可否
		/// </summary>
		public SettingInfo sftName;

		/// <summary>
		/// 作成ツールバージョン情報の可否
		/// </summary>
		public SettingInfo sftVersion;

		/// <summary>
		/// 編集開始時間の可否
		/// </summary>
		public SettingInfo startDate;

		/// <summary>
		/// 保存時間の可否
		/// </summary>
		public SettingInfo changeDate;

		/// <summary>
		/// デバイスタイプの可否
		/// </summary>
		public SettingInfo typeName;

		/// <summary>
		/// プログラムサイズの可否
		/// </summary>
		public SettingInfo prgSize;

		/// <summary>
		/// プログラム行数の可否
		/// </summary>
		public SettingInfo prgLine;

		/// <summary>
		/// データサム数の可否
		/// </summary>
		public SettingInfo dataSUM;

		/// <summary>
		/// プログラムサム数の可否
		/// </summary>
		public SettingInfo prgSUM;
     
		/// <summary>
		/// 保存日の可否
		/// </summary>
		public SettingInfo saveDate;

		/// <summary>
		/// コード保存の選択
		/// </summary>
		public SettingInfo codeInfo;

		public ProgramSettingInfo()
		{
			// Each header item gets its own SettingInfo instance, so changing one item's flags
			// never affects another.
			programTask = new ProgramTaskInfo();
			prgName = new SettingInfo();
			monitorNo = new SettingInfo();
			sftName = new SettingInfo();
			sftVersion = new SettingInfo();
			startDate = new SettingInfo();
			changeDate = new SettingInfo();
			typeName = new SettingInfo();
			prgSize = new SettingInfo();
			prgLine = new SettingInfo();
			dataSUM = new SettingInfo();
			prgSUM = new SettingInfo();
			saveDate = new SettingInfo();
			codeInfo = new SettingInfo();
		}
	}

	/// <summary>
	/// 取得した情報を配列として保持する文字列(プログラム)
	/// </summary>
	[Serializable]
	public class ImportProgramInfo
	{
		/// <summary>
		/// プログラムの文字列保持用
		/// </summary>
		public string[] prg;
		/// <summary>
		/// プログラムの文字列保持用
		/// </summary>
		public ImportProgramInfo()
		{
			// Each imported program row holds ten text columns.
			prg = new string[10];
		}
	};

	/// <summary>
	/// 取得した情報を配列として保持する文字列(データ)
	/// </summary>
	[Serializable]
	public class ImportDataInfo
	{
		/// <summary>
		/// データの文字列保持用
		/// </summary>
		public string[] data;
		/// <summary>
		/// データの文字列保持用
		/// </summary>
		public ImportDataInfo()
		{
			// Each imported data row holds four text columns.
			data = new string[4];
		}
	};

	/// <summary>
	/// ドライバから取得したプログラムの情報を保持する構造体
	/// </summary>
	[Serializable]
	public class ImportProgramTbl
	{
		/// <summary>
		/// ドライバから取得したプログラムの情報を保持する構造体
		/// ImportProgramInfo構造体の情報を保持する構造体
		/// </summary>
		public List<ImportProgramInfo> impPrgTbl;
		/// <summary>
		/// ドライバから取得したプログラムの情報を保持する構造体
		/// </summary>
		public ImportProgramTbl()
		{
			impPrgTbl = new List<ImportProgramInfo> { };
		}

	};

	/// <summary>
	/// ドライバから取得したデータの情報を保持する構造体
	/// </summary>
	[Serializable]
	public class ImportDataTbl
	{
		/// <summary>
		/// ドライバから取得したデータの情報を保持する構造体
		/// ImportDataInfo構造体の情報を保持する構造体
		/// </summary>
		public List<ImportDataInfo> impDataTbl;
		/// <summary>
		/// ドライバから取得したデータの情報を保持する構造体
		/// </summary>
		public ImportDataTbl()
		{
			impDataTbl = new List<ImportDataInfo> { };
		}
	};

	/// <summary>
	/// ドライバから取得した情報を保持する構造体
	/// </summary>
	[Serializable]
	public class ImportInfo
	{
		// Ver.2.2.8追加　プログラム解析情報　■
		/// <summary>
		/// プログラム名の情報
		/// </summary>
		public string PrgName;

		/// <summary>
		/// モニタ番号情報
		/// </summary>
		public string PrgNum;

		/// <summary>
		/// 作成ツール名の情報
		/// </summary>
		public string ToolName;

		/// <summary>
		/// ツールバージョン情報
		/// </summary>
		public string ToolVer;

		/// <summary>
		/// ダウンロード開始時間情報
		/// </summary>
		public string EdStartTime;

		/// <summary>
		/// ダウンロード変更時間情報
		/// </summary>
		public string EdRenewTime;

		/// <summary>
		/// デバイスタイプの情報
		/// </summary>
		public string DeviceType;

		/// <summary>
		/// プログラムサイズ情報
		/// </summary>
		public int prgSize;

		/// <summary>
		/// 行数情報
		/// </summary>
		public short PrgLine;

		/// <summary>
		/// データサム情報
		/// </summary>
		public ushort DataSum;

		/// <summary>
		/// プログラムサム情報
		/// </summary>
		public ushort CodeSum;


		/// <summary>
		/// プログラム情報
		/// </summary>
		public List<ImportProgramTbl> impPrg;

		/// <summary>
		/// データ情報
		/// </summary>
		public List<ImportDataTbl> impData;

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public ImportInfo()
		{
            // Header strings stay null until filled, and only the two lists are created.
            impPrg = new List<ImportProgramTbl>{};
			impData = new List<ImportDataTbl>{};
		}
	}
	#endregion


	/// <summary>
	/// ドライバから取得したプログラム動作信号情報を保持するクラス
	/// </summary>
	public class ProgramRunStatus
	{
		/// <summary>
		/// プログラム動作ステータス
		/// </summary>
		public List<string> prgStatus;

		/// <summary>
		/// プログラムのループ回数(数値を文字列に変換したものを保持)
		/// </summary>
		public List<int> prgCounts;

		public ProgramRunStatus()
		{
			prgStatus = new List<string> { };
            // prgStatus and prgCounts are separate lists, so keeping them the same length is up to
            // the code that fills them.
            prgCounts = new List<int>{};
		}
	}
}
