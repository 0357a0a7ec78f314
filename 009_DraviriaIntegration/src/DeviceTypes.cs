namespace Draviria.Integration
{
    /// <summary>
    /// 機器タイプ
    /// </summary>
    public enum DeviceTypes
    {
        /// <summary>
        /// 不明
        /// </summary>
        Unknown,

        /// <summary>
        /// 通信
        /// </summary>
        Communication,

        /// <summary>
        /// ゲートウェイ
        /// </summary>
        Gateway,

        /// <summary>
        /// 計器本体
        /// </summary>
        Device
    }
}
