using System;
using Syritia.ObjectStore;

namespace Draviria.Integration.Commands
{
    /// <summary>
    /// Command "デバイス順序の変更" in "ApplicationCommandManagers.conf".
    /// </summary>
    public class ChangeDeviceOrderCommand : CommandBase
    {
        private IConfiguration mConfiguration;
        private IDevice mDevice;
        private int mIndex;

        /// <summary>
        /// Initializes a new instance of the <see cref="ChangeDeviceOrderCommand"/> class.
        /// </summary>
        public ChangeDeviceOrderCommand(IObjectStore objectStore, IConfiguration configuration)
            : base(objectStore)
        {
            mConfiguration = configuration;
            // Device and Index must be set before the command runs; by default the device is null
            // and the index is 0.
            mDevice = null;
            mIndex = 0;
        }

        /// <summary>
        /// Gets the name of the command.
        /// </summary>
        public override string CommandName
        {
            get
            {
                return "ChangeDeviceOrder";
            }
        }

        /// <summary>
        /// Gets or sets the device.
        /// </summary>
        /// <value>The device.</value>
        public IDevice Device
        {
            get
            {
                return mDevice;
            }
            set
            {
                mDevice = value;
            }
        }

        /// <summary>
        /// Gets or sets the index.
        /// </summary>
        /// <value>The index.</value>
        public int Index
        {
            get
            {
                return mIndex;
            }
            set
            {
                mIndex = value;
            }
        }

        /// <summary>
        /// Executes the command.
        /// </summary>
        protected override void DoExecute()
        {
            // The configuration carries out the move; the target index uses the same meaning as
            // Channel.ChangeDeviceOrder, the position after removal.
            mConfiguration.ChangeDeviceOrder(mDevice, mIndex);
        }
    }
}
