using System;

namespace Draviria.Integration
{
    /// <summary>
    /// メッセージ種類
    /// </summary>
    public enum IntegrationMessageSeverity
    {
        /// <summary>
        /// 表示内容のない情報メッセージを発生させる場合に使用します。
        /// </summary>
        None,
        
        /// <summary>
        /// エラーからは復旧できます。しかし、エラーが起こったことをユーザに通知する必要があります。
        /// </summary>
        Error,
        
        /// <summary>
        /// 最も重要なエラーです。システムはダウンした。
        /// </summary>
        FatalError,
        
        /// <summary>
        /// システムは内部の間違いから復旧させた。
        /// </summary>
        InternalError,
        
        /// <summary>
        /// (代替操作が成功したならば、ユーザに警告する場合に使用します。)
        /// </summary>
        Warning1,

        /// <summary>
        /// ファイル境界を越えて読み込むといった動作上の注意を喚起する場合に使用します。
        /// </summary>
        Warning2,
        
        /// <summary>
        /// 情報メッセージです。
        /// </summary>
        Information,

        /// <summary>
        /// デバッグ用情報
        /// </summary>
        Debug
    }

    /// <summary>
    /// 出力メッセージのインターフェース
    /// </summary>
    public interface IDeviceContainerOutput
    {
        #region メッセージ送出の仕組み
        /// <summary>
        /// メッセージは送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        void Message(string messageText);

        /// <summary>
        /// メッセージは種類で送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        /// <param name="severity">メッセージ種類</param>
        void Message(string messageText, IntegrationMessageSeverity severity);

        /// <summary>
        /// メッセージはタグでで送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        /// <param name="tag"></param>
        void Message(string messageText, object tag);
        #endregion

        #region ユーザー位置情報ために
        /// <summary>
        /// 位置情報を指定するメッセージが送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        /// <param name="jumpUri">位置情報</param>
        void Message(string messageText, Uri jumpUri);

        /// <summary>
        /// タグとメッセージ種類を指定するメッセージが送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        /// <param name="tag"></param>
        /// <param name="severity">メッセージ種類</param>
        void Message(string messageText, object tag, IntegrationMessageSeverity severity);

        /// <summary>
        /// タグと位置情報を指定するメッセージが送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        /// <param name="tag"></param>
        /// <param name="jumpUri">位置情報</param>
        void Message(string messageText, object tag, Uri jumpUri);

        /// <summary>
        /// ユーザーロケーション情報を指定するメッセージが送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        /// <param name="jumpUri">位置情報</param>
        /// <param name="severity">メッセージ種類</param>
        void Message(string messageText, Uri jumpUri, IntegrationMessageSeverity severity);

        /// <summary>
        /// タグ情報、ユーザーロケーション情報を指定するメッセージが送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        /// <param name="tag"></param>
        /// <param name="jumpUri">位置情報</param>
        /// <param name="severity">メッセージ種類</param>
        void Message(string messageText, object tag, Uri jumpUri, IntegrationMessageSeverity severity);

        /// <summary>
        /// タグ情報、ユーザーロケーション情報、位置情報を指定するメッセージが送出される
        /// </summary>
        /// <param name="messageText">メッセージテキスト</param>
        /// <param name="tag"></param>
        /// <param name="jumpUri">位置情報</param>
        /// <param name="helpUri">ヘルプ情報</param>
        /// <param name="severity">メッセージ種類</param>
        void Message(string messageText, object tag, Uri jumpUri, Uri helpUri, IntegrationMessageSeverity severity);
        #endregion
    }
}
