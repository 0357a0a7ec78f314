namespace Draviria.Integration
{
    /// <summary>
    /// 機能の種類
    /// </summary>
    public enum FunctionTypes
    {
        /// <summary>
        /// 不明
        /// </summary>
        Unknown,

        /// <summary>
        /// 機能群
        /// </summary>
        Functions,

        /// <summary>
        /// 標準機能群
        /// </summary>
        StandardFunctions,

        /// <summary>
        /// 機能
        /// </summary>
        Function,

        /// <summary>
        /// ドキュメント
        /// </summary>
        Document,

        /// <summary>
        /// 標準機能
        /// </summary>
        StandardFunction,
    }
}
