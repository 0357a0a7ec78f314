/*
 * Event data for a device status update, holding status entries as string pairs.
 */
using System;
using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// 機器状態更新イベントオブジェクト
    /// </summary>
    public class DeviceStatusEventArgs : EventArgs
    {
        /// <summary>
        /// Starts empty; the publisher fills it after construction.
        /// </summary>
        public IDictionary<string, string> deviceStatusList = new Dictionary<string, string>();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DeviceStatusEventArgs()
        {
        }
    }
}
