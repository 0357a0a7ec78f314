namespace Draviria.Integration
{
    using System;
    using Draviria.DeviceContainer;

    /// <summary>The DTM catalog of the device container and its update.</summary>
    public class DeviceContainerCatalog : IDeviceContainerCatalog
    {
        private readonly IDeviceManager mDeviceManager;
        private readonly DeviceCatalog mCatalog;
        private bool mCatalogUpdating;
        private short mCurrentPercent;

        public event EventHandler<CatalogUpdateProgressEventArgs> CatalogUpdateProgress;
        public event EventHandler CatalogUpdateFinished;

        public DeviceContainerCatalog(IDeviceManager deviceManager)
        {
            mDeviceManager = deviceManager;
            mCatalog = new DeviceCatalog(deviceManager);
        }

        public IDeviceCatalog Catalog
        {
            get { return mCatalog; }
        }

        public bool CatalogUpdating
        {
            get { return mCatalogUpdating; }
        }

        public short CatalogUpdatingProgressCurrentPercent
        {
            get { return mCurrentPercent; }
        }

        /// <summary>Scans the registered DTMs anew (the container writes its catalog cache) and lists them again.</summary>
        public void UpdateCatalog()
        {
            mCatalogUpdating = true;
            Progress(0, true);
            try
            {
                mDeviceManager.UpdateCatalog();
                mCatalog.Clear();
            }
            finally
            {
                mCatalogUpdating = false;
                Progress(100, false);
                EventHandler finished = CatalogUpdateFinished;
                if (finished != null)
                {
                    finished(this, EventArgs.Empty);
                }
            }
        }

        private void Progress(short percent, bool visible)
        {
            mCurrentPercent = percent;
            EventHandler<CatalogUpdateProgressEventArgs> handler = CatalogUpdateProgress;
            if (handler != null)
            {
                handler(this, new CatalogUpdateProgressEventArgs(Properties.DisplayNames.Scan, percent, visible));
            }
        }
    }
}
