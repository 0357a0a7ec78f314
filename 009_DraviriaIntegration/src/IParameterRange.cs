namespace Draviria.Integration
{
    /// <summary>
    /// パラメータ値域インターフェース
    /// </summary>
    public interface IParameterRange
    {
        /// <summary>
        /// 下限値域文字列
        /// </summary>
        string LowerRangeString { get; }

        /// <summary>
        /// 上限値域文字列
        /// </summary>
        string UpperRangeString { get; }

        /// <summary>
        /// 16進数かどうか
        /// </summary>
        bool IsHexadecimal { get; }

        /// <summary>
        /// 単位
        /// </summary>
        string Unit { get;}
    }
}
