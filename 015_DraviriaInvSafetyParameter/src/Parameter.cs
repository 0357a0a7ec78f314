/*
 * Holds one parameter's definition and integer value, and converts it to and from a CSV line. The
 * text constructor parses a quoted number and an integer value and looks the number up in the
 * definitions. Stringfy writes the number, value and display text back out.
 */
using System;
using System.Text;

namespace Draviria.InvSafetyParameter
{
	// パラメータを表す型
	public class Parameter
	{
		private ParameterDefinition _Definition;
		private long _Value;

		// パラメータの定義を取得または設定します。
		public ParameterDefinition Definition
		{
			get { return _Definition; }
			set { _Definition = value; }
		}

		// パラメータの値を取得または設定します。
		public long Value
		{
			get { return _Value; }
			set { _Value = value; }
		}

		// パラメータ情報をもとにコンストラクタを初期化します。
		public Parameter(ParameterDefinition definition, long value)
		{
			this.Definition = definition;
			this.Value = value;
		}

		// CSVファイルから読込んだパラメータ情報をもとにコンストラクタを初期化します。
		public Parameter(ParameterDefinitions definitions, string text)
		{
			ParseParameterLine(text, definitions);
		}

		// クローンを生成します
		public Parameter Clone()
		{
			// The copy shares the same definition object; only the value is copied.
			Parameter clone = new Parameter(this.Definition, this.Value);
			return clone;
		}

		// Valueに対応した表示用文字列を取得します
		public string Text
		{
			get { return this.Definition.GetValueText(this.Value); }
		}

		// CSVに保存する形式の文字列を取得します
		public string Stringfy()
		{
			// The comma written after the value is what ParseParameterLine needs to find where the
			// value ends.
			return Utility.Quotize(this.Definition.No) + Utility.CsvDelimiter +
				Utility.FormatLongInvaliant(this.Value) + Utility.CsvDelimiter +
				Utility.Quotize(this.Text);
		}

		// パラメータ情報行を解析し現在のインスタンスに値を設定します。
		private void ParseParameterLine(string line, ParameterDefinitions definitions)
		{
			// 書式
			// ダウンロード: NO出力値
			// アップロード: NO出力値,,
			// パラメータNO,値,'+' or '-','英語文'

			// 番号パート
			// ダブルクォートで囲まれているはず
			int i = 0;
			// The line must be non-empty and start with a quote; i++ skips that opening quote.
			if (line[i++] != '"')
			{
				throw new ParameterException("No not quoted");
			}
			// 終端のダブルクォートの位置を検索
			// クォートのエスケープ方式は " ->　""
			StringBuilder sb = new StringBuilder();
			bool inQuote = false;
			string no = null;
			// A doubled quote stays in the number as one quote: the first is appended and sets
			// inQuote, and the second clears it without being appended. For "A""B",5, the number
			// becomes A"B.
			while (i < line.Length)
			{
				if (inQuote)
				{
					// 値存在フラグON
					if (line[i] == '"')
					{
						// ダブルクォートの次がダブルクォートならまだここはクォートの内側
						inQuote = false;
					}
					else if (line[i] == ',')
					{
						// "で始まり"で終わり、次がカンマならNOの終了位置だわ
						// NOの末尾の"は末尾から1つ削る
						sb.Length = sb.Length - 1;
						// NOの終了位置なのでStringBuilderの中をStringに変換しNoに格納
						no = sb.ToString();
						// i now points just past the comma, at the start of the value.
						i++;
						break;
					}
				}
				else
				{
					// 値存在フラグOFF
					sb.Append(line[i]);
					if (line[i] == '"')
					{
						// NOと思われる文字列内に"が出現したら値存在表示をON
						inQuote = true;
					}
				}
				i++;
			}
			// No抽出に失敗していたら
			if (no == null)
			{
				throw new ParameterException("Quote not terminated");
			}
			this.Definition = definitions.GetParameter(no);
			if (this.Definition == null)
			{
				throw new ParameterException("Not defined no:" + no);
			}

			// 値の部分
			// 終端が見つからなければダメ
			if (line.IndexOf(',', i) == -1)
			{
				// The value needs a comma after it, so a line such as "P1",5 with nothing after
				// the value is rejected.
				throw new ParameterException("Value terminater not found");
			}

			// NOの後のカンマから次のカンマまでが値なので取り出し
			string numText = line.Substring(i, line.IndexOf(',', i) - i);
			long num;
			if (!long.TryParse(numText, out num))
			{
				throw new ParameterException("Value is not a integer");
			}
			// NOの定義を元に値をセットする
			this.Value = num;
		}
	}
}
