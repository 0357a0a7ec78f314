using System;

namespace Draviria.IntegrationUI.UserTemplate
{
    /// <summary>
    /// ユーザーテンプレートで使用するグリッドの列挙型
    /// </summary>
    public enum EnumGridCol
    {
        /// <summary>
        /// チェックボックス
        /// </summary>
        CheckBox = 0,
        /// <summary>
        /// データID
        /// </summary>
        DataId = 1,
        /// <summary>
        /// データ名称
        /// </summary>
        DataName = 2,
        /// <summary>
        /// 値（ハードコピー出力等で使用する予定）
        /// </summary>
        Value = 3,
        /// <summary>
        /// 現在値
        /// </summary>
        CurrentValue = 4,
        /// <summary>
        /// 単位
        /// </summary>
        Unit = 5,
        /// <summary>
        /// データ初期値
        /// </summary>
        Default = 6,
        /// <summary>
        /// 範囲
        /// </summary>
        Range = 7,
        /// <summary>
        /// (ソートのみに使用する為、グリッドには表示しない)
        /// </summary>
        SortingCode = 8,
        /// <summary>
        /// (ソートのみに使用する為、グリッドには表示しない)
        /// </summary>
        DefaultSortingCode = 9
    }
}
