/*
 * Keeps parameter rows being edited as a list, reports whether any row's edit cell has an error,
 * stopping at the first one found, and writes edited text back into each row's value.
 */
using System;
using System.Collections.Generic;


namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// パラメータ行定義リスト
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class ParameterRows : List<ParameterRow>
    {
        /// <summary>エラーが存在するかどうかを取得します。</summary>
        public Boolean HasError
        {
           get
            {
                foreach (ParameterRow rowInfo in this)
                {
                    if (rowInfo.EditCell.HasError())
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>編集されたデータを収集します。</summary>
        public void CollectData()
        {
            foreach (ParameterRow row in this)
            {
                if (row.Definition.IsSelect)
                {
                    // Select rows store the text as an Int64, and other rows parse a Decimal and
                    // pass it through UnscaleValue; both parses use the current culture, and a
                    // failing text throws, leaving earlier rows already updated.
                    row.EditValue.Value = Int64.Parse(row.EditCellValue);
                }
                else
                {
                    row.EditValue.Value = row.Definition.UnscaleValue(Decimal.Parse(row.EditCellValue));
                }
            }
        }
    }

}
