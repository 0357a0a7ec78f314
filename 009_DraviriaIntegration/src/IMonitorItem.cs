using System.Drawing;

namespace Draviria.Integration
{
    /// <summary>
    /// モニタ情報に登録するパラメータのインターフェース
    /// </summary>
    public interface IMonitorItem
    {
        #region プロパティ
        /// <summary>
        /// 機器名
        /// </summary>
        string DeviceName { get; set; }

        /// <summary>
        /// パラメータ識別子
        /// </summary>
        string ParameterId { get;}

        /// <summary>
        /// 補正係数
        /// </summary>
        decimal TransformCoefficient { get; set; }

        /// <summary>
        /// 表示単位
        /// </summary>
        string DisplayUnit { get; set; }

        /// <summary>
        /// 表示色
        /// </summary>
        Color DisplayColor { get; set; }

        /// <summary>
        /// 最小値
        /// </summary>
        decimal MinValue { get; set; }

        /// <summary>
        /// 最大値
        /// </summary>
        decimal MaxValue { get; set; }

        /// <summary>
        /// オフセット値
        /// </summary>
        decimal Offset { get; set; }

        /// <summary>
        /// パラメータ情報
        /// </summary>
        object MonitorItemData { get; }

        /// <summary>
        /// パラメータ情報
        /// </summary>
        object ParameterItemInfo { get; set; }

        #endregion
    }
}
