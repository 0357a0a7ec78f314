using Syritia.ObjectStore;

namespace Draviria.Integration.Commands
{
    /// <summary>
    /// Command for DeleteMonitor.
    /// </summary>
    public class DeleteMonitorCommand : Syritia.ObjectStore.CommandBase
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="objectStore">ObjectStore</param>
        /// <param name="monitorManager">monitorManager</param>
        public DeleteMonitorCommand(
            IObjectStore objectStore,
            IMonitorManager monitorManager)
            : base(objectStore)
        {
            mMonitorManager = monitorManager;
        }

        /// <summary>
        /// CommandName
        /// </summary>
        public override string CommandName
        {
            get { return "DeleteMonitor"; }
        }

        /// <summary>Getting and setting Deleting monitor.</summary>
        /// <value>monitor</value>
        public IMonitor DeleteMonitor
        {
            // Must be set before executing; a null monitor is passed to DeleteMonitor as is.
            get
            {
                return mMonitor;
            }

            set
            {
                mMonitor = value;
            }
        }

        /// <summary>
        /// Executes the Command.
        /// </summary>
        protected override void DoExecute()
        {
            // Deletes both the in-memory monitor and its stored data, and raises MonitorChanged
            // through the manager.
            mMonitorManager.DeleteMonitor(mMonitor);
        }

        #region members
        /// <summary>
        /// MonitorManager.
        /// </summary>
        private IMonitorManager mMonitorManager;
        /// <summary>
        /// Monitor.
        /// </summary>
        private IMonitor mMonitor;
        #endregion
    }
}
