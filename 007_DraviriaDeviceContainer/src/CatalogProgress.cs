namespace Draviria.DeviceContainer
{
    /// <summary>
    /// Progress of DeviceCatalog.InstallerUpdateCatalog in percent, read by the installer that
    /// passes it.
    /// </summary>
    public class CatalogProgress
    {
        public int prgval;
    }
}
