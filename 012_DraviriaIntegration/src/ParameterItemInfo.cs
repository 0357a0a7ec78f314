using System;
using System.Collections.Generic;

using Draviria.DeviceSchema;
using Draviria.Integration.Properties;

namespace Draviria.Integration
{
    /// <summary>
    /// Implementation for IParameterItemInfo.
    /// </summary>
    public class ParameterItemInfo : IParameterItemInfo
    {
        #region members

        internal string name;
        internal string label;
        internal string id;
        internal string dataType;
        internal string itemType;
        internal string descriptor;
        internal int readAccess;
        internal int writeAccess;
        internal IList<string> itemKind;

        internal string unitName;

        internal object lowerRange;
        internal object upperRange;

        internal IList<ParameterItemInfo> group;
        #endregion

        #region IParameterItemInfo members

        /// <summary>The Name attribute.</summary>
        /// <value>DttmVariable name
        /// <para>These names are unique within a DeviceType</para>
        /// </value>
        public virtual string Name
        {
            get
            {
                return name;
            }
            set
            {
                name = value;
            }
        }

        /// <summary>The Label attribute.</summary>
        /// <value>A label for parameter
        /// <para>These names are unique within a DeviceType</para>
        /// </value>
        public virtual string Label
        {
            get
            {
                return label;
            }
        }

        /// <summary>The Id attribute.</summary>
        /// <value>An id for parameter
        /// <para>These ids are unique within a DeviceType</para>
        /// </value>
        public virtual string Id
        {
            get
            {
                return id;
            }
            set
            {
                id = value;
            }
        }

        /// <summary>The DataType attribute.</summary>
        /// <value>The data type of the parameter
        /// <para>The data type of the information</para>
        /// </value>
        public virtual string DataType
        {
            get
            {
                return dataType;
            }
        }

        /// <summary>The ItemType attribute.</summary>
        /// <value>The item type of the parameter
        /// <para>
        /// The item type of the information.
        /// Fdt:item type of the information Fdt defines (Variable, Command,
        /// File, Block, Array, Record, Method, ReferenceRef).
        /// </para>
        /// </value>
        public virtual string ItemType
        {
            get
            {
                return itemType;
            }
        }

        /// <summary>The Descriptor attribute.</summary>
        /// <value>text which is intended to be shown as a general info in user
        /// interfaces</value>
        public virtual string Descriptor
        {
            get
            {
                return descriptor;
            }
        }

        /// <summary>The ReadAccess attribute.</summary>
        /// <value>describes the access rights for all operations in which the
        /// type is involved
        /// <para>
        /// A read access of 255 means: No read access - not even a locale
        /// identifier, means also: no description and no display format.
        /// </para>
        /// </value>
        public virtual int ReadAccess
        {
            get
            {
                return readAccess;
            }
        }

        /// <summary>The WriteAccess attribute.</summary>
        /// <value>describes the access rights for all operations in which the
        /// type is involved.
        /// <para>
        /// A write access of 255 means: No write access - not even a locale
        /// identifier, means also: no description and no display format.
        /// </para>
        /// </value>
        public virtual int WriteAccess
        {
            get
            {
                return writeAccess;
            }
        }

        /// <summary>The ItemKind attribute.</summary>
        /// <value>The item kind of the parameter</value>
        public virtual IList<string> ItemKind
        {
            get
            {
                return itemKind;
            }
        }

        /// <summary>The UnitName attribute.</summary>
        /// <value>The physical unit in which the informationvalue is measured</value>
        public virtual string UnitName
        {
            get
            {
                return unitName;
            }
            set
            {
                unitName = value;
            }
        }

        /// <summary>The LowerRange attribute.</summary>
        /// <value>The lower limit of a physical value</value>
        public virtual object LowerRange
        {
            get
            {
                return lowerRange;
            }
            set
            {
                lowerRange = value;
            }
        }

