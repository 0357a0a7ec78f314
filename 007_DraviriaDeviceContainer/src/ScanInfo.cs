using Draviria.DeviceSchema;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// One device found by a bus scan, with the catalog DTM (Clsid, DeviceType) that fits it;
    /// both are empty when no catalog entry fits.
    /// </summary>
    public class ScanInfo
    {
        public string Clsid;
        public Fdt_DtmDeviceType DeviceType;
        public uint ManufacturerId;
        public uint DeviceTypeId;
        public string SubDeviceType;
        public string BusAddress;
        public string BusInformation;
    }
}
