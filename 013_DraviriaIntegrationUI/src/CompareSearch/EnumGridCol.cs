using System;

namespace Draviria.IntegrationUI.CompareSearch
{
    /// <summary>
    /// コンペア比較検索で使用するグリッドの列挙型（列順セット（20091208））
    /// </summary>
    public enum EnumGridCol
    {
        /// <summary>
        /// データID
        /// </summary>
        DataId = 0,
        /// <summary>
        /// データ名称
        /// </summary>
        DataName = 1,
        /// <summary>
        /// 値（ハードコピー出力等で使用する予定）
        /// </summary>
        Value = 2,
        /// <summary>
        /// 現在値
        /// </summary>
        CurrentValue = 3,
        /// <summary>
        /// 単位
        /// </summary>
        Unit = 4,
        /// <summary>
        /// データ初期値
        /// </summary>
        Default = 5,
        /// <summary>
        /// 範囲
        /// </summary>
        Range = 6,
        /// <summary>
        /// 特記
        /// </summary>
        Comment = 7,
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
