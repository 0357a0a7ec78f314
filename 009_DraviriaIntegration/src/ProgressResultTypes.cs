namespace Draviria.Integration
{
    /// <summary>
    /// プログレスバーの終了状態
    /// </summary>
    public enum ProgressResultTypes
    {
        /// <summary>
        /// エラー
        /// </summary>
        Error,
        /// <summary>
        /// 正常終了
        /// </summary>
        Success,
        /// <summary>
        /// キャンセルが押下された
        /// </summary>
        Canceled,
        /// <summary>正常終了(別名)</summary>
        Succeeded = Success,
        /// <summary>エラー(別名)</summary>
        Failed = Error,
        /// <summary>キャンセル(別名)</summary>
        Cancelled = Canceled
    }
}
