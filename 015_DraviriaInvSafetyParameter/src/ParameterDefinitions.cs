/*
 * Holds a parameter definition set read from text lines: a header with model code, parameter
 * version, block layout and check code, plus a list of parameter definitions looked up by their
 * No. Parse consumes the caller's line list from the front. It first reads the [Header] section
 * through GetSection2, so that repeated BlockSize tags are all kept, and then reads [Parameter]
 * sections until no lines remain. ParseDifferential must run after Parse on the same object,
 * because it compares its header with the loaded ModelCode and ParameterVersion and then patches
 * existing definitions in place. The block size lookups and GetCrc32TargetSize read the
 * BlockSizeInfoList that Parse fills.
 */
using System;
using System.Collections.Generic;


namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// パラメータ定義情報
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class ParameterDefinitions
    {
        /// <summary>
        /// Returns the same list instance that Parse fills and ParseDifferential patches, so
        /// callers see later changes and can also alter it.
        /// </summary>
        public List<ParameterDefinition> ParameterDefinitionList
        {
            get { return this._ParameterSettingList; }
        }

        private string _ModelCode;
        public string ModelCode
        {
            set { this._ModelCode = value; }
            get { return this._ModelCode; }
        }

        private string _ParameterVersion;
        public string ParameterVersion
        {
            set { this._ParameterVersion = value; }
            get { return this._ParameterVersion; }
        }

        /// <summary>
        /// Block number that bounds the CRC range: GetCrc32TargetSize sums the total sizes of every
        /// block numbered below it.
        /// </summary>
        private Int32 _CRC32Block;
        public Int32 CRC32Block
        {
            set { this._CRC32Block = value; }
            get { return this._CRC32Block; }
        }

        /// <summary>
        /// Number of blocks; Parse requires a BlockSize entry for every block from 1 up to this
        /// value.
        /// </summary>
        private Int32 _MaxBlock;
        public Int32 MaxBlock
        {
            set { this._MaxBlock = value; }
            get { return this._MaxBlock; }
        }

        /// <summary>
        /// Maps a block number to its size information, filled from the header BlockSize lines by
        /// Parse.
        /// </summary>
        private Dictionary<Int32, BlockSizeInfo> _BlockSizeInfoList = new Dictionary<Int32, BlockSizeInfo>();
        public Dictionary<Int32, BlockSizeInfo> BlockSizeInfoList
        {
            get { return this._BlockSizeInfoList; }
        }

        private string _CheckCode;
        public string CheckCode
        {
            set { this._CheckCode = value; }
            get { return this._CheckCode; }
        }
        
        /// <summary>
        /// Noからパラメータを取得
        /// </summary>
        /// <param name="no">取得するパラメータのNo</param>
        public ParameterDefinition GetParameter(string no)
        {
            // Linear search in list order with ordinal, case-sensitive comparison; if two
            // definitions share a No the first one wins, and null is returned when none matches.
            foreach(ParameterDefinition item in ParameterDefinitionList)
            {
                if(item.No == no)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// Backing list for ParameterDefinitionList; it starts empty, and Parse appends one
        /// definition for each non-empty [Parameter] section.
        /// </summary>
        private List<ParameterDefinition> _ParameterSettingList = new List<ParameterDefinition>();
      
        /// <summary>
        /// 全体パラメータ定義情報テキストファイルを解析します。
        /// </summary>
        /// <param name="lines">パラメータ定義ファイル文字列リスト</param>
        public void Parse(List<string> lines)
        {
            // ヘッダ部解析
            Dictionary<string, List<string>> datas = GetSection2(lines, "[Header]");

            // ヘッダ定義必須タグのチェック
            string[] HEADER_REQUIRED_TAGS = new string[]
            {
                "ModelCode",
                "ParameterVersion",
                "CRC32Block",
                "MaxBlock",
                "BlockSize",
                "CheckCode"
            };
            // All six tags must appear at least once; a missing tag stops the parse before any
            // property is set.
            foreach (string requiredTag in HEADER_REQUIRED_TAGS)
            {
                if (!datas.ContainsKey(requiredTag))
                {
                    throw new ParameterDefinitionException("Tag not defined in header:" + requiredTag);
                }
            }
            //値の取得
            try
            {
                List<string> values = null;
                //型式コード
                values = datas["ModelCode"];
                // When a tag appears several times only its last value is used, e.g. two ModelCode
                // lines with values A and then B leave ModelCode as B.
                ModelCode = values[values.Count - 1];
                //パラメータバージョン
                values = datas["ParameterVersion"];
                ParameterVersion = values[values.Count - 1];

                //CRC32計算ブロック番号
                values = datas["CRC32Block"];
                // int.Parse failures surface as FormatException and are rewrapped below; only that
                // exception type is translated, so other exceptions pass through unchanged.
                CRC32Block = int.Parse(values[values.Count - 1]);

                //総ブロック数
                values = datas["MaxBlock"];
                MaxBlock = int.Parse(values[values.Count - 1]);
                //ブロックサイズ情報
                string[] blockValues;
                foreach (string value in datas["BlockSize"])
                {
                    // Each BlockSize value must hold exactly three comma-separated integers, a
                    // block number followed by two sizes passed in order to BlockSizeInfo, e.g.
                    // "2,100,20" stores block 2 with 100 and 20.
                    blockValues = value.Split(',');
                    if (blockValues.Length != 3)
                    {
                        throw new System.FormatException();
                    }
                    // Dictionary.Add throws ArgumentException when a block number repeats, and the
                    // catch below does not handle that exception.
                    BlockSizeInfoList.Add(
                     Int32.Parse(blockValues[0]),
                     new BlockSizeInfo(
                      Int32.Parse(blockValues[1]),
                      Int32.Parse(blockValues[2])
                     ));
                }
                //ブロックサイズ情報が存在性チェック
                for (Int32 i = 1; i <= MaxBlock; i++)
                {
                    // Blocks 1 to MaxBlock must all be defined, e.g. MaxBlock 3 needs keys 1, 2
                    // and 3; keys above MaxBlock are accepted, and a MaxBlock of 0 or less checks
                    // nothing.
                    if (!BlockSizeInfoList.ContainsKey(i))
                    {
                        throw new System.FormatException();
                    }
                }
     
                //チェックコード
                values = datas["CheckCode"];
                CheckCode = values[values.Count - 1];
            }
            catch (System.FormatException e)
            {
                // Callers get a ParameterDefinitionException that keeps the original format error
                // as its inner exception.
                throw new ParameterDefinitionException("Bad integer format", e);
            }

            // The header read has already removed its lines, so this loop continues from the first
            // bracketed line that ended the header section.
            while (lines.Count > 0)
            {
                ParameterDefinition paramDef = new ParameterDefinition();
                // Each call removes at least its first line, and it drops lines that come before a
                // [Parameter] header, so the list shrinks on every pass and the loop ends.
                Dictionary<string, string> sectionData = GetSection(lines, "[Parameter]");

                // An empty result adds no definition, for example a header with no valid tag lines
                // or trailing blank and comment lines.
                if (sectionData.Count == 0)
                {
                }
                else
                {
                    paramDef.Parse(sectionData);
                    ParameterDefinitionList.Add(paramDef);
                }
            }
        }


        /// <summary>
        /// Applies a differential file on top of the definitions loaded by Parse; it consumes lines
        /// the same way but keeps only the last value of each header tag.
        /// </summary>
        public void ParseDifferential(List<string> lines)
        {
            //ヘッダ部解析
            Dictionary<string, string> datas = GetSection(lines, "[Header]");
            //ヘッダ定義必須タグのチェック
            string[] HEADER_REQUIRED_TAGS = new string[]
            {
                "ModelCode",
                "ParameterVersion",
                "CheckCode"
            };
            foreach (string requiredTag in HEADER_REQUIRED_TAGS)
            {
                if (!datas.ContainsKey(requiredTag))
                {
                    throw new ParameterDefinitionException("Tag not defined in header:" + requiredTag);
                }
            }
            //値の取得
            string modelCode = datas["ModelCode"];
            string parameterVersion = datas["ParameterVersion"];
            string checkCode = datas["CheckCode"];


            //パラメータ定義のバージョンが一致しない場合
            if (modelCode != ModelCode
                ||
                parameterVersion != ParameterVersion)
            {
                // Both values must equal what Parse loaded, by ordinal string comparison;
                // otherwise nothing has been changed yet.
                throw new ParameterDefinitionException("Differential file version error");
            }
            //新規データのチェックコードを親データに適用
            CheckCode = checkCode;
            //解析
            while (lines.Count > 0)
            {
                datas = GetSection(lines, "[Parameter]");
                // A section without a No tag fails; this also happens when only blank or comment
                // lines remain, because GetSection then returns an empty dictionary.
                if (!datas.ContainsKey("No"))
                {
                    throw new ParameterDefinitionException("parameter no lacks");
                }
                // The raw No value is unquoted before lookup, so the search in GetParameter
                // compares it in its dequotized form.
                string no = Utility.Dequotize(datas["No"]);
                ParameterDefinition paramDef = GetParameter(no);
                if (paramDef == null)
                {
                    throw new ParameterDefinitionException("parameter no not defined:" + no);
                }
                // Nothing is rolled back: definitions patched before a failing section stay
                // patched, and CheckCode has already been replaced.
                paramDef.ParseDifferential(datas);
            }
        }
        /// <summary>
        /// ブロック番号からブロックのデータサイズを取得する。
        /// </summary>
        /// <param name="blockNo">ブロック番号</param>
        /// <returns>ブロックのデータサイズ</returns>
        public Int32 GetBlockSizeData(Int32 blockNo)
        {
            // Unknown block numbers throw ArgumentOutOfRangeException; otherwise the stored data
            // size is returned.
            Int32 ret = 24;
            if (_BlockSizeInfoList.ContainsKey(blockNo))
            {
                ret = _BlockSizeInfoList[blockNo].SizeData;
            }
            else
            {
                throw new ArgumentOutOfRangeException();
            }
            return ret;
        }

        /// <summary>
        /// ブロック番号からブロックの空白サイズを取得する。
        /// </summary>
        /// <param name="blockNo">ブロック番号</param>
        /// <returns>ブロックの空白サイズ</returns>
        public Int32 GetBlockSizeBlank(Int32 blockNo)
        {
            // Same lookup rule as GetBlockSizeData, but it returns the blank size.
            Int32 ret = 24;
            if (_BlockSizeInfoList.ContainsKey(blockNo))
            {
                ret = _BlockSizeInfoList[blockNo].SizeBlank;
            }
            else
            {
                throw new ArgumentOutOfRangeException();
            }
            return ret;
        }

        /// <summary>
        /// ブロック番号からブロックの全体サイズを取得する。
        /// </summary>
        /// <param name="blockNo">ブロック番号</param>
        /// <returns>ブロックの全体サイズ</returns>
        public Int32 GetBlockSizeTotal(Int32 blockNo)
        {
            Int32 ret = 24;
            if (_BlockSizeInfoList.ContainsKey(blockNo))
            {
                // GetCrc32TargetSize sums these totals over the blocks below CRC32Block.
                ret = _BlockSizeInfoList[blockNo].SizeTotal;
            }
            else
            {
                throw new ArgumentOutOfRangeException();
            }
            return ret;
        }

        /// <summary>
        /// CRC32対象サイズ計算
        /// </summary>
        public Int32 GetCrc32TargetSize()
        {
            Int32 ret = 0;
            // Sums the totals of blocks 1 to CRC32Block minus 1, e.g. CRC32Block 3 with totals 100
            // and 40 gives 140; a CRC32Block of 1 or less gives 0, and a missing block in that
            // range throws ArgumentOutOfRangeException.
            for(Int32 i = 1; i < CRC32Block; i++)
            {
                ret += GetBlockSizeTotal(i);
            }
            return ret;
        }

        /// <summary>
        /// セクション情報取得
        /// </summary>
        /// <param name="lines"></param>
        /// <param name="sectionDescription"></param>
        /// <returns></returns>
        private Dictionary<string, string> GetSection(List<string> lines, string sectionDescription)
        {
            // Reads one section and removes every line it reads from the front of lines. Lines
            // before the exact header text are discarded, then tag lines are collected until the
            // next bracketed line, and a later duplicate tag overwrites an earlier one.
            Dictionary<string, string> ret = new Dictionary<string, string>();

            bool start = false;
            while (lines.Count > 0)
            {
                string tag;
                string value;
                string line = lines[0].Trim();
                lines.RemoveAt(0);
                // Lines are trimmed first, so indented blank lines and indented '!' comment lines
                // are skipped as well.
                if (line == "" || line.StartsWith("!"))
                {
                    continue;
                }
                if (!start)
                {
                    if (line == sectionDescription)
                    {
                        start = true;
                    }
                }
                else
                {
                    if (line.StartsWith("["))
                    {
                        // The trimmed header of the next section is put back so that the next call
                        // starts from it.
                        lines.Insert(0, line);
                        break;
                    }
                    // Lines that GetTagAndValue rejects are dropped without error.
                    if (Utility.GetTagAndValue(line, out tag, out value))
                    {
                        ret[tag] = value;
                    }
                    else
                    {
                        continue;
                    }
                }
            }

            // An empty dictionary is returned when the header is never found, and in that case all
            // remaining lines have been consumed.
            return ret;
        }

        /// <summary>
        /// セクション情報取得
        /// </summary>
        /// <param name="lines"></param>
        /// <param name="sectionDescription"></param>
        /// <returns></returns>
        private Dictionary<string, List<string>> GetSection2(List<string> lines, string sectionDescription)
        {
            // Same scan as GetSection, but each tag keeps all its values in file order, which lets
            // Parse read every BlockSize line and take the last value of the other tags.
            Dictionary<string, List<string>> ret = new Dictionary<string, List<string>>();

            bool start = false;
            while (lines.Count > 0)
            {
                string tag;
                string value;
                string line = lines[0].Trim();
                lines.RemoveAt(0);
                if (line == "" || line.StartsWith("!"))
                {
                    continue;
                }
                if (!start)
                {
                    if (line == sectionDescription)
                    {
                        start = true;
                    }
                }
                else
                {
                    if (line.StartsWith("["))
                    {
                        lines.Insert(0, line);
                        break;
                    }
                    if (Utility.GetTagAndValue(line, out tag, out value))
                    {
                        if (!ret.ContainsKey(tag))
                        {
                            // A list is created only when a tag first appears, so every list in
                            // the result holds at least one value and Parse never indexes an empty
                            // list.
                            ret.Add(tag, new List<string>());
                        }
                        ret[tag].Add(value);
                    }
                    else
                    {
                        continue;
                    }
                }
            }

            return ret;
        }
    }
}
