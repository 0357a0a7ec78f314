using System;
using System.Collections.Generic;
using Draviria.DeviceSchema;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// One DTM of the catalog: its class (Uuid, ProgId, Assembly from the registry) and its
    /// information document. Kept in DeviceCatalog.bin by BinaryFormatter.
    /// </summary>
    [Serializable]
    public class CatalogItem
    {
        private string uuid;
        private string progId;
        private string assembly;
        private DTMInformationSchema information = new DTMInformationSchema();

        public string Uuid
        {
            get { return this.uuid; }
            set { this.uuid = value; }
        }

        public string ProgId
        {
            get { return this.progId; }
            set { this.progId = value; }
        }

        public string Assembly
        {
            get { return this.assembly; }
            set { this.assembly = value; }
        }

        public DTMInformationSchema Information
        {
            get { return this.information; }
        }

        /// <summary>
        /// Reads the DTM's IDtmInformation document.
        /// </summary>
        public void Deserialize(string infoXml)
        {
            DTMInformationSchema newInformation = new DTMInformationSchema();
            newInformation.Deserialize(infoXml);
            this.information = newInformation;
        }

        private DTMInformationSchemaDtmInfo DtmInfo
        {
            get { return ((DTMInformationSchemaFDT)this.information.Items[0]).DtmInfo; }
        }

        public DTMInformationSchemaFDTVersion FdtVersion
        {
            get { return this.DtmInfo.FDTVersion[0]; }
        }

        public Fdt_VersionInformation DtmVersion
        {
            get { return this.DtmInfo.VersionInformation[0]; }
        }

        public IEnumerable<Fdt_DtmDeviceType> DeviceTypes
        {
            get
            {
                List<Fdt_DtmDeviceType> list = new List<Fdt_DtmDeviceType>();
                foreach (DTMInformationSchemaDtmDeviceTypes types in this.DtmInfo.DtmDeviceTypes)
                {
                    list.AddRange(types.DtmDeviceType);
                }
                return list;
            }
        }

        public IEnumerable<Fdt_BusCategory> Buses
        {
            get
            {
                List<Fdt_BusCategory> list = new List<Fdt_BusCategory>();
                foreach (Fdt_DtmDeviceType deviceType in this.DeviceTypes)
                {
                    foreach (Fdt_BusCategories categories in deviceType.BusCategories)
                    {
                        list.AddRange(categories.BusCategory);
                    }
                }
                return list;
            }
        }

        /// <summary>
        /// The bus category uuids of all device types.
        /// </summary>
        public ICollection<string> Protocols
        {
            get
            {
                List<string> list = new List<string>();
                foreach (Fdt_BusCategory bus in this.Buses)
                {
                    list.Add(bus.busCategory);
                }
                return list;
            }
        }

        /// <summary>
        /// The kind of each device type, in the order of DeviceTypes: "Device" when a bus category
        /// requires communication from a parent (or has no entry), "Gateway" when it also provides one, and
        /// "Communication" when none requires it (such a DTM may sit at the root).
        /// </summary>
        public string[] DtmType
        {
            get
            {
                List<string> list = new List<string>();
                foreach (Fdt_DtmDeviceType deviceType in this.DeviceTypes)
                {
                    bool required = false, provided = false;
                    foreach (Fdt_BusCategories categories in deviceType.BusCategories)
                    {
                        foreach (Fdt_BusCategory bus in categories.BusCategory)
                        {
                            // As in NetworkTopology.CheckProtocolMatching, no entry counts as required.
                            if (bus.CommunicationTypeEntry.Length == 0) { required = true; }
                            foreach (Fdt_CommunicationTypeEntry entry in bus.CommunicationTypeEntry)
                            {
                                if (entry.communicationType == "required") { required = true; }
                                if (entry.communicationType == "provided") { provided = true; }
                            }
                        }
                    }
                    list.Add(!required ? "Communication" : (provided ? "Gateway" : "Device"));
                }
                return list.ToArray();
            }
        }

        public CatalogItem Clone()
        {
            CatalogItem item = (CatalogItem)this.MemberwiseClone();
            item.information = new DTMInformationSchema();
            this.information.CopyTo(item.information);
            return item;
        }
    }
}
