/*
 * Event data listing the devices found by a scan. The constructor copies the given list, and the
 * property returns a read-only view of that copy, so later edits to the caller's list do not reach
 * handlers. Each ScanedDevice still has setters for its address, bus information and registration
 * flags, so those can change after the event is raised.
 */
using System;
using System.Collections.Generic;

namespace Draviria.Integration
{
    /// <summary>
    /// 機器スキャン終了イベント引数
    /// </summary>
    public class ScanFinishedEventArgs : EventArgs
    {
        /// <summary>
        /// スキャンした機器
        /// </summary>
        private List<ScanedDevice> mScanedDevices;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="scanedDevices">スキャンした機器リスト</param>
        public ScanFinishedEventArgs(IList<ScanedDevice> scanedDevices)
        {
            // A null list makes the List constructor throw ArgumentNullException.
            mScanedDevices = new List<ScanedDevice>(scanedDevices);
        }

        /// <summary>
        /// スキャンした機器
        /// </summary>
        public IList<ScanedDevice> ScanedDevice
        {
            // AsReadOnly wraps rather than copies, so Add or Remove on the result throws
            // NotSupportedException; the items themselves remain changeable.
            get { return mScanedDevices.AsReadOnly(); }
        }
    }

    /// <summary>
    /// スキャンした機器情報
    /// </summary>
    public class ScanedDevice
    {
        private string mChannelPath;
        private IDeviceInformation mDeviceInformation;
        private string mAddress;
        private string mBusInformation;

        private bool mRegistered;
        /// <summary>
        /// The constructor does not set this, so it stays false until assigned.
        /// </summary>
        private bool mCanRegister;

        public ScanedDevice(string channelPath, IDeviceInformation deviceInformation,string address, string businfo)
        {
            mChannelPath = channelPath;
            this.mDeviceInformation = deviceInformation;
            this.mAddress = address;
            this.mBusInformation = businfo;
            this.mRegistered = false;
        }

        /// <summary>
        /// チャネルパス
        /// </summary>
        public string ChannelPath
        {
            get { return this.mChannelPath; }
        }

        /// <summary>
        /// 機器情報
        /// </summary>
        public IDeviceInformation DeviceInformation
        {
            get { return this.mDeviceInformation; }
        }

        /// <summary>
        /// アドレス
        /// </summary>
        public string Address
        {
            get { return this.mAddress; }
            set { this.mAddress = value; }
        }

        /// <summary>
        /// Starts as the bus information passed to the constructor and can be replaced afterwards.
        /// </summary>
        public string BusInformation
        {
            get { return this.mBusInformation; }
            set { this.mBusInformation = value; }
        }

        /// <summary>
        /// 登録済み
        /// </summary>
        public bool Registered
        {
            get { return this.mRegistered; }
            set { this.mRegistered = value; }
        }

        /// <summary>
        /// 登録可能
        /// </summary>
        public bool CanRegister
        {
            get { return this.mCanRegister; }
            set { this.mCanRegister = value; }
        }
    }
}
