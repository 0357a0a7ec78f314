/*
 * Builds a cached list of device descriptions from the device manager's catalog, with one entry
 * per device-type element of each catalog item, and serves filtered views of it. AllDevices fills
 * the cache on first read. The Communications, Gateways and Devices views and GetDevice all read
 * through it, so they see the same snapshot until Clear drops the cache and the next read rebuilds
 * it from the current catalog. DtmList instead reads the raw catalog items directly on each call.
 */
using System;
using System.Collections.Generic;
using Draviria.DeviceContainer;
using Draviria.DeviceSchema;

namespace Draviria.Integration
{
    /// <summary>
    /// This class represents DTM catalog.
    /// </summary>
    public class DeviceCatalog : IDeviceCatalog
    {
        private IDeviceManager mDeviceManager;
        /// <summary>
        /// Lazily built cache; null means it has not been built yet or was cleared.
        /// </summary>
        private List<IDeviceInformation> mDeviceInformations;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceCatalog"/> class.
        /// </summary>
        /// <param name="deviceManager">The device manager service.</param>
        public DeviceCatalog(IDeviceManager deviceManager)
        {
            mDeviceManager = deviceManager;
        }

        /// <summary>
        /// Gets all devices (communication DTM and device DTM).
        /// </summary>
        public virtual IList<IDeviceInformation> AllDevices
        {
            get
            {
                // The cache is built once and reused, so catalog changes made after this point are
                // not seen until Clear is called.
                if (mDeviceInformations == null)
                {
                    mDeviceInformations = new List<IDeviceInformation>();
                    IDictionary<string, CatalogItem> catalog = mDeviceManager.CatalogCollection;
                    foreach (string key in catalog.Keys)
                    {
                        CatalogItem catalogItem = catalog[key];
                        if (catalogItem != null)
                        {
                            // Index 0 is added unconditionally, so an item whose type count is 0
                            // still yields one entry. Example: a type count of 3 adds indices 0, 1
                            // and 2; a count of 0 adds only index 0.
                            DeviceInformation deviceInformation = new DeviceInformation(catalogItem, 0);
                            int typeCount = deviceInformation.TypeCount;

                            mDeviceInformations.Add(deviceInformation);
                            for (int index = 1; index < typeCount; index++)
                            {
                                mDeviceInformations.Add(new DeviceInformation(catalogItem, index));
                            }
                        }
                    }
                }
                // Returned read-only so callers cannot alter the shared cache.
                return mDeviceInformations.AsReadOnly();
            }
        }

        /// <summary>
        /// Gets communication DTMs.
        /// </summary>
        public virtual IList<IDeviceInformation> Communications
        {
            get
            {
                List<IDeviceInformation> informationList = new List<IDeviceInformation>();
                IList<IDeviceInformation> allInformations = AllDevices;
                foreach (IDeviceInformation information in allInformations)
                {
                    // Each call filters the cache into a new list, and entries of type Unknown
                    // appear in none of the three filtered views.
                    if (information.DeviceType == DeviceTypes.Communication)
                    {
                        informationList.Add(information);
                    }
                }
                return informationList.AsReadOnly();
            }
        }

        /// <summary>
        /// Gets gateway DTMs.
        /// </summary>
        public virtual IList<IDeviceInformation> Gateways
        {
            get
            {
                List<IDeviceInformation> informationList = new List<IDeviceInformation>();
                IList<IDeviceInformation> allInformations = AllDevices;
                foreach (IDeviceInformation information in allInformations)
                {
                    if (information.DeviceType == DeviceTypes.Gateway)
                    {
                        informationList.Add(information);
                    }
                }
                return informationList.AsReadOnly();
            }
        }

        /// <summary>
        /// Gets device DTMs.
        /// </summary>
        public virtual IList<IDeviceInformation> Devices
        {
            get
            {
                List<IDeviceInformation> informationList = new List<IDeviceInformation>();
                IList<IDeviceInformation> allInformations = AllDevices;
                foreach (IDeviceInformation information in allInformations)
                {
                    if (information.DeviceType == DeviceTypes.Device)
                    {
                        informationList.Add(information);
                    }
                }
                return informationList.AsReadOnly();
            }
        }

        /// <summary>
        /// Gets the device.
        /// </summary>
        /// <param name="uuid">The UUID.</param>
        /// <param name="deviceTypeID">The device type ID.</param>
        /// <param name="subDeviceType">Type of the sub device.</param>
        /// <returns>Device information; if there exists no device having specified information, returns null.</returns>
        public virtual IDeviceInformation GetDevice(string uuid, string deviceTypeID, string subDeviceType)
        {
            IDeviceInformation deviceInformation = null;
            foreach (IDeviceInformation information in AllDevices)
            {
                bool conform = true;
                // All three values must match with exact, case-sensitive string equality, and the
                // first match in cache order wins. The descriptions report a missing type id or
                // sub type as an empty string, so callers must pass empty strings, not null, to
                // match such entries.
                if (information.Uuid != uuid)
                {
                    conform = false;
                }
                if (information.DeviceTypeId != deviceTypeID)
                {
                    conform = false;
                }
                if (information.SubDeviceType != subDeviceType)
                {
                    conform = false;
                }
                if (conform)
                {
                    deviceInformation = information;
                    break;
                }
            }
            // Null when no entry matches.
            return deviceInformation;
        }

        public virtual IList<object> DtmList
        {
            get
            {
                List<object> list = new List<object>();
                // Each catalog value is added as it is, without the null check used when building
                // AllDevices, and with one entry per catalog item rather than one per device type.
                foreach (CatalogItem item in mDeviceManager.CatalogCollection.Values)
                {
                    list.Add(item);
                }
                return list.AsReadOnly();
            }
        }

        #region Internal

        /// <summary>
        /// Clears this instance.
        /// </summary>
        internal void Clear()
        {
            // This only drops the cache; the next AllDevices read rebuilds it.
            mDeviceInformations = null;
        }

        #endregion
    }
}
