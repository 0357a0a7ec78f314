using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace Draviria.Integration
{
    /// <summary>
    /// 監視情報インターフェース
    /// </summary>
    public interface IMonitor
    {
        #region プロパティ
        /// <summary>
        /// 表示名称
        /// </summary>
        string DisplayName { get; set; }

        /// <summary>
        /// 内容
        /// </summary>
        string Description { get;}

        /// <summary>
        /// グラフ種別
        /// </summary>
        Draviria.IntegrationDomain.MonitorTypes MonitorType { get; set; }

        /// <summary>
        /// 取得周期ms
        /// </summary>
        int Interval { get; set; }

        /// <summary>
        /// グラフ分割数
        /// </summary>
        int ScalePartitionNumber { get; set; }

        /// <summary>
        /// 表示時間
        /// </summary>
        int DisplayTimeSpan { get; set; }

        /// <summary>
        /// パラメータ情報
        /// </summary>
        IList<IMonitorItem> Items { get; }

        /// <summary>
        /// 監視情報
        /// </summary>
        object MonitorData { get; }

        /// <summary>
        /// 横線1の表示
        /// </summary>
        bool CursorDisplayX1 { get;set;}

        /// <summary>
        /// 横線1の色
        /// </summary>
        Color CursorColorX1 { get; set; }

        /// <summary>
        /// 横線2の表示
        /// </summary>
        bool CursorDisplayX2 { get; set; }

        /// <summary>
        /// 横線2の色
        /// </summary>
        Color CursorColorX2 { get; set; }


        /// <summary>
        /// 縦線の表示位置
        /// </summary>
        int CursorSelectY { get; set; }

        /// <summary>
        /// 縦線１の表示
        /// </summary>
        bool CursorDisplayY1 { get; set; }

        /// <summary>
        /// 縦線１の色
        /// </summary>
        Color CursorColorY1 { get; set; }

        /// <summary>
        /// 縦線２の表示
        /// </summary>
        bool CursorDisplayY2 { get; set; }

        /// <summary>
        /// 縦線２の色
        /// </summary>
        Color CursorColorY2 { get; set; }



        #endregion

        #region イベント
        /// <summary>
        /// プロパティの変更
        /// </summary>
        event EventHandler<PropertyChangedEventArgs> PropertyChanged;
        #endregion

        #region メソッド
        /// <summary>
        /// アイテムの追加
        /// </summary>
        /// <param name="item"></param>
        void AddItem(IMonitorItem item);

        /// <summary>
        /// アイテムの全削除
        /// </summary>
        void DeleteAllItems();
        #endregion
    }
}
