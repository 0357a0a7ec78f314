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
        /// <summary>標準機能(別名)</summary>
        Standard = StandardFunction,
        /// <summary>診断</summary>
        Diagnosis,
        /// <summary>モニタ</summary>
        Monitor,
        /// <summary>アクションボタン</summary>
        ActionButton,
        /// <summary>アクションボタン(通常)</summary>
        ActionButtonNormal,
        /// <summary>COMポートコマンド</summary>
        COM_PortCommand,
        /// <summary>履歴メモ読込</summary>
        LoadMemo,
        /// <summary>履歴メモ保存</summary>
        SaveMemo,
        /// <summary>設定</summary>
        Config,
        /// <summary>コマンド: a function of the DTM (013 gives it a button and a menu entry that runs it)</summary>
        Command = Function,
        /// <summary>接続: a function of the DTM as the configuration window's function submenu reads it</summary>
        Connection = Function,
    }
}
