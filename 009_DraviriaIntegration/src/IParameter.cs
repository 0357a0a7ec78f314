using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// パラメータインターフェース
    /// </summary>
    public interface IParameter
    {
        #region プロパティ
        /// <summary>
        /// パラメータID
        /// </summary>
        string Name { get; }

        /// <summary>
        /// グループ名
        /// </summary>
        string GroupName { get; }

        /// <summary>
        /// パラメータパス
        /// </summary>
        string Path { get; }

        /// <summary>
        /// パラメータ説明
        /// </summary>
        string Descriptor { get; }

        /// <summary>
        /// 読み込み権限
        /// </summary>
        bool ValueReadAccess { get; }

        /// <summary>
        /// 書き込み権限
        /// </summary>
        bool ValueWriteAccess { get; }

        /// <summary>
        /// デフォルトパラメータ値
        /// </summary>
        string DefaultValueString { get; }

        /// <summary>
        /// 現在値
        /// </summary>
        string ValueString { get; set; }

        /// <summary>
        /// 現在値（エンジニアリング値）
        /// </summary>
        string CurrentValueString { get; }

        /// <summary>
        /// 列挙型定義
        /// </summary>
        IList<string> StandardValues { get; }

        /// <summary>
        /// ビット型定義
        /// </summary>
        IList<string> BitValues { get; }

        /// <summary>
        /// 単位取得権限
        /// </summary>
        bool UnitReadAccess { get; }

        /// <summary>
        /// 単位設定権限
        /// </summary>
        bool UnitWriteAccess { get; }

        /// <summary>
        /// 単位文字列
        /// </summary>
        string UnitString { get; set; }

        /// <summary>
        /// 値域取得権限
        /// </summary>
        bool RangesReadAccess { get; }

        /// <summary>
        /// 値域設定権限
        /// </summary>
        bool RangesWriteAccess { get; }

        /// <summary>
        /// 値域
        /// </summary>
        IList<IParameterRange> Ranges { get; }

        /// <summary>
        /// 値域文字列
        /// </summary>
        string RangesString { get; }

        /// <summary>
        /// コメント
        /// </summary>
        string Comment { get; set; }

        /// <summary>
        /// パラメータ状態
        /// </summary>
        ParameterStatuses Status { get; }
        #endregion
    }

    /// <summary>
    /// パラメータ状態
    /// </summary>
    public enum ParameterStatuses
    {
        /// <summary>
        /// 状態不明
        /// </summary>
        Unknown,

        /// <summary>
        /// 正常
        /// </summary>
        OK,

        /// <summary>
        /// 警告
        /// </summary>
        Warning,

        /// <summary>
        /// 異常
        /// </summary>
        Error,

        /// <summary>
        /// 対象外
        /// </summary>
        Invalid,
        /// <summary>状態なし(別名)</summary>
        None = Unknown,
        /// <summary>警告(別名)</summary>
        WARNING = Warning,
        /// <summary>異常(別名)</summary>
        ERROR = Error,
        /// <summary>有効</summary>
        Enabled,
        /// <summary>非表示</summary>
        Hidden,
        /// <summary>非表示(別名)</summary>
        NOT_DISPLAY = Hidden,
        /// <summary>読み出し専用</summary>
        ReadOnly,
        /// <summary>値なし</summary>
        Empty,
        /// <summary>変更あり</summary>
        Changed
    }
}
