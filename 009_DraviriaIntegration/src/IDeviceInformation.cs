using System;
using System.Drawing;

namespace Draviria.Integration
{
    /// <summary>
    /// 機器情報のインターフェース
    /// </summary>
    public interface IDeviceInformation
    {
        /// <summary>
        /// ＵＵＩＤ
        /// </summary>
        string Uuid { get; }

        /// <summary>
        /// 機器種IＤ
        /// </summary>
        string DeviceTypeId { get; }
        
        /// <summary>
        /// 子機器タイプ
        /// </summary>
        string SubDeviceType { get; }
        
        /// <summary>
        /// 機器固有識別キー
        /// </summary>
        string DeviceKey { get; }
        
        /// <summary>
        /// 表示名
        /// </summary>
        string DisplayName { get; }
        
        /// <summary>
        /// 機器タイプ
        /// </summary>
        DeviceTypes DeviceType { get; }
        
        /// <summary>
        /// サポートするプロトコル
        /// </summary>
        string ProtocolNames { get; }
        
        /// <summary>
        /// メーカー名
        /// </summary>
        string VenderName { get; }
        
        /// <summary>
        /// バージョン
        /// </summary>
        string Version { get; }
        
        /// <summary>
        /// アイコン画像
        /// </summary>
        Icon DeviceIcon { get;}
    }
}
