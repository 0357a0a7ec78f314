using System;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// saf URIやURLリソースのジャンプ機能を提供する共通コンポーネントです。
    /// この共通コンポーネントはISite識別子でリソースに接続します。
    /// </summary>
    public interface IJumpableUri
    {
        #region Public Methods
        /// <summary>
        /// SAF UriもしくはURLリソースへのジャンプメソッド
        /// </summary>
        /// <param name="destination">ジャンプ先</param>
        /// <param name="tag">ジャンプ先で使える任意オブジェクト</param>
        void Jump(Uri destination, Object tag);
        #endregion

    }
}
