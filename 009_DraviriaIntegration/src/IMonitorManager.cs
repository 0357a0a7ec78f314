using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Draviria.IntegrationDomain;

namespace Draviria.Integration
{
    /// <summary>
    /// 監視情報管理クラスインターフェース
    /// </summary>
    public interface IMonitorManager
    {
        #region イベント
        /// <summary>
        /// 監視設定情報の変更
        /// </summary>
        event EventHandler MonitorChanged;
        #endregion

        #region プロパティ
        /// <summary>
        /// モニタ情報の集合
        /// </summary>
        IList<IMonitor> Monitors { get; }

        /// <summary>
        /// モニタ増設可否
        /// </summary>
        bool IsAllowedToAddMonitor { get; }
        #endregion

        #region メソッド
        /// <summary>
        /// 後処理
        /// </summary>
        void ConstructMonitor();

        /// <summary>
        /// リソースの開放
        /// </summary>
        void ReleaseMonitor();

        /// <summary>
        /// モニタの追加
        /// </summary>
        /// <param name="monitorType">モニタ種類</param>
        /// <param name="interval">取得周期ms</param>
        /// <param name="displayTimeSpan">表示時間</param>
        /// <returns></returns>
        IMonitor AddNewMonitor(MonitorTypes monitorType, int interval, int displayTimeSpan);

        /// <summary>
        /// モニタアイテムの追加
        /// </summary>
        /// <returns></returns>
        IMonitorItem AddNewMonitorItem(IMonitor monitor, IMonitorParameterInfo monitorParameterInfo);

        /// <summary>
        /// パラメータ情報のすべてを削除する.
        /// </summary>
        void DeleteAllMonitorItems(IMonitor monitor);

        /// <summary>
        /// モニタの削除
        /// </summary>
        /// <param name="monitor">情報</param>
        void DeleteMonitor(IMonitor monitor);

        /// <summary>
        /// プロセスオブザーバを取得する
        /// </summary>
        /// <returns>プロセスオブザーバ</returns>
        IProcessObserver GetProcessObserver(Control invokeControl);

        #endregion
    }
}
