using System;

namespace Draviria.Integration
{
    /// <summary>
    /// オンライン状態変更イベント引数
    /// </summary>
    public class OnlineStatusChangedEventArgs : EventArgs
    {
        /// <summary>
        /// 機器情報
        /// </summary>
        private IDevice mDevice;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public OnlineStatusChangedEventArgs(IDevice device)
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
