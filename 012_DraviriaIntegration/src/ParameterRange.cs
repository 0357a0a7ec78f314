/*
 * Turns a device-description range into display text for its lower and upper bounds and its unit,
 * and reports whether numbers should be shown in hexadecimal. Each bound is read only when it
 * holds exactly one group. The group's runtime type then picks the Parameter helper that formats
 * it; for numbers, the data type, byte length and display format given at construction are used. A
 * null range, a missing bound or an unrecognised group yields empty bound text.
 */
using System;
using System.Xml.Serialization;

using Draviria.DeviceSchema;
using Draviria.IntegrationDomain;
using Draviria.Integration.Properties;

namespace Draviria.Integration
{
    public class ParameterRange : IParameterRange
    {
        private Fdt_Range mRange;
        private string mDataType;
        private uint mByteLength;
        private string mDisplayFormat;
        public ParameterRange(Fdt_Range range, string dataType, uint byteLength, string displayFormat)
        {
            mRange = range;
            mDataType = dataType;
            mByteLength = byteLength;
            mDisplayFormat = displayFormat;
        }

        #region IParameterRange メンバ
        /// <summary>
        /// String, number and time groups each have their own formatter; a channel reference gives
        /// empty text, the same as an unknown group.
        /// </summary>
        public string LowerRangeString
        {
            get
            {
                string text;
                object group = LowerRangeGroup;
                if (group is Fdt_StringData)
                {
                    text = Parameter.GetStringData((Fdt_StringData)group);
                }
                else if (group is Fdt_NumberData)
                {
                    text = Parameter.GetNumberDataString((Fdt_NumberData)group, mDataType, mByteLength, mDisplayFormat);
                }
                else if (group is Fdt_TimeData)
                {
                    text = Parameter.GetTimeDataString((Fdt_TimeData)group);
                }
                else if (group is Fdt_ChannelReference)
                {
                    text = String.Empty;
                }
                else
                {
                    text = string.Empty;
                }
                return text;
            }
        }

        /// <summary>
        /// Mirrors LowerRangeString for the upper bound.
        /// </summary>
        public string UpperRangeString
        {
            get
            {
                string text;
                object group = UpperRangeGroup;
                if (group is Fdt_StringData)
                {
                    text = Parameter.GetStringData((Fdt_StringData)group);
                }
                else if (group is Fdt_NumberData)
                {
                    text = Parameter.GetNumberDataString((Fdt_NumberData)group, mDataType, mByteLength, mDisplayFormat);
                }
                else if (group is Fdt_TimeData)
                {
                    text = Parameter.GetTimeDataString((Fdt_TimeData)group);
                }
                else if (group is Fdt_ChannelReference)
                {
                    text = String.Empty;
                }
                else
                {
                    text = string.Empty;
                }
                return text;
            }
        }

        public bool IsHexadecimal
        {
            get
            {
                bool isHexa;
                // Hex applies only when either bound is numeric and the type is not float or
                // double; then the display format decides, so "X" or "x" gives true, while "D" or
                // an empty format gives false.
                if ((LowerRangeGroup is Fdt_NumberData) || (UpperRangeGroup is Fdt_NumberData))
                {
                    switch (mDataType)
                    {
                        // Floating-point types are never reported as hex, whatever the display
                        // format.
                        case "float":
                        case "double":
                            isHexa = false;
                            break;
                        default:
                            if (!String.IsNullOrEmpty(mDisplayFormat))
                            {
                                isHexa = mDisplayFormat.EndsWith("X", StringComparison.OrdinalIgnoreCase);
                            }
                            else
                            {
                                isHexa = false;
                            }
                            break;
                    }
                }
                else
                {
                    isHexa = false;
                }
                return isHexa;
            }
        }


        public string Unit
        {
            get
            {
                // A unit is used only when the range lists exactly one; zero or several units pass
                // null to GetUnitName.
                Fdt_Unit fdtUnit = (mRange == null) ? null : (mRange.Unit.Length == 1) ? mRange.Unit[0] : null;
                string unitName = Parameter.GetUnitName(fdtUnit);
                return unitName;
            }
        }
        #endregion

        /// <summary>
        /// Returns the single group inside the lower bound, or null when the range or bound is
        /// missing or the bound holds zero or several groups; the string properties and
        /// IsHexadecimal all depend on this.
        /// </summary>
        protected Object LowerRangeGroup
        {
            get
            {
                Fdt_LowerRange lowerRange = (mRange == null) ? null : mRange.LowerRange;
                Object group = (lowerRange == null) ? null : (lowerRange.GroupInLowerRange.Length == 1) ? lowerRange.GroupInLowerRange[0] : null;
                return group;
            }
        }

        /// <summary>
        /// Same selection as LowerRangeGroup, for the upper bound.
        /// </summary>
        protected Object UpperRangeGroup
        {
            get
            {
                Fdt_UpperRange upperRange = (mRange == null) ? null : mRange.UpperRange;
                Object group = (upperRange == null) ? null : (upperRange.GroupInUpperRange.Length == 1) ? upperRange.GroupInUpperRange[0] : null;
                return group;
            }
        }
    }
}
