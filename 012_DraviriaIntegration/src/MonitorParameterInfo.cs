/*
 * Describes one parameter to be monitored on a device: where it is read from, a coefficient for
 * converting read values, and display settings such as unit, graph colour, value range and offset.
 * Three constructors fill the same fields from different sources. One uses the parameter's own
 * range, one takes explicit values, and one uses a saved monitor item resolved through the
 * configuration and process observer services. All fields stay writable afterward through virtual
 * properties.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using Draviria.IntegrationDomain;
using Draviria.Integration.Properties;

namespace Draviria.Integration
{
    /// <summary>
    /// モニタデータ取得のパラメータ情報の実装クラス
    /// </summary>
    public class MonitorParameterInfo : IMonitorParameterInfo
    {
        private IDevice mDevice;                        // 取得先デバイス
        private IParameterItemInfo mParameter;          // 取得対象パラメータ
        private decimal mTransformCoefficient;          // 取得値の変換係数
        private String mDisplayUnit;                    // 表示単位
        private Color mDisplayColor;                    // グラフ色
        private decimal mMinValue;                      // 最小値
        private decimal mMaxValue;                      // 最大値
        private decimal mOffset;                        // オフセット値

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public MonitorParameterInfo(IDevice device, IParameterItemInfo parameter, decimal transformCoefficient, string displayUnit)
        {
            mDevice = device;
            mParameter = parameter;
            mTransformCoefficient = transformCoefficient;
            mDisplayUnit = displayUnit;
            // No colour is given to this constructor, so Transparent is used until DisplayColor is
            // set.
            mDisplayColor = Color.Transparent;

            object minValue = parameter.LowerRangeValue;
            // A DateTime bound is stored as its tick count, so one day after DateTime.MinValue
            // becomes 864000000000 and date ranges fit the decimal fields.
            if (minValue is DateTime)
            {
                mMinValue = ((DateTime)minValue).Ticks;
            }
            else
            {
                try
                {
                    // Any other bound, including null, is parsed from its string form with the
                    // current culture; anything that fails, such as a non-numeric string, falls
                    // back to 0.
                    mMinValue = decimal.Parse(minValue.ToString());
                }
                catch
                {
                    mMinValue = 0;
                }
            }
            // The upper bound follows the same rules, so a parameter with no usable range ends
            // with both MinValue and MaxValue at 0.
            object maxValue = parameter.UpperRangeValue;
            if (maxValue is DateTime)
            {
                mMaxValue = ((DateTime)maxValue).Ticks;
            }
            else
            {
                try
                {
                    mMaxValue = decimal.Parse(maxValue.ToString());
                }
                catch
                {
                    mMaxValue = 0;
                }
            }
            // Offset starts at 0 because the parameter supplies none.
            mOffset = 0;
        }

		/// <summary>
		/// コンストラクタ
		/// </summary>
        public MonitorParameterInfo(IDevice device, IParameterItemInfo parameter, decimal transformCoefficient, string displayUnit, decimal minValue, decimal maxValue, Color displayColor, decimal offset)
        {
            mDevice = device;
            mParameter = parameter;
            mTransformCoefficient = transformCoefficient;
            mDisplayUnit = displayUnit;
            mDisplayColor = displayColor;
            mMinValue = minValue;
            mMaxValue = maxValue;
            mOffset = offset;
        }

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="configuration">コンフィグレーションサービス</param>
        /// <param name="processObserver">プロセス監視サービス</param>
        /// <param name="monitorItem">モニタ項目</param>
        public MonitorParameterInfo(IConfiguration configuration, IProcessObserver processObserver, IMonitorItem monitorItem)
        {
            // The device is found by the monitor item's device name, and its SystemTag selects the
            // item list from the process observer.
            mDevice = configuration.GetDeviceByName(monitorItem.DeviceName);
            IDictionary<string, IParameterItemInfo> itemList = processObserver.GetItemList(this.mDevice.SystemTag);
            // When the list has no entry for the saved parameter id, a placeholder
            // ParameterItemInfo is built whose Id and Name are both that id, so the monitor item
            // still loads without the parameter's metadata.
            if (itemList.ContainsKey(monitorItem.ParameterId))
            {
                this.mParameter = itemList[monitorItem.ParameterId];
            }
            else
            {
                ParameterItemInfo parameter = new ParameterItemInfo();
                parameter.Id = monitorItem.ParameterId;
                parameter.Name = monitorItem.ParameterId;
                this.mParameter = parameter;
            }
            // The remaining settings come straight from the monitor item, unlike the first
            // constructor, which derives the range from the parameter.
            mTransformCoefficient = monitorItem.TransformCoefficient;
            mDisplayUnit = monitorItem.DisplayUnit;
            mDisplayColor = monitorItem.DisplayColor;
            mMinValue = monitorItem.MinValue;
            mMaxValue = monitorItem.MaxValue;
            mOffset = monitorItem.Offset;
        }

        /// <summary>
        /// 取得先デバイス
        /// </summary>
        public virtual IDevice Device
        {
            get
            {
                return mDevice;
            }
            set
            {
                // Setting Device or Parameter does not recompute the range or other values taken
                // from them at construction.
                mDevice = value;
            }
        }

        /// <summary>
        /// 取得対象パラメータ
        /// </summary>
        public virtual IParameterItemInfo Parameter
        {
            get
            {
                return mParameter;
            }
            set
            {
                mParameter = value;
            }
        }

        /// <summary>
        /// 取得値の変換係数
        /// </summary>
        public virtual decimal TransformCoefficient
        {
            get
            {
                return mTransformCoefficient;
            }
            set
            {
                mTransformCoefficient = value;
            }
        }

        /// <summary>
        /// 表示単位
        /// </summary>
        public virtual string DisplayUnit
        {
            get
            {
                return mDisplayUnit;
            }
            set
            {
                mDisplayUnit = value;
            }
        }

        /// <summary>
        /// グラフ色
        /// </summary>
        public virtual Color DisplayColor
        {
            get
            {
                return mDisplayColor;
            }
            set
            {
                mDisplayColor = value;
            }
        }

        /// <summary>
        /// 最小値
        /// </summary>
        public virtual decimal MinValue
        {
            get
            {
                return mMinValue;
            }
            set
            {
                // No setter in this class checks its value, so MinValue can be set above MaxValue;
                // any ordering rule is up to callers.
                mMinValue = value;
            }
        }

        /// <summary>
        /// 最大値
        /// </summary>
        public virtual decimal MaxValue
        {
            get
            {
                return mMaxValue;
            }
            set
            {
                mMaxValue = value;
            }
        }
        /// <summary>
        /// オフセット値
        /// </summary>
        public virtual decimal Offset
        {
            get
            {
                return mOffset;
            }
            set
            {
                mOffset = value;
            }
        }
    }
}
