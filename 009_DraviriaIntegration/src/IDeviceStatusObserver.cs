using System;

namespace Draviria.Integration
{
    /// <summary>
    /// 機器状態表示クラス
    /// </summary>
    public interface IDeviceStatusObserver
    {
        /// <summary>
        /// 機器状態更新
        /// </summary>
        event EventHandler<DeviceStatusEventArgs> StatusUpdated;

        /// <summary>
        /// 取得周期
        /// </summary>
        int Period { get; set; }

        /// <summary>
        /// 常時監視開始
        /// </summary>
        bool StartObserving();

        /// <summary>
        /// 常時監視停止
        /// </summary>
        void StopObseving();
    }
}
