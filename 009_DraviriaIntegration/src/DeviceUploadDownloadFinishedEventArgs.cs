using System;

namespace Draviria.Integration
{
    /// <summary>
    /// アップロード・ダウンロード終了イベント引数
    /// </summary>
    public class DeviceUploadDownloadFinishedEventArgs : EventArgs
    {
        /// <summary>
        /// 機器情報
        /// </summary>
        private IDevice mDevice;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DeviceUploadDownloadFinishedEventArgs(IDevice device)
        {
            // The device is stored as given; a null device is not rejected here.
            mDevice = device;
        }

        /// <summary>
        /// 機器情報
        /// </summary>
        public IDevice Device
        {
            get { return mDevice; }
        }
    }
}
