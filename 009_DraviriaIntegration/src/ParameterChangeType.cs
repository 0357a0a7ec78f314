namespace Draviria.Integration
{
    /// <summary>
    /// パラメータ変更種類
    /// </summary>
    public enum ParameterChangeType
    {
        /// <summary>
        /// ユーザ操作による変更
        /// </summary>
        UserChanged,

        /// <summary>
        /// 再実行による変更
        /// </summary>
        Redo,

        /// <summary>
        /// 取消による変更
        /// </summary>
        Undo,
        /// <summary>値の変更(読み出し・書き込み)</summary>
        Value
    }
}
