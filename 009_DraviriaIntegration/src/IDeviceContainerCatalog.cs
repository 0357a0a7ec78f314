using System;

namespace Draviria.Integration
{
    /// <summary>
    /// 機器カタログコンテナのインターフェース
    /// </summary>
    public interface IDeviceContainerCatalog
    {
        /// <summary>
        /// カタログ更新中
        /// </summary>
        event EventHandler<CatalogUpdateProgressEventArgs> CatalogUpdateProgress;

        /// <summary>
        /// カタログ更新終了
        /// </summary>
        event EventHandler CatalogUpdateFinished;

        /// <summary>
        /// カタログ情報
        /// </summary>
        IDeviceCatalog Catalog { get;}

        /// <summary>
        /// カタログ情報の更新中
        /// </summary>
        bool CatalogUpdating { get;}

        /// <summary>
        /// プログレスバーのパーセント
        /// </summary>
        short CatalogUpdatingProgressCurrentPercent { get; }

        /// <summary>
        /// カタログ情報を更新する
        /// </summary>
        void UpdateCatalog();
    }
}
