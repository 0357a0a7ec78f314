using System.Drawing;

namespace Draviria.Integration
{
    /// <summary>
    /// モニタに登録するパラメータの情報のインターフェース
    /// </summary>
    public interface IMonitorParameterInfo
    {
        #region プロパティ
        /// <summary>
        /// 機器名
        /// </summary>
        IDevice Device { get; set; }

        /// <summary>
        /// パラメータ
        /// </summary>
        IParameterItemInfo Parameter { get; set; }

        /// <summary>
        /// 変換係数
        /// </summary>
        decimal TransformCoefficient { get; set; }

        /// <summary>
        /// 表示単位
        /// </summary>
        string DisplayUnit { get; set; }

        /// <summary>
        /// グラフ色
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

        #endregion
    }
}
