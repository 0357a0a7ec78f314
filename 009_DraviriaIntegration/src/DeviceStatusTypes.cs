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
        Invalid,
        /// <summary>機器状態表示なし(別名)</summary>
        None = Empty,
        /// <summary>状態不明</summary>
        Unknown = Invalid + 1,
        /// <summary>接続中</summary>
        Connected,
        /// <summary>接続中(別名)</summary>
        Online = Connected,
        /// <summary>準備完了: connected, the state the frame sets as Online (別名)</summary>
        Ready = Connected,
        /// <summary>アップロード中</summary>
        Uploading,
        /// <summary>ダウンロード中</summary>
        Downloading,
        /// <summary>接続中(エラー)</summary>
        OnlineError,
        /// <summary>接続中(警告)</summary>
        OnlineWarning,
        /// <summary>機器状態エラー</summary>
        StatusError
    }
}
