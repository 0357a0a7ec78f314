using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// 機器カタログのインターフェース
    /// </summary>
    public interface IDeviceCatalog
    {
        /// <summary>
        /// 全機器情報
        /// </summary>
        IList<IDeviceInformation> AllDevices { get; }

        /// <summary>
        /// 通信機器情報
        /// </summary>
        IList<IDeviceInformation> Communications { get; }

        /// <summary>
        /// ゲートウェイ機器情報
        /// </summary>
        IList<IDeviceInformation> Gateways { get; }

        /// <summary>
        /// 計器本体の機器情報
        /// </summary>
        IList<IDeviceInformation> Devices { get; }

        /// <summary>
        /// DTM リスト
        /// </summary>
        IList<object> DtmList { get; }

        /// <summary>
        /// 機器情報を取得する
        /// </summary>
        /// <param name="uuid">ＵＵＩＤ</param>
        /// <param name="deviceTypeID">機器種IＤ</param>
        /// <param name="subDeviceType">子機器タイプ</param>
        /// <returns>機器情報</returns>
        IDeviceInformation GetDevice(string uuid, string deviceTypeID, string subDeviceType);
    }
}
