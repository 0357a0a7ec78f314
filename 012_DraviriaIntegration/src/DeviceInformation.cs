/*
 * Describes one device type of a catalog item by walking the item's parsed schema. The item's
 * information holds a single FDT element, whose DTM info holds a single device-types element,
 * whose device-type array is indexed by the position given at construction. Each step returns null
 * when the expected element is missing or when a list holds other than exactly one entry. The
 * public properties then turn that null into an empty string, null, Unknown, 0 or an empty array.
 * Several instances can share one catalog item, one per device-type index.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Draviria.DeviceContainer;
using Draviria.DeviceSchema;
using System.ComponentModel;

namespace Draviria.Integration
{
    /// <summary>
    /// This class represents DTM information.
    /// </summary>
    public class DeviceInformation : IDeviceInformation
    {
        #region Constants
        /// <summary>
        /// Matched case-sensitively against the catalog item's DtmType strings in DeviceType; any
        /// other text maps to Unknown.
        /// </summary>
        private const string DTM_TYPE_Communication = "Communication";
        private const string DTM_TYPE_Gateway = "Gateway";
        private const string DTM_TYPE_Device = "Device";
        #endregion

        #region Fields
        /// <summary>
        /// May be shared with other instances built from the same item, so writes through
        /// DtmDeviceTypeElement are seen by all of them.
        /// </summary>
        private CatalogItem mCatalogItem;
        /// <summary>
        /// Zero-based position in the device-type array. It is not checked here; getters that go
        /// through DtmDeviceTypeElement fall back to null when it is out of range.
        /// </summary>
        private int mIndex;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceInformation"/> class.
        /// </summary>
        /// <param name="catalogItem">The catalog item.</param>
        /// <param name="index">The zero based index of DtmDeviceType element.</param>
        public DeviceInformation(CatalogItem catalogItem, int index)
        {
            mCatalogItem = catalogItem;
            mIndex = index;
        }
        #endregion

        #region IDeviceInformation メンバ
        /// <summary>
        /// Gets the UUID.
        /// </summary>
        /// <value>The UUID.</value>
        [Browsable(false)]
        public virtual string Uuid
        {
            get
            {
                // Taken straight from the catalog item, so it is the same for every device type of
                // that item.
                return mCatalogItem.Uuid;
            }
        }

        /// <summary>
        /// Gets the device type ID.
        /// </summary>
        /// <value>The device type ID.</value>
        [Browsable(false)]
        public virtual string DeviceTypeId
        {
            get
            {
                string returnValue;
                Fdt_DtmDeviceType element = DtmDeviceTypeElement;
                if (element == null)
                {
                    returnValue = string.Empty;
                }
                else
                {
                    // The Specified flag tells whether the id was present; when it is not, the id
                    // is reported as empty. Invariant formatting keeps the text independent of the
                    // user's locale, which matters because GetDevice compares it as a string.
                    if (element.deviceTypeIdSpecified)
                    {
                        returnValue = element.deviceTypeId.ToString(
                            System.Globalization.CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        returnValue = string.Empty;
                    }
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the sub device type.
        /// </summary>
        /// <value>The sub device type.</value>
        [Browsable(false)]
        public virtual string SubDeviceType
        {
            get
            {
                string returnValue;
                Fdt_DtmDeviceType element = DtmDeviceTypeElement;
                if (element == null)
                {
                    returnValue = string.Empty;
                }
                else
                {
                    returnValue = element.subDeviceType;
                    // A missing sub type is reported as an empty string, never null, which matches
                    // what GetDevice compares against.
                    if (returnValue == null)
                    {
                        returnValue = string.Empty;
                    }
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the device key.
        /// </summary>
        /// <value>The device key.</value>
        [Browsable(false)]
        public virtual string DeviceKey
        {
            get
            {
                string returnValue;
                string uuid = Uuid;
                string deviceTypeId = DeviceTypeId;
                string subDeviceType = SubDeviceType;

                // Joins the non-empty parts with single spaces, starting from the UUID. Example:
                // UUID "U", type id "5" and an empty sub type give "U 5"; adding sub type "S"
                // gives "U 5 S".
                returnValue = uuid;
                if (!string.IsNullOrEmpty(deviceTypeId))
                {
                    returnValue = returnValue + " " + deviceTypeId;
                }
                if (!string.IsNullOrEmpty(subDeviceType))
                {
                    returnValue = returnValue + " " + subDeviceType;
                }

                return returnValue;
            }
        }

        /// <summary>
        /// Gets the name of the device.
        /// </summary>
        /// <value>The name of the device.</value>
        [LocalizedDisplayNameAttribute("DeviceTypeName")]
        public virtual string DisplayName
        {
            get
            {
                string returnValue;
                Fdt_VersionInformation element = DtmDeviceTypeVersionInformationElement;
                // Unlike the other text properties, a missing version information element gives
                // null here, while a present element without a name gives an empty string;
                // ToString passes this null on.
                if (element == null)
                {
                    returnValue = null;
                }
                else
                {
                    returnValue = element.name;
                    if (returnValue == null)
                    {
                        returnValue = string.Empty;
                    }
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the type of the device.
        /// </summary>
        /// <value>The type of the device.</value>
        [Browsable(false)]
        public virtual DeviceTypes DeviceType
        {
            get
            {
                DeviceTypes returnValue;
                // Indexes the item's DtmType list directly by the stored index, instead of going
                // through the schema elements that the other properties use.
                switch (mCatalogItem.DtmType[mIndex])
                {
                    case DTM_TYPE_Communication:
                        returnValue = DeviceTypes.Communication;
                        break;
                    case DTM_TYPE_Gateway:
                        returnValue = DeviceTypes.Gateway;
                        break;
                    case DTM_TYPE_Device:
                        returnValue = DeviceTypes.Device;
                        break;
                    default:
                        returnValue = DeviceTypes.Unknown;
                        break;
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the supported protocol names.
        /// </summary>
        /// <value>The supported protocol names.</value>
        [LocalizedDisplayNameAttribute("DeviceProtocolNames")]
        public virtual string ProtocolNames
        {
            get
            {
                string returnValue = string.Empty;
                // Names are gathered across all bus category groups in order and joined with a
                // comma and a space. Example: groups holding "A" and "B", then "C", give "A, B,
                // C". While the text is still empty the next name replaces it, so an empty leading
                // name leaves no stray separator.
                foreach (Fdt_BusCategories busCategories in DtmDeviceTypeBusCategoryElement)
                {
                    Fdt_BusCategory[] busCategoryList = busCategories.BusCategory;
                    if (busCategoryList == null)
                    {
                        busCategoryList = new Fdt_BusCategory[0];
                    }
                    foreach (Fdt_BusCategory busCategory in busCategoryList)
                    {
                        if (string.IsNullOrEmpty(returnValue))
                        {
                            returnValue = busCategory.busCategoryName;
                        }
                        else
                        {
                            returnValue = returnValue + ", " + busCategory.busCategoryName;
                        }
                    }
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the name of the vender.
        /// </summary>
        /// <value>The name of the vender.</value>
        [LocalizedDisplayNameAttribute("DeviceVenderName")]
        public virtual string VenderName
        {
            get
            {
                string returnValue;
                Fdt_VersionInformation element = DtmDeviceTypeVersionInformationElement;
                // Empty when the version information cannot be resolved; otherwise the vendor
                // field is returned as stored, without replacing null the way DisplayName does.
                if (element == null)
                {
                    returnValue = string.Empty;
                }
                else
                {
                    returnValue = element.vendor;
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the device version.
        /// </summary>
        /// <value>The device version.</value>
        [LocalizedDisplayNameAttribute("DeviceVersion")]
        public virtual string Version
        {
            get
            {
                string returnValue;
                Fdt_VersionInformation element = DtmDeviceTypeVersionInformationElement;
                // Same rule as VenderName, applied to the version field.
                if (element == null)
                {
                    returnValue = string.Empty;
                }
                else
                {
                    returnValue = element.version;
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the device icon.
        /// </summary>
        /// <value>The device icon.</value>
        [Browsable(false)]
        public virtual Icon DeviceIcon
        {
            get
            {
                Fdt_DeviceIcon deviceIcon;
                string path;
                Icon icon;

                // An icon is used only when the device type lists exactly one; none or several
                // give no icon.
                Fdt_DtmDeviceType element = DtmDeviceTypeElement;
                if (element == null)
                {
                    deviceIcon = null;
                }
                else if (element.DeviceIcon != null && element.DeviceIcon.Length == 1)
                {
                    deviceIcon = element.DeviceIcon[0];
                }
                else
                {
                    deviceIcon = null;
                }
                if (deviceIcon == null)
                {
                    path = null;
                }
                else
                {
                    path = deviceIcon.path;
                }
                // Each read loads the icon file again and returns a new Icon object. If loading
                // fails for any reason, the result is null instead of an exception.
                try
                {
                    if (string.IsNullOrEmpty(path))
                    {
                        icon = null;
                    }
                    else
                    {
                        icon = new Icon(path);
                    }
                }
                catch
                {
                    icon = null;
                }
                return icon;
            }
        }

        /// <summary>
        /// Gets the type count.
        /// </summary>
        /// <value>The type count.</value>
        [Browsable(false)]
        public int TypeCount
        {
            get
            {
                int returnValue;
                DTMInformationSchemaDtmDeviceTypes element = DtmDeviceTypesElement;
                if (element == null)
                {
                    returnValue = 0;
                }
                else
                {
                    // Counts the entries of the device-type array, or returns 0 when the
                    // device-types element cannot be resolved; DeviceCatalog uses this count to
                    // decide how many instances to create per catalog item.
                    returnValue = element.DtmDeviceType.Length;
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets or sets the Fdt_DtmDeviceType element.
        /// </summary>
        /// <value>The dtm device type element.</value>
        [Browsable(false)]
        public Fdt_DtmDeviceType DtmDeviceTypeElement
        {
            get
            {
                Fdt_DtmDeviceType returnValue;
                DTMInformationSchemaDtmDeviceTypes element = DtmDeviceTypesElement;
                // The stored index is bounds-checked here, so an index past the end of the array
                // yields null rather than an exception.
                if (element == null)
                {
                    returnValue = null;
                }
                else if (element.DtmDeviceType.Length > mIndex)
                {
                    returnValue = element.DtmDeviceType[mIndex];
                }
                else
                {
                    returnValue = null;
                }
                return returnValue;
            }
            set
            {
                // Writes into the catalog item's own schema object. When the element cannot be
                // resolved or the index is out of range, the assignment does nothing and raises no
                // error.
                DTMInformationSchemaDtmDeviceTypes element = DtmDeviceTypesElement;
                if (element != null)
                {
                    if (element.DtmDeviceType.Length > mIndex)
                    {
                        element.DtmDeviceType[mIndex] = value;
                    }
                }
            }
        }

        /// <summary>
        /// Gets the element.
        /// </summary>
        /// <value>The element.</value>
        protected DTMInformationSchemaFDT FdtElement
        {
            get
            {
                DTMInformationSchemaFDT returnValue;
                object[] items = mCatalogItem.Information.Items;
                // Only a single item is accepted, and it must be an FDT element; the as cast turns
                // any other type into null.
                if (items.Length == 1)
                {
                    returnValue = items[0] as DTMInformationSchemaFDT;
                }
                else
                {
                    returnValue = null;
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the DTM info element.
        /// </summary>
        /// <value>The DTM info element.</value>
        protected DTMInformationSchemaDtmInfo DtmInfoElement
        {
            get
            {
                DTMInformationSchemaDtmInfo DtmInfoElement;
                DTMInformationSchemaFDT FdtElement = this.FdtElement;
                if (FdtElement == null)
                {
                    DtmInfoElement = null;
                }
                else
                {
                    DtmInfoElement = FdtElement.DtmInfo;
                }
                return DtmInfoElement;
            }
        }

        /// <summary>
        /// Gets the DTM device types element.
        /// </summary>
        /// <value>The DTM device types element.</value>
        protected DTMInformationSchemaDtmDeviceTypes DtmDeviceTypesElement
        {
            get
            {
                DTMInformationSchemaDtmDeviceTypes returnValue;
                DTMInformationSchemaDtmInfo dtmInfoElement = DtmInfoElement;
                // As with the FDT element, the device-types list must hold exactly one entry to be
                // used.
                if (dtmInfoElement == null)
                {
                    returnValue = null;
                }
                else if (dtmInfoElement.DtmDeviceTypes.Length == 1)
                {
                    returnValue = dtmInfoElement.DtmDeviceTypes[0];
                }
                else
                {
                    returnValue = null;
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the DTM device type version information element.
        /// </summary>
        /// <value>The DTM device type version information element.</value>
        protected Fdt_VersionInformation DtmDeviceTypeVersionInformationElement
        {
            get
            {
                Fdt_VersionInformation returnValue;
                Fdt_DtmDeviceType DtmDeviceTypeElement = this.DtmDeviceTypeElement;
                // Version information is used only when exactly one entry exists; DisplayName,
                // VenderName and Version all read through here.
                if (DtmDeviceTypeElement == null)
                {
                    returnValue = null;
                }
                else if (DtmDeviceTypeElement.VersionInformation.Length == 1)
                {
                    returnValue = DtmDeviceTypeElement.VersionInformation[0];
                }
                else
                {
                    returnValue = null;
                }
                return returnValue;
            }
        }

        /// <summary>
        /// Gets the DTM device type bus category element.
        /// </summary>
        /// <value>The DTM device type bus category element.</value>
        protected Fdt_BusCategories[] DtmDeviceTypeBusCategoryElement
        {
            get
            {
                Fdt_BusCategories[] returnValue;
                Fdt_DtmDeviceType DtmDeviceTypeElement = this.DtmDeviceTypeElement;
                if (DtmDeviceTypeElement == null)
                {
                    returnValue = null;
                }
                else
                {
                    returnValue = DtmDeviceTypeElement.BusCategories;
                }
                // Never returns null, so ProtocolNames can loop over the result without a check.
                if (returnValue == null)
                {
                    returnValue = new Fdt_BusCategories[0];
                }
                return returnValue;
            }
        }

        #endregion

        #region 標準メソッドの実装

        /// <summary>
        /// Returns a <see cref="T:System.String"></see> that represents the current <see cref="T:System.Object"></see>.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.String"></see> that represents the current <see cref="T:System.Object"></see>.
        /// </returns>
        public override string ToString()
        {
            // May return null when the version information is missing, as described for
            // DisplayName.
            return DisplayName;
        }
        #endregion

        #region IDeviceInformation メンバ

        /// <summary>
        /// Gets the distinct bus category IDs.
        /// </summary>
        /// <value>The bus category IDs.</value>
        public string[] BusCategoryIds
        {
            get
            {
                Fdt_DtmDeviceType dtmDeviceTypeElement = this.DtmDeviceTypeElement;
                if (dtmDeviceTypeElement == null)
                {
                    // With no device type or no bus categories, a single empty id is returned
                    // rather than an empty array.
                    return new string[] { string.Empty };
                }
                if (dtmDeviceTypeElement.BusCategories == null)
                {
                    return new string[] { string.Empty };
                }

                // When category groups exist but none of them holds an entry, the result is an
                // empty array.
                List<string> busCategoryIds = new List<string>();
                foreach (Fdt_BusCategories busCategories in dtmDeviceTypeElement.BusCategories)
                {
                    if (busCategories.BusCategory != null && busCategories.BusCategory.Length >= 1)
                    {
                        foreach (Fdt_BusCategory busCategory in busCategories.BusCategory)
                        {
                            // Keeps the first occurrence of each id in the order met. Example:
                            // groups [X, Y] and [Y, Z] give X, Y, Z.
                            if (!busCategoryIds.Contains(busCategory.busCategory))
                            {
                                busCategoryIds.Add(busCategory.busCategory);
                            }
                        }
                    }
                }
                return busCategoryIds.ToArray();
            }
        }

        #endregion

        #region IDeviceInformation メンバ

        /// <summary>
        /// Creates a copy of this instance.
        /// </summary>
        /// <returns>The copied device information.</returns>
        public DeviceInformation Clone()
        {
            DeviceInformation information = new DeviceInformation(mCatalogItem, mIndex);
            // The copy gets the cloned catalog item in place of the shared one, so its schema
            // elements are read from that clone.
            information.mCatalogItem = this.mCatalogItem.Clone();
            information.mIndex = this.mIndex;
            return information;
        }

        #endregion
    }
}
