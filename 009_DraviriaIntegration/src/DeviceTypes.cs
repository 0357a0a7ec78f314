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
        Device,
        /// <summary>不明(別名)</summary>
        None = Unknown,
        /// <summary>ドライブ(計器本体の別名)</summary>
        Driver = Device,
        /// <summary>フィールドバス</summary>
        Fieldbus,
        /// <summary>ホスト</summary>
        Host,
        /// <summary>コントローラ</summary>
        Controller,
        /// <summary>インデクサ</summary>
        Indexer,
        /// <summary>通信(HAB)</summary>
        CommunicationHAB,
        /// <summary>モータ(通信の別名)</summary>
        Motor = Communication,
        /// <summary>シミュレーションモータ(ゲートウェイの別名)</summary>
        SimuMotor = Gateway
    }
}
