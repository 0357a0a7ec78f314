/*
 * Wraps one device variable (an Fdt_DtmVariable) and exposes it as string properties for its
 * value, unit, ranges, access rights, status and descriptor. Reads go from Fdt_Value.GroupInValue
 * to a display string or a variant, and then to a static Get helper chosen by the concrete type of
 * GroupInVariant; writes go through matching Set helpers that parse text back into the variable.
 * Integral and floating numbers with a display format are formatted through the native
 * numformat.dll. A dictionary shared across instances, keyed by the escaped path, holds a snapshot
 * of each value taken at construction. Culture and range list are built lazily and then cached.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Xml.Serialization;
using Draviria.DeviceSchema;
using Draviria.Integration.Properties;

namespace Draviria.Integration
{
    /// <summary>
    /// デバイスのパラメータスキーマを表すクラスです。
    /// </summary>
    public class Parameter : IParameter
    {
        #region フィールド---------------------------------------------------

        /// <summary>
        /// デフォルト値を表す接頭辞。
        /// </summary>
        private const string DefaultValuePrefix = "[default=";

        /// <summary>
        /// デフォルト値を表す接尾辞。
        /// </summary>
        private const string DefaultValueSuffix = "]";

        /// <summary>
        /// 変数が属するグループ名。
        /// </summary>
        private string mGroupName;

        /// <summary>
        /// デバイス変数。
        /// </summary>
        private Fdt_DtmVariable mDtmVariable;

        /// <summary>
        /// 値域リスト。
        /// </summary>
        private List<IParameterRange> mRanges;

        /// <summary>
        /// 現在値。
        /// </summary>
        private IDictionary<string, string> mCurrentValues;

        /// <summary>
        /// カルチャ情報。
        /// </summary>
        private CultureInfo mCulture = null;

        /// <summary>
        /// 日本カルチャ情報。
        /// </summary>
        private CultureInfo mJapaneseCulture = null;
        #endregion

        #region DLLインポート---------------------------------------------------
        /// <summary>
        /// Native formatter entry points, marshalled as UTF-16 because of CharSet.Unicode.
        /// GetNumberDataString passes a StringBuilder of capacity 64 and that capacity as dstSize.
        /// It treats a false return as a formatting failure and falls back to the invariant decimal
        /// text of the number.
        /// </summary>
        [DllImport("numformat.dll", CharSet = CharSet.Unicode)]
        protected static extern bool FormatInt64(
           StringBuilder dstBuf, UInt32 dstSize, String format, Int64 value);

        /// <summary>
        /// Called only for the float and double data types. It receives the decimal converted to
        /// double, so digits beyond double precision are lost before the format is applied.
        /// </summary>
        [DllImport("numformat.dll", CharSet = CharSet.Unicode)]
        protected static extern bool FormatDouble(
           StringBuilder dstBuf, UInt32 dstSize, String format, Double value);
        #endregion

        #region プロパティ-------------------------------------------------

        /// <summary>
        /// カルチャ情報。
        /// </summary>
        public CultureInfo Culture
        {
            get
            {
                // 遅延初期化
                if (mCulture == null)
                {
                    // The thread culture is captured on the first read and kept for this
                    // instance's lifetime, so later culture changes on the thread do not change
                    // the separator replacement in ValueString or RangesString. RangesString reads
                    // its list separator from the current thread on every call instead.
                    mCulture = Thread.CurrentThread.CurrentCulture;
                }
                return mCulture;
            }
        }

        /// <summary>
        /// 日本カルチャ情報。
        /// </summary>
        public CultureInfo JapaneseCulture
        {
            get
            {
                // 遅延初期化
                if (mJapaneseCulture == null)
                {
                    // useUserOverride is false, so the number format comes from the culture's
                    // built-in defaults rather than user settings on the machine. Only its
                    // NumberDecimalSeparator is used: it is the text searched for in formatted
                    // numbers and replaced with Culture's separator.
                    mJapaneseCulture = new CultureInfo("ja-JP", false);
                }
                return mJapaneseCulture;
            }
        }

        #endregion

        #region コンストラクタ---------------------------------------------

        /// <summary>
        /// パラメータ スキーマのインスタンスを初期化します。
        /// </summary>
        public Parameter(string groupName, Fdt_DtmVariable dtmVariable, IDictionary<string, string> currentValues)
        {
            mGroupName = groupName;
            mDtmVariable = dtmVariable;
            mCurrentValues = currentValues;

            // currentValues is shared across parameters and keyed by Path. The first instance
            // built for a path records the value the variable holds at that moment, and later
            // instances with the same path leave that entry alone. CurrentValueString keeps
            // returning this snapshot even after the ValueString setter changes the variable. An
            // unreadable value is still recorded, as an empty string, because the ValueString
            // getter never returns null. Passing null disables snapshots completely.
            if (currentValues != null)
            {
                string path = Path;
                if (!currentValues.ContainsKey(path))
                {
                    currentValues.Add(path, this.ValueString);
                }
            }
        }

        #endregion

        #region プロパティ -------------------------------------------------


        /// <summary>
        /// パラメーターの名前を取得します。
        /// </summary>
        public virtual string Name
        {
            get
            {
                return (mDtmVariable == null) ? String.Empty : mDtmVariable.name;
            }
        }

        /// <summary>
        /// 変数が属するグループ名を取得します。
        /// </summary>
        public virtual string GroupName
        {
            get { return mGroupName; }
        }

        /// <summary>
        /// データの階層構造上の位置(パス)を取得します。
        /// コンテナのグループ名と変数名で構成される。
        /// </summary>
        public virtual string Path
        {
            get
            {
                // Both parts are percent-escaped, so a '/' inside a name cannot be mistaken for
                // the separator. For example, group "Group A" with name "x/y" gives
                // "Group%20A/x%2Fy". An empty or null group gives only the escaped name, here
                // "x%2Fy".
                if (String.IsNullOrEmpty(mGroupName))
                {
                    return Uri.EscapeDataString(Name);
                }
                else
                {
                    string escapedGroupName = Uri.EscapeDataString(mGroupName);
                    string escapedName = Uri.EscapeDataString(Name);
                    return escapedGroupName + "/" + escapedName;
                }
            }
        }


        /// <summary>
        /// パラメーターの説明をデバイスから取得します。 
        /// </summary>
        public virtual string Descriptor
        {
            get
            {
                string text = (mDtmVariable == null) ? String.Empty : mDtmVariable.descriptor;
                if (text == null) text = string.Empty;
                // The default suffix is recognised only when "[default=" occurs somewhere and the
                // whole text ends with "]". Everything before the first "[default=" is returned
                // unchanged, trailing spaces included, so "Speed [default=10]" yields "Speed ".
                // Text such as "Speed [default=10] rpm" does not end with "]" and is returned
                // whole.
                int start = text.IndexOf(DefaultValuePrefix);
                bool end = text.EndsWith(DefaultValueSuffix, StringComparison.Ordinal);
                return (start >= 0 && end) ? text.Substring(0, start) : text;
            }
        }


        /// <summary>
        /// 値域のデータの読み取りアクセスがあるかどうかを示します。
        /// </summary>
        public virtual bool ValueReadAccess
        {
            get
            {
                // Readable only when the value element explicitly specifies readAccess and that
                // access is anything other than Common_Access_none. A missing variable, a missing
                // value and an unspecified attribute all give false.
                Fdt_Value value = (mDtmVariable == null) ? null : mDtmVariable.Value;
                return (value == null) ? false
					: (value.readAccessSpecified) ? !(value.readAccess == Fdt_Access.Common_Access_none)
                    : false; // 未指定
            }
        }


        /// <summary>
        /// 値域のデータの書き込みアクセスがあるかどうかを示します。
        /// ※値域が表示変数の場合は常にfalseを返すように変更。
        /// </summary>
        public virtual bool ValueWriteAccess
        {
            get
            {
                Fdt_Value value = (mDtmVariable == null) ? null : mDtmVariable.Value;
                // Display values are rejected first, whatever their writeAccess says, which
                // matches the ValueString setter throwing for display values. Other values follow
                // the same rule as ValueReadAccess, applied to writeAccess.
                object variable = (value == null) ? null : value.GroupInValue;
                return (variable is Fdt_Display) ? false
                    : (value == null) ? false
                    : (value.writeAccessSpecified) ? !(value.writeAccess == Fdt_Access.Common_Access_none)
                    : false; // 未指定。
            }
        }



        /// <summary>
        /// パラメーターの既定値を取得します。
        /// </summary>
        public virtual string DefaultValueString
        {
            get
            {
                string text = (mDtmVariable == null) ? String.Empty : mDtmVariable.descriptor;
                if (text == null) text = string.Empty;
                int start = text.IndexOf(DefaultValuePrefix);
                bool end = text.EndsWith(DefaultValueSuffix, StringComparison.Ordinal);
                if (start >= 0 && end)
                {
                    // Trace for "Speed [default=10]": start is 6, startValue is 6 + 9 = 15, and
                    // length is 18 - 15 - 1 = 2, so the result is "10". For "[default=]" the
                    // length is 0 and the result is empty. Any text not matching the pattern also
                    // gives an empty string, never null.
                    int startValue = start + DefaultValuePrefix.Length;
                    int length = text.Length - startValue - DefaultValueSuffix.Length;
                    if (length > 0)
                    {
                        return text.Substring(startValue, length);
                    }
                    else
                    {
                        return string.Empty;
                    }
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// パラメーターの値をデバイスから取得または書き込みます。
        /// 注：Value プロパティへ時刻の書式は「hh:mm:ss」で指定してください。
        /// </summary>
        public virtual string ValueString
        {
            get
            {
                // A display value yields its fixed string. A variant dispatches on the type of
                // GroupInVariant. Any other shape, including a missing variable or value, yields
                // an empty string rather than throwing, so callers such as the constructor can
                // always read a value.
                Fdt_Value value = (mDtmVariable == null) ? null : mDtmVariable.Value;
                object variable = (value == null) ? null : value.GroupInValue;
                string fdtValue;
                if (variable is Fdt_Display)
                {
                    fdtValue = ((Fdt_Display)variable).fdt_string;
                    fdtValue = (fdtValue == null) ? string.Empty : fdtValue;
                }
                else if (variable is Fdt_Variant)
                {
                    Fdt_Variant variant = (Fdt_Variant)variable;
                    object variant2 = variant.GroupInVariant;
                    if (variant2 is Fdt_StringData)
                    {
                        fdtValue = GetStringData((Fdt_StringData)variant2);
                    }
                    else if (variant2 is Fdt_NumberData)
                    {
                        // A byteLength of 0 stands for "unspecified" and turns off the hex masking
                        // in GetNumberDataString.
                        UInt32 byteLength = (variant.byteLengthSpecified) ? variant.byteLength : 0;
                        fdtValue = GetNumberDataString((Fdt_NumberData)variant2, variant.dataType, byteLength, variant.displayFormat);
                        // Every occurrence of the ja-JP decimal separator in the formatted text is
                        // replaced with the cached Culture's separator. This also applies to text
                        // produced by the invariant-culture fallback, so the displayed number
                        // follows the instance's culture.
                        fdtValue = fdtValue.Replace(JapaneseCulture.NumberFormat.NumberDecimalSeparator, Culture.NumberFormat.NumberDecimalSeparator);
                    }
                    else if (variant2 is Fdt_TimeData)
                    {
                        fdtValue = GetTimeDataString((Fdt_TimeData)variant2);
                    }
                    else if (variant2 is Fdt_EnumeratorVariable)
                    {
                        fdtValue = GetEnumeratorVariableEntryName((Fdt_EnumeratorVariable)variant2);
                    }
                    else if (variant2 is Fdt_BitEnumeratorVariable)
                    {
                        fdtValue = GetBitEnumeratorVariableEntriesName((Fdt_BitEnumeratorVariable)variant2);
                    }
                    else if (variant2 is Fdt_BinaryVariable)
                    {
                        fdtValue = GetBinaryVariableString((Fdt_BinaryVariable)variant2);
                    }
                    else if (variant2 is Fdt_StructuredVariable)
                    {
                        // A structured variable is shown as the hex text of its embedded binary
                        // variable. It cannot be written back: the setter throws
                        // NotSupportedException for this shape.
                        Fdt_BinaryVariable binaryVariable = ((Fdt_StructuredVariable)variant2).BinaryVariable;
                        fdtValue = GetBinaryVariableString(binaryVariable);
                    }
                    else
                    {
                        fdtValue = string.Empty;
                    }
                }
                else
                {
                    fdtValue = string.Empty;
                }
                return fdtValue;
            }
            set
            {
                // Null is turned into an empty string before dispatching. Number and time setters
                // therefore fail on it with their own wrapped exceptions, while string and binary
                // data simply become empty. Display values throw InvalidOperationException. Bit
                // enumerators, structured variables and unknown shapes throw NotSupportedException
                // without changing anything.
                if (value == null) value = string.Empty;
                Fdt_Value value2 = (mDtmVariable == null) ? null : mDtmVariable.Value;
                object variable = (value2 == null) ? null : value2.GroupInValue;
                if (variable is Fdt_Display)
                {
                    throw new InvalidOperationException(Messages.CannotSetDisplayParameter);
                }
                else if (variable is Fdt_Variant)
                {
                    Fdt_Variant variant = (Fdt_Variant)variable;
                    object variable2 = variant.GroupInVariant;
                    if (variable2 is Fdt_StringData)
                    {
                        SetStringData((Fdt_StringData)variable2, value);
                        return;
                    }
                    else if (variable2 is Fdt_NumberData)
                    {
                        // Same byteLength rule as the getter: 0 turns off the hex parse path, so
                        // such values are parsed as decimal text even under a hex display format.
                        UInt32 byteLength = (variant.byteLengthSpecified) ? variant.byteLength : 0;
                        // The text is parsed here with the current culture unless the display
                        // format is hex. The getter instead replaces separators after formatting.
                        SetNumberDataString((Fdt_NumberData)variable2, value, variant.dataType, byteLength, variant.displayFormat);
                        return;
                    }
                    else if (variable2 is Fdt_TimeData)
                    {
                        SetTimeDataString((Fdt_TimeData)variable2, value);
                        return;
                    }
                    else if (variable2 is Fdt_EnumeratorVariable)
                    {
                        // A name not found among the defined entries still overwrites the current
                        // entry before the exception is thrown.
                        SetEnumeratorVariableEntryName((Fdt_EnumeratorVariable)variable2, value);
                        return;
                    }
                    else if (variable2 is Fdt_BitEnumeratorVariable)
                    {
                        throw new NotSupportedException(Messages.NotSupportedSettingParameter);
                    }
                    else if (variable2 is Fdt_BinaryVariable)
                    {
                        SetBinaryVariableString((Fdt_BinaryVariable)variable2, value);
                        return;
                    }
                    else if (variable2 is Fdt_StructuredVariable)
                    {
                        throw new NotSupportedException(Messages.NotSupportedSettingParameter);
                    }
                    else
                    {
                        throw new NotSupportedException(Messages.NotSupportedSettingParameter);
                    }
                }
                else
                {
                    throw new NotSupportedException(Messages.NotSupportedSettingParameter);
                }
            }
        }

        /// <summary>
        /// 現在設定されているプロジェクトの文字列 (現在値) を返します。このモードでのプロパティは読み取り専用です。
        /// </summary>
        public virtual string CurrentValueString
        {
            get
            {
                // Returns the snapshot stored for this Path when a dictionary was supplied and
                // holds that key; otherwise it falls back to the live ValueString. Because the
                // dictionary is shared and mutable, any other code writing the same path changes
                // what this returns.
                if (mCurrentValues == null)
                {
                    return this.ValueString;
                }
                else
                {
                    string path = Path;
                    if (mCurrentValues.ContainsKey(path))
                    {
                        return mCurrentValues[path];
                    }
                    else
                    {
                        return this.ValueString;
                    }
                }
            }
        }


        /// <summary>
        /// パラメーターが取りうる値のリストを取得します。
        /// </summary>
        public virtual IList<string> StandardValues
        {
            get
            {
                // Names are produced only when the variable has exactly one EnumeratorEntries
                // block, or exactly one BitEnumeratorEntries block; zero or several blocks give an
                // empty list. Each read builds a fresh list and returns it as a read-only wrapper,
                // so callers cannot change it.
                Fdt_Value value = (mDtmVariable == null) ? null : mDtmVariable.Value;
                object variant = (value == null) ? null : value.GroupInValue;
                Fdt_EnumeratorEntry[] entry;
                if (variant is Fdt_Variant)
                {
                    object variable = ((Fdt_Variant)variant).GroupInVariant;
                    if (variable is Fdt_EnumeratorVariable)
                    {
                        Fdt_EnumeratorVariable v = (Fdt_EnumeratorVariable)variable;
                        Fdt_EnumeratorEntries entries = ((v.EnumeratorEntries.Length == 1) ? v.EnumeratorEntries[0] : null);
                        entry = (entries == null) ? null : entries.EnumeratorEntry;
                    }
                    else if (variable is Fdt_BitEnumeratorVariable)
                    {
                        // For bit enumerators this lists the defined entries, whereas BitValues
                        // lists the entries held in BitVariable.
                        Fdt_BitEnumeratorVariable v = (Fdt_BitEnumeratorVariable)variable;
                        Fdt_BitEnumeratorEntries entries = ((v.BitEnumeratorEntries.Length == 1) ? v.BitEnumeratorEntries[0] : null);
                        entry = (entries == null) ? null : entries.EnumeratorEntry;
                    }
                    else
                    {
                        entry = null;
                    }
                }
                else
                {
                    entry = null;
                }

                List<string> list = new List<string>();
                if (entry != null)
                {
                    foreach (Fdt_EnumeratorEntry buffer in entry)
                    {
                        list.Add(buffer.name);
                    }
                }
                return list.AsReadOnly();
            }
        }

        /// <summary>
        /// パラメーターの状態フラグが取りうる値のリストを取得します。
        /// </summary>
        public virtual IList<string> BitValues
        {
            get
            {
                // Lists the entry names held in the bit enumerator's BitVariable, in stored order.
                // These are the same entries that GetBitEnumeratorVariableEntriesName joins with "
                // | ". Any other value type gives an empty read-only list.
                Fdt_Value value = (mDtmVariable == null) ? null : mDtmVariable.Value;
                object variant = (value == null) ? null : value.GroupInValue;
                Fdt_BitVariable bitVariable;
                if (variant is Fdt_Variant)
                {
                    object variable = ((Fdt_Variant)variant).GroupInVariant;
                    if (variable is Fdt_BitEnumeratorVariable)
                    {
                        bitVariable = ((Fdt_BitEnumeratorVariable)variable).BitVariable;
                    }
                    else
                    {
                        bitVariable = null;
                    }
                }
                else
                {
                    bitVariable = null;
                }

                List<string> list = new List<string>();
                if (bitVariable != null)
                {
                    foreach (Fdt_EnumeratorEntry buffer in bitVariable.EnumeratorEntry)
                    {
                        list.Add(buffer.name);
                    }
                }
                return list.AsReadOnly();
            }
        }



        /// <summary>
        /// 単位の読み取りアクセスがあるかどうかを示します。
        /// </summary>
        public virtual bool UnitReadAccess
        {
            get
            {
                // Unit access requires exactly one Unit element. With none or several, both access
                // flags are false and the UnitString getter returns an empty string.
                Fdt_Unit unit = (mDtmVariable == null) ? null // 変数なし。
                    : (mDtmVariable.Unit.Length == 1) ? mDtmVariable.Unit[0]
                    : null; // 単位が複数ある。
                return (unit == null) ? false
					: (unit.readAccessSpecified) ? !(unit.readAccess == Fdt_Access.Common_Access_none)
                    : false; // 未指定。
            }
        }


        /// <summary>
        /// 単位の書き込みアクセスがあるかどうかを示します。
        /// </summary>
        public virtual bool UnitWriteAccess
        {
            get
            {
                Fdt_Unit unit = (mDtmVariable == null) ? null // 変数なし。
                    : (mDtmVariable.Unit.Length == 1) ? mDtmVariable.Unit[0]
                    : null; // 単位が複数ある。
                return (unit == null) ? false
					: (unit.writeAccessSpecified) ? !(unit.writeAccess == Fdt_Access.Common_Access_none)
                    : false; // 未指定。
            }
        }


        /// <summary>
        /// パラメーターの単位記号を取得またはデバイスに設定します。
        /// </summary>
        public virtual string UnitString
        {
            get
            {
                Fdt_Unit unit = (mDtmVariable == null) ? null // 変数なし。
                    : (mDtmVariable.Unit.Length == 1) ? mDtmVariable.Unit[0]
                    : null; // 単位が複数ある。
                return GetUnitName(unit);
            }
            set
            {
                // Unlike the getter, the setter takes the first Unit and its first GroupInUnit
                // item even when several exist. It writes only the name of that enumerator's
                // current entry: index fields are not touched and the name is not checked against
                // the defined entries. If any link in the chain is missing, or the item is not an
                // enumerator variable, the assignment is silently ignored.
                if (mDtmVariable != null &&
                    mDtmVariable.Unit != null &&
                    mDtmVariable.Unit.Length > 0 &&
                    (object[])mDtmVariable.Unit[0].GroupInUnit != null &&
                    ((object[])mDtmVariable.Unit[0].GroupInUnit).Length > 0)
                {
                    Fdt_EnumeratorVariable fdt_enu_var = ((object[])mDtmVariable.Unit[0].GroupInUnit)[0] as Fdt_EnumeratorVariable;
                    if ((fdt_enu_var != null) && (fdt_enu_var.Variable != null) && (fdt_enu_var.Variable.EnumeratorEntry != null))
                    {
                        fdt_enu_var.Variable.EnumeratorEntry.name = value;
                    }
                }
            }
        }


        /// <summary>
        /// 値域のデータの読み取りアクセスがあるかどうかを示します。
        /// </summary>
        public virtual bool RangesReadAccess
        {
            get
            {
                // Same exactly-one rule as the unit access: with zero or several Ranges elements,
                // both range access flags are false.
                Fdt_Ranges ranges = (mDtmVariable == null) ? null // 変数なし。
                    : (mDtmVariable.Ranges.Length == 1) ? mDtmVariable.Ranges[0]
                    : null; // 値域が複数ある。
                return (ranges == null) ? false
					: (ranges.readAccessSpecified) ? !(ranges.readAccess == Fdt_Access.Common_Access_none)
                    : false; // 未指定。
            }
        }


        /// <summary>
        /// 値域のデータの書き込みアクセスがあるかどうかを示します。
        /// </summary>
        public virtual bool RangesWriteAccess
        {
            get
            {
                Fdt_Ranges ranges = (mDtmVariable == null) ? null // 変数なし。
                    : (mDtmVariable.Ranges.Length == 1) ? mDtmVariable.Ranges[0]
                    : null; // 値域が複数ある。
                return (ranges == null) ? false
					: (ranges.writeAccessSpecified) ? !(ranges.writeAccess == Fdt_Access.Common_Access_none)
                    : false; // 未指定。
            }
        }


        /// <summary>
        /// パラメーターが有効な状態にある値域のコレクションを取得します。
        /// </summary>
        public virtual IList<IParameterRange> Ranges
        {
            get
            {
                // 遅延初期化
                if (mRanges == null)
                {
                    // Built once on the first read and cached. Later changes to the variable's
                    // ranges or data type are not reflected, and callers receive the cached
                    // mutable list itself. Each Fdt_Range becomes a ParameterRange carrying the
                    // variant's dataType, its byteLength (0 when unspecified) and its
                    // displayFormat, so bounds are formatted like the value. A non-variant value
                    // passes null, 0 and null.
                    mRanges = new List<IParameterRange>();
                    Fdt_Ranges ranges = (mDtmVariable == null) ? null // 変数なし。
                        : (mDtmVariable.Ranges.Length == 1) ? mDtmVariable.Ranges[0] : null; // 値域が複数ある。
                    Fdt_Value value = (mDtmVariable == null) ? null : mDtmVariable.Value;
                    object variant = (value == null) ? null : value.GroupInValue;
                    string dataType;
                    UInt32 byteLength;
                    string displayFormat;
                    if (variant is Fdt_Variant)
                    {
                        Fdt_Variant variant2 = (Fdt_Variant)variant;
                        dataType = variant2.dataType;
                        byteLength = (variant2.byteLengthSpecified) ? variant2.byteLength : 0;
                        displayFormat = variant2.displayFormat;
                    }
                    else
                    {
                        dataType = null;        // 型を認識不能。
                        byteLength = 0;
                        displayFormat = null;   // 表示形式を認識不能。
                    }
                    if (ranges != null)
                    {
                        foreach (Fdt_Range entry in ranges.Range)
                        {
                            mRanges.Add(new ParameterRange(entry, dataType, byteLength, displayFormat));
                        }
                    }
                }

                return mRanges;
            }
        }




        /// <summary>
        /// 値域のデータをデバイスから取得する文字列を返します。
        /// </summary>
        public virtual string RangesString
        {
            get
            {
                string data = string.Empty;
                foreach (IParameterRange range in Ranges)
                {
                    // Each range becomes "lower ... upper". It shows a single bound when the other
                    // is empty or both are equal, and gets " (Hex)" appended for hexadecimal
                    // ranges. Bounds "0"/"100", "5"/"5" and hex "0"/"FF" under a culture whose
                    // list separator is "," give "0 ... 100, 5, 0 ... FF (Hex)".
                    string lower = range.LowerRangeString.Trim();
                    string upper = range.UpperRangeString.Trim();
                    lower = lower.Replace(JapaneseCulture.NumberFormat.NumberDecimalSeparator, Culture.NumberFormat.NumberDecimalSeparator);
                    upper = upper.Replace(JapaneseCulture.NumberFormat.NumberDecimalSeparator, Culture.NumberFormat.NumberDecimalSeparator);
                    string rangeString = string.Empty;
                    if (string.IsNullOrEmpty(lower))
                    {
                        if (!string.IsNullOrEmpty(upper))
                        {
                            rangeString = rangeString + upper;
                        }
                    }
                    else
                    {
                        rangeString = lower;
                        if (!string.IsNullOrEmpty(upper) && lower != upper)
                        {
                            rangeString = rangeString + " ... " + upper;
                        }
                    }
                    if (range.IsHexadecimal)
                    {
                        rangeString = rangeString + " (Hex)";
                    }



                    // While data is still empty no separator is added, so an empty first range
                    // string lets the next range start the text without a leading separator.
                    if (string.IsNullOrEmpty(data))
                    {
                        data = data + rangeString;
                    }
                    else
                    {
                        data = data + Thread.CurrentThread.CurrentCulture.TextInfo.ListSeparator + " " + rangeString;
                    }

                }
                return data;
            }
        }

        /// <summary>
        /// パラメーターのステータスを取得します。
        /// </summary>
        public virtual ParameterStatuses Status
        {
            // The status flag is compared, ignoring case, with the enum member names, so it must
            // read Enabled, Hidden, ReadOnly or Invalid in any casing; for example "readonly" maps
            // to ReadOnly. A missing variable, a null flag or any other text gives None.
            get
            {
                // ※標準フレームワークの「Status」に、V_INVALIDの状態を取得して返せるように変更。
                string status = (mDtmVariable == null) ? String.Empty : mDtmVariable.statusFlag;

                // ステータスがV_ENABLEの場合は、「Enabled」を返す。
                if (String.Compare(status, ParameterStatuses.Enabled.ToString(),
                    StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return ParameterStatuses.Enabled;
                }

                // ステータスがV_HIDDENの場合は、「Hidden」を返す。
                if (String.Compare(status, nameof(ParameterStatuses.Hidden),
                    StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return ParameterStatuses.Hidden;
                }

                // ステータスがV_READ_ONLYの場合は、「ReadOnly」を返す。
                if (String.Compare(status, ParameterStatuses.ReadOnly.ToString(),
                    StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return ParameterStatuses.ReadOnly;
                }

                // ステータスがV_INVALIDの場合は、「Invalid」を返す。
                if (String.Compare(status, ParameterStatuses.Invalid.ToString(),
                    StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return ParameterStatuses.Invalid;
                }
                return ParameterStatuses.None;
            }
        }


        public virtual string Comment
        {
            get
            {
                // Returns the label, or an empty string when the variable or label is missing.
                string comment = "";
                if (mDtmVariable != null && mDtmVariable.label != null && mDtmVariable.label != string.Empty)
                {
                    comment = mDtmVariable.label;
                }
                return comment;
            }
            set
            {
                // The setter stores the value as given, null included, and does nothing when there
                // is no variable.
                if (mDtmVariable != null)
                {
                    mDtmVariable.label = value;
                }
            }
        }

        #endregion

        #region メソッド---------------------------------------------

        //----------------------------------------------------
        // FDT Objects へのアクセス
        //----------------------------------------------------

        /// <summary>
        /// 文字列データの文字列を返します。
        /// </summary>
        public static string GetStringData(Fdt_StringData stringData)
        {
            return (stringData == null) ? String.Empty
                : (stringData.fdt_string == null) ? String.Empty
                : stringData.fdt_string;
        }

        /// <summary>
        /// 文字列データに文字列を設定します。
        /// </summary>
        protected static void SetStringData(Fdt_StringData stringData, string value)
        {
            // Null is stored as an empty string. stringData itself must not be null, because it is
            // dereferenced directly.
            if (value == null) value = string.Empty;
            stringData.fdt_string = value;
        }

        /// <summary>
        /// 数値データの文字列を返します。
        /// </summary>
        public static string GetNumberDataString(Fdt_NumberData numberData,
          string dataType, UInt32 byteLength, string displayFormat)
        {
            // Returns an empty string when there is no number or numberSpecified is false. Without
            // a display format, the decimal is written invariantly with its scale kept, so 12.50
            // gives "12.50". A format ending in "S" (any case) also gives an empty string. Every
            // other format goes to the native formatter, chosen by dataType.
            if (numberData == null)
            {
                return string.Empty;
            }
            else if (numberData.numberSpecified)
            {
                displayFormat = (displayFormat == null) ? string.Empty : displayFormat.Trim();
                decimal num = numberData.number;
                if (string.IsNullOrEmpty(displayFormat))
                    return num.ToString(CultureInfo.InvariantCulture);
                else if (displayFormat.EndsWith("S", StringComparison.OrdinalIgnoreCase))
                    return string.Empty;
                else
                {
                    // DLL による整形。
                    bool fResult;
                    StringBuilder dstBuf = new StringBuilder(64);
                    switch (dataType)
                    {
                        case "float":
                        case "double":
                            fResult = FormatDouble(dstBuf, (UInt32)dstBuf.Capacity, displayFormat, (double)num);
                            break;
                        default:
                            Int64 value;
                            // Negative decimals convert straight to Int64. Non-negative ones pass
                            // through UInt64 first, so values above Int64.MaxValue keep their
                            // 64-bit pattern in the default unchecked context; for example,
                            // 18446744073709551615 becomes -1. Both conversions drop any
                            // fractional part.
                            if (num < 0)
                                value = (Int64)num;
                            else
                                value = (Int64)(UInt64)num;
                            bool fHex = displayFormat.EndsWith("X", StringComparison.OrdinalIgnoreCase);
                            // For hex formats with a known byteLength, the value is masked to that
                            // many bytes so that only the field's width reaches the formatter.
                            // With byteLength 2 the loop builds mask 0xFF, then 0xFFFF, and -1
                            // becomes 65535. With byteLength 8 the mask is all ones and the value
                            // is unchanged.
                            if (fHex && byteLength > 0)
                            {
                                UInt64 mask = 0;
                                for (int i = 0; i < byteLength; i++)
                                {
                                    // ビット数は符号・非符号にかかわらず同じ。
                                    mask <<= 8;
                                    mask |= 0xFF;
                                }
                                value &= (Int64)mask;
                            }
                            fResult = FormatInt64(dstBuf, (UInt32)dstBuf.Capacity, displayFormat, value);
                            break;
                    }

                    // On failure the fallback prints the original decimal, not the masked Int64
                    // value.
                    if (fResult)
                        return dstBuf.ToString();
                    else
                        return num.ToString(CultureInfo.InvariantCulture);
                }
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// 数値データに数値を設定します。
        /// </summary>
        protected static void SetNumberDataString(Fdt_NumberData numberData,
          string value, string dataType, UInt32 byteLength, string displayFormat)
        {
            // Each parse failure is rethrown as the same exception type carrying a Messages text,
            // with the original as inner exception. ArgumentNullException must be caught before
            // its base ArgumentException. An overflow, such as UInt64.Parse of seventeen hex
            // digits, maps to NumberOverflow. The number is assigned only after a successful
            // parse, so a failure leaves the previous value unchanged.
            try
            {
                // Without a display format, and for any non-hex format or a byteLength of 0, text
                // is parsed as a decimal in the current culture. Only hex formats with a known
                // byteLength take the hex path: "unsigned" is parsed as UInt64, every other type
                // as Int64.
                if (string.IsNullOrEmpty(displayFormat))
                    numberData.number = decimal.Parse(value, CultureInfo.CurrentCulture);
                else
                {
                    displayFormat = displayFormat.Trim();
                    bool fHex = displayFormat.EndsWith("X", StringComparison.OrdinalIgnoreCase);
                    if (fHex && byteLength > 0)
                    {
                        // 16進数指定で符号の考慮が必要になったので、符号付かどうかを考慮して、
                        // 最後に decimal 型にキャストする。
                        if (dataType == "unsigned")
                            numberData.number = (decimal)UInt64.Parse(value, NumberStyles.HexNumber);
                        else
                        {
                            // Sign extension: mask marks the top bit of the field and extend
                            // covers every bit above it. For byteLength 1, mask is 0x80 and extend
                            // is ...FF00, so "FF" parses to 255, has the top bit set and becomes
                            // -1. For byteLength 2, "FFFE" gives -2. Types other than byte and int
                            // keep the parsed value, which is positive unless all sixteen digits
                            // are given.
                            Int64 lValue = Int64.Parse(value, NumberStyles.HexNumber);
                            Int64 mask, extend;
                            switch (dataType)
                            {
                                case "byte":
                                case "int":
                                    mask = 0x80;
                                    extend = -1;
                                    extend = extend << 8;   // 0xffffffffffffff00
                                    for (int i = 1; i < byteLength; i++)
                                    {
                                        mask = mask << 8;
                                        extend = extend << 8;
                                    }
                                    if ((lValue & mask) != 0)
                                        lValue |= extend;
                                    break;
                            }
                            numberData.number = (decimal)lValue;
                        }
                    }
                    else
                        // 数値文字列だけなら小数点を含んでいても OK
                        numberData.number = decimal.Parse(value, CultureInfo.CurrentCulture);
                }
            }
            catch (System.FormatException e)
            {
                // 無効な形式。
                throw new System.FormatException(Messages.InvalidNumber, e);
            }
            catch (System.ArgumentNullException e)
            {
                // valueがnull。
                throw new System.ArgumentNullException(Messages.InvalidNumber, e);
            }
            catch (System.ArgumentException e)
            {
                // valueが空白またはスタイルで無効な書式化文字を含む。
                throw new System.ArgumentException(Messages.InvalidNumber, e);
            }
            catch (System.OverflowException e)
            {
                // value の表す変換後の数値が decimal より小さいか、decimal で表せない桁数。
                throw new System.OverflowException(Messages.NumberOverflow, e);
            }
            catch (System.Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// 時刻型データの文字列を返します。
        /// </summary>
        public static string GetTimeDataString(Fdt_TimeData timeData)
        {
            // Formats a specified time with the current culture's general date and time pattern. A
            // missing time, or one not specified, gives an empty string.
            if (timeData == null)
            {
                return string.Empty;
            }
            else if (timeData.timeSpecified)
            {
                return timeData.time.ToString(CultureInfo.CurrentCulture);
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// 時刻型データに時刻を設定します。
        /// </summary>
        protected static void SetTimeDataString(Fdt_TimeData timeData, string value)
        {
            try
            {
                // Parsed with the thread's culture at call time, not the cached Culture. Time-only
                // text such as "12:30:00" yields today's date at that time. An empty string fails
                // with FormatException and is rethrown with InvalidDateTime.
                timeData.time = DateTime.Parse(value, Thread.CurrentThread.CurrentCulture);
            }
            catch (System.FormatException e)
            {
                // 無効な形式。
                throw new System.FormatException(Messages.InvalidDateTime, e);
            }
            catch (System.ArgumentNullException e)
            {
                // valueがnull。
                throw new System.ArgumentNullException(Messages.InvalidDateTime, e);
            }
            catch (System.ArgumentException e)
            {
                // valueが空白またはスタイルで無効な書式化文字を含む。
                throw new System.ArgumentException(Messages.InvalidDateTime, e);
            }
            catch (System.Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// 列挙型変数のエントリ名を返します。
        /// </summary>
        protected static string GetEnumeratorVariableEntryName(Fdt_EnumeratorVariable enumeratorVariable)
        {
            // Reads the name of the variable's current entry, or an empty string when any link in
            // the chain is missing.
            Fdt_Variable variable = (enumeratorVariable == null) ? null : enumeratorVariable.Variable;
            Fdt_EnumeratorEntry entry = (variable == null) ? null : variable.EnumeratorEntry;
            return (entry == null) ? string.Empty : entry.name;
        }

        /// <summary>
        /// 列挙型変数のエントリ名を設定します。
        /// </summary>
        protected static void SetEnumeratorVariableEntryName(Fdt_EnumeratorVariable enumeratorVariable, string value)
        {
            Fdt_EnumeratorEntries enumeratorEntries =
                (enumeratorVariable == null) ? null
                : (enumeratorVariable.EnumeratorEntries.Length == 1) ? enumeratorVariable.EnumeratorEntries[0]
                : null;
            Fdt_EnumeratorEntry[] entrys = (enumeratorEntries == null) ? null : enumeratorEntries.EnumeratorEntry;
            if (entrys == null)
            {
                entrys = new Fdt_EnumeratorEntry[0];
            }

            // Entry names are compared with ordinal, case-sensitive equality, and the first match
            // wins. With entries Off (index 0) and On (index 1), the value "On" stores name "On"
            // with index 1.
            bool found = false;
            uint entryIndex = 0;
            foreach (Fdt_EnumeratorEntry e1 in entrys)
            {
                if (e1.name == value)
                {
                    // A matching entry without an index counts as not found, so it takes the
                    // failure path below.
                    found = e1.indexSpecified;
                    entryIndex = e1.index;
                    break;
                }
            }

            if (!found)
            {
                // On failure the current entry is overwritten with the unmatched name and its
                // index cleared before the exception is thrown. After assigning "Auto",
                // ValueString therefore reads back "Auto" even though the call threw.
                Fdt_EnumeratorEntry e2 = enumeratorVariable.Variable.EnumeratorEntry;
                e2.name = value;
                e2.indexSpecified = false;
                e2.index = 0;
                throw new ArgumentOutOfRangeException("Specified value is not found from entry");
            }

            Fdt_EnumeratorEntry entry = enumeratorVariable.Variable.EnumeratorEntry;
            entry.name = value;
            entry.indexSpecified = found;
            entry.index = entryIndex;
        }

        /// <summary>
        /// ビット列型変数のエントリ名を返します。
        /// </summary>
        protected static string GetBitEnumeratorVariableEntriesName(Fdt_BitEnumeratorVariable bitEnumeratorVariable)
        {
            Fdt_BitVariable bitVariable =
                (bitEnumeratorVariable == null) ? null
                : bitEnumeratorVariable.BitVariable;
            if (bitVariable == null)
            {
                return string.Empty;
            }
            else
            {
                // Joins the entry names with " | ", so entries A, B and C give "A | B | C". No
                // entries gives an empty string.
                string value = string.Empty;
                foreach (Fdt_EnumeratorEntry entry in bitVariable.EnumeratorEntry)
                {
                    if (string.IsNullOrEmpty(value))
                    {
                        value = value + entry.name;
                    }
                    else
                    {
                        value = value + " | " + entry.name;
                    }
                }
                return value;
            }
        }

        /// <summary>
        /// バイナリ変数の値文字列を返します。
        /// </summary>
        protected static string GetBinaryVariableString(Fdt_BinaryVariable binaryVariable)
        {
            // Writes each byte as two uppercase hex digits with no separator, so {0x0A, 0xFF}
            // gives "0AFF". Null data gives an empty string.
            byte[] bytes = (binaryVariable == null) ? null : binaryVariable.binData;
            if (bytes == null)
            {
                bytes = new byte[0];
            }
            string value = string.Empty;
            foreach (byte temp in bytes)
            {
                value = value + temp.ToString("X2", CultureInfo.InvariantCulture);
            }
            return value;
        }

        /// <summary>
        /// バイナリ変数の値文字列を設定します。
        /// </summary>
        protected static void SetBinaryVariableString(Fdt_BinaryVariable binaryVariable, string value)
        {
            byte[] bytes;
            // Inverse of GetBinaryVariableString: null or empty text gives a zero-length array.
            // Odd-length text is rejected before any parsing. Digits are read case-insensitively,
            // so "0aff" gives {0x0A, 0xFF}. binData is replaced only after every pair has parsed,
            // so a bad pair leaves the old data in place.
            if (string.IsNullOrEmpty(value))
            {
                bytes = new byte[0];
            }
            else
            {
                if ((value.Length % 2) != 0)
                {
                    throw new FormatException(Messages.InvalidBinaryData);
                }
                try
                {
                    int count = value.Length / 2;
                    bytes = new byte[count];
                    for (int i = 0; i < count; i++)
                    {
                        bytes[i] = byte.Parse(value.Substring(i * 2, 2), NumberStyles.HexNumber);
                    }
                }
                catch (ArgumentException e)
                {
                    // valueが空白またはスタイルで無効な書式化文字を含む。
                    throw new ArgumentException(Messages.InvalidBinaryData, e);
                }
                catch (FormatException e)
                {
                    // 無効な形式。
                    throw new FormatException(Messages.InvalidBinaryData, e);
                }
                catch (Exception e)
                {
                    throw e;
                }
            }
            binaryVariable.binData = bytes;
        }

        /// <summary>
        /// 単位接頭辞を取得。
        /// </summary>
        public static string GetUnitName(Fdt_Unit unit)
        {
            // Only a unit holding exactly one GroupInUnit item that is an enumerator variable
            // yields a name: that item's current entry name. Several items, a missing unit or
            // another item type give an empty string.
            object unitEntry = (unit == null) ? null // 変数なし。
                    : (unit.GroupInUnit.Length == 1) ? unit.GroupInUnit[0] : null; // 単位が複数ある。
            if (unitEntry is Fdt_EnumeratorVariable)
            {
                return GetEnumeratorVariableEntryName((Fdt_EnumeratorVariable)unitEntry);
            }
            else
            {
                // 未対応の単位の指定方法。
                return string.Empty;
            }
        }
        #endregion
    }
}
