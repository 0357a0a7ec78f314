using Draviria.IntegrationDomain;
using Draviria.Integration.Properties;

using System.Drawing;

namespace Draviria.Integration
{
    /// <summary>
    /// Monitor item implemetation.
    /// </summary>
    public class MonitorItem : IMonitorItem
    {
        #region Members

        private IMonitorItemData mMonitorItemData;
        private object mParameterItemInfo;

        #endregion
        #region Constructors

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="monitorItemData">MonitorItemData</param>
        public MonitorItem(IMonitorItemData monitorItemData)
        {
            mMonitorItemData = monitorItemData;
        }
        #endregion

        #region IMonitorItem members

        /// <summary>Getting and setting Device which has the parameter.</summary>
        /// <value>Device which has the parameter.</value>
        public virtual string DeviceName
        {
            get
            {
                // All properties read and write straight through to the stored item data, so
                // changes persist with the project object.
                return mMonitorItemData.DeviceName;
            }
            set
            {
                mMonitorItemData.DeviceName = value;
            }
        }

        /// <summary>Getting parameter id name.</summary>
        /// <value>Parameter id</value>
        public virtual string ParameterId
        {
            get
            {
                return mMonitorItemData.ParameterId;
            }
        }

        /// <summary>Getting and setting transform coefficient for display value.
        /// <para>y = ax + b, y is a display value.</para></summary>
        /// <value>Transform coefficient.</value>
        public virtual decimal TransformCoefficient
        {
            get
            {
                return mMonitorItemData.TransformCoefficient;
            }
            set
            {
                mMonitorItemData.TransformCoefficient = value;
            }
        }

        /// <summary>Getting and setting display unit.</summary>
        /// <value>Unit</value>
        public virtual string DisplayUnit
        {
            get
            {
                return mMonitorItemData.DisplayUnit;
            }
            set
            {
                mMonitorItemData.DisplayUnit = value;
            }
        }

        /// <summary>Getting and setting  display color</summary>
        /// <value>display color</value>
        public virtual Color DisplayColor
        {
            get
            {
                return mMonitorItemData.DisplayColor;
            }
            set
            {
                mMonitorItemData.DisplayColor = value;
            }
        }

        /// <summary>Getting and setting minimum graph value.</summary>
        /// <value>Minimum value</value>
        public virtual decimal MinValue
        {
            get
            {
                return mMonitorItemData.MinValue;
            }
            set
            {
                mMonitorItemData.MinValue = value;
            }
        }

        /// <summary>Getting and setting maximum graph value.</summary>
        /// <value>Maximum value</value>
        public virtual decimal MaxValue
        {
            get
            {
                return mMonitorItemData.MaxValue;
            }
            set
            {
                mMonitorItemData.MaxValue = value;
            }
        }

        /// <summary>Getting and setting offset value.
        /// offset value is added to the display data. </summary>
        /// <value>Offset value</value>
        public virtual decimal Offset
        {
            get
            {
                return mMonitorItemData.Offset;
            }
            set
            {
                mMonitorItemData.Offset = value;
            }
        }

        /// <summary>
        /// Getting Domain object.
        /// </summary>
        public virtual object MonitorItemData
        {
            get
            {
                return mMonitorItemData;
            }
        }

        /// <summary>Getting and setting ParameterItemInfo.</summary>
        /// <value>ParameterItemInfo</value>
        public virtual object ParameterItemInfo
        {
            get
            {
                // Not part of the item data and not set by the constructor; it is null until
                // assigned, and is not persisted.
                return mParameterItemInfo;
            }
            set
            {
                mParameterItemInfo = value;
            }
        }
        /// <summary>
        /// Getting for default color array.
        /// </summary>
        public static Color[] DefaultColors
        {
            get
            {
                // A new array is built on every call, so callers may change it without affecting
                // other callers.
                Color[] colors = new Color[]
                        {
                            Color.Red, Color.Blue, Color.Yellow,Color.Green,
                            Color.GreenYellow,Color.Orange,Color.Pink,Color.SkyBlue
                        };
                return colors;
            }
        }
        #endregion
    }
}
