using System.Collections.Generic;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;

namespace Draviria.IntegrationDomain
{
    /// <summary>
    /// チャンネルデータのインタフェース
    /// </summary>
    public interface IChannelData : IDomainObject
    {
        /// <summary>
        /// チャンネルタグ
        /// </summary>
        [Persistent()]
        string ChannelTag { get; set; }

        /// <summary>
        /// 名称
        /// </summary>
        [DefaultName()]
        [Persistent()]
        string DisplayName { get; set; }

        /// <summary>
        /// 説明コメント
        /// </summary>
        [Persistent()]
        string Description { get; set; }

        /// <summary>
        /// 子デバイスリストへのアクセッサです。
        /// </summary>
        [Composition()]
        IList<IDeviceData> Devices { get; }

        /// <summary>
        /// 子デバイスを指定した位置に移動します。
        /// </summary>
        /// <param name="deviceData">移動するデータ</param>
        /// <param name="index">移動先インデックス</param>
        void Move(IDeviceData deviceData, int index);
    }
}