        /// <summary>Get the number value of Lower parameter range.</summary>
        /// <value>Specified value when Enumerate<c>lower range value</c>.
        /// Otherwise <c>LowerRange value</c>.</value>
        public virtual object LowerRangeValue
        {
            get
            {
                // For "enumerator" data (any case) the lowest specified index is returned as uint,
                // e.g. indices 3, 1, 7 give 1U; with no specified index it is 0U.
                object retValue = 0;
                if (string.Compare(
                            DataType, "enumerator", StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    uint minValue = uint.MaxValue;
                    bool valueExists = false;

                    foreach (Fdt_EnumeratorEntry entry in EnumerationValues)
                    {
                        if (entry.indexSpecified)
                        {
                            minValue = Math.Min(minValue, entry.index);
                            valueExists = true;
                        }
                    }

                    if (valueExists)
                    {
                        retValue = minValue;
                        
                    }
                    else
                    {
                        retValue = 0U;
                    }
                }
                else
                {
                    // Non-enumerator types return the stored lowerRange as is, which may be null.
                    retValue = lowerRange;
                }
                return retValue;
            }
        }

        /// <summary>The UpperRange attribute.</summary>
        /// <value>The upper limit of a physical value</value>
        public virtual object UpperRange
        {
            get
            {
                return upperRange;
            }
            set
            {
                upperRange = value;
            }
        }

        /// <summary>Get the number value of Upper parameter range.</summary>
        /// <value>Specified value when Enumerate<c>Upper range value</c>.
        /// Otherwise <c>UpperRange value</c>.</value>
        public virtual object UpperRangeValue
        {
            get
            {
                // For enumerators the highest specified index is returned, e.g. indices 3, 1, 7
                // give 7U; with none specified it is uint.MaxValue, so the empty range spans all
                // uint values.
                object retValue = 0;
                if (string.Compare(
                            DataType, "enumerator", StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    uint maxValue = 0;
                    bool valueExists = false;

                    foreach (Fdt_EnumeratorEntry entry in EnumerationValues)
                    {
                        if (entry.indexSpecified)
                        {
                            maxValue = Math.Max(maxValue, entry.index);
                            valueExists = true;
                        }
                    }

                    if (valueExists)
                    {
                        retValue = maxValue;

                    }
                    else
                    {
                        retValue = uint.MaxValue;
                    }
                }
                else
                {
                    retValue = upperRange;
                }
                return retValue;
            }
        }

        /// <summary>GetEnumerationIndex</summary>
        /// <param name="enumerationString">enumeration String</param>
        /// <returns>index value</returns>
        public virtual uint GetEnumerationIndex(string enumerationString)
        {
            // Only valid for enumerator data types; otherwise this throws instead of returning an
            // index.
            if (string.Compare(
                        DataType, "enumerator", StringComparison.InvariantCultureIgnoreCase) != 0)
            {
                throw new InvalidOperationException(
                                Messages.NotEnumerationValue);
            }

            uint index = 0;
            bool exist = false;
            foreach (Fdt_EnumeratorEntry entry in EnumerationValues)
            {
                // Name matching is exact and case-sensitive; entries without a specified index are
                // skipped, and the first match wins when names repeat.
                if (entry.indexSpecified && entry.name == enumerationString)
                {
                    index = entry.index;
                    exist = true;
                    break;
                }
            }
            if (!exist)
            {
                throw new InvalidOperationException(
                                Messages.NoEnumerationString);

            }

            return index;
        }

        /// <summary>
        /// The EnumerationValue attribute.
        /// </summary>
        public IList<Fdt_EnumeratorEntry> EnumerationValues
        {
            get
            {
                return enumerationValues;
            }
        }

        /// <summary>
        /// Starts as an empty list, so EnumerationValues is never null unless reassigned.
        /// </summary>
        internal IList<Fdt_EnumeratorEntry> enumerationValues =
                            new List<Fdt_EnumeratorEntry>();

        #endregion
    }
}
