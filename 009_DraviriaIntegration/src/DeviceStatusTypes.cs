namespace Draviria.Integration
{
    /// <summary>
    /// 機器状態
    /// </summary>
    public enum DeviceStatusTypes
    {
        /// <summary>
        /// 機器状態表示なし
        /// </summary>
        Empty,

        /// <summary>
        /// 正常
        /// </summary>
        OK,

        /// <summary>
        /// 警告
        /// </summary>
        Warning,

        /// <summary>
        /// エラー
        /// </summary>
        Error,

        /// <summary>
        /// 対象外
        /// </summary>
        Invalid
    }
}
