/*
 * Keeps an in-memory list of Monitor wrappers in step with the monitor collection data stored
 * under the working project of the object store. It raises MonitorChanged when that list is
 * rebuilt, grown or shrunk. Services are fetched lazily from the component site. The object store
 * yields the working project and the domain object manager, which creates new IMonitorData and
 * IMonitorItemData objects. The device container configuration yields the device manager handed to
 * ProcessObserver. ConstructMonitor rebuilds the list from stored data, while AddNewMonitor and
 * DeleteMonitor change the stored collection and the list together.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;

using Draviria.IntegrationDomain;
using Draviria.DeviceContainer;
using Draviria.Integration.Properties;

namespace Draviria.Integration
{
    /// <summary>
    /// Implementation of IMonitorManagerDomain by component.
    /// </summary>
    public class MonitorManager : SyritiaComponent, IMonitorManager
    {
        #region Private Data Members

        /// <summary>
        /// Read only by IsAllowedToAddMonitor: with 10, adding is reported as allowed while the
        /// list holds 0 to 9 monitors.
        /// </summary>
        private const int MONITOR_COUNT_MAX = 10;

        /// <summary>
        /// <see cref="IMonitor"/> list instance.
        /// </summary>
        private List<IMonitor> mMonitors;

        /// <summary>
        /// <see cref="Syritia.ObjectStore.IObjectStore"/> instance.
        /// </summary>
        private IObjectStore mObjectStore;

        /// <summary>
        /// <see cref="IDeviceContainerConfiguration"/> instance.
        /// </summary>
        private IDeviceContainerConfiguration mDeviceContainerConfiguration;

        #endregion

        #region Public Events

        // Monitor changed.
        public event EventHandler MonitorChanged;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public MonitorManager()
        {
            // The list starts empty and is filled only by ConstructMonitor and AddNewMonitor, so
            // Monitors stays empty until one of them runs.
            mMonitors = new List<IMonitor>();
        }

        #endregion

        #region SyritiaComponent Members
        /// <summary>
        /// Initialize
        /// </summary>
        public override void Initialize()
        {
            // Each of the four lifecycle handlers subscribed here only writes a trace entry; none
            // of them changes monitor state.
            try
            {
                ComponentFramework.StartupCompleting +=
                    new EventHandler(ComponentFramework_StartupCompleting);
                ComponentFramework.StartupCompleted +=
                    new EventHandler(ComponentFramework_StartupCompleted);
                ComponentFramework.Terminating +=
                    new System.ComponentModel.CancelEventHandler(
                            ComponentFramework_Terminating);
                ComponentFramework.Terminated +=
                    new EventHandler(ComponentFramework_Terminated);
            }
            catch (Exception e)
            {
                // A failure while subscribing is traced and shown to the user instead of being
                // rethrown, so Initialize still returns normally.
                Tracing.TraceEventError(0, e.Message);

                // メッセージボックスを表示
                string title = CommonResources.GetApplicationName(Site);
                System.Windows.Forms.MessageBox.Show(
                            e.Message, title,
                            System.Windows.Forms.MessageBoxButtons.OK,
                            System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        #endregion

        #region IMonitorManagerDomain members

        /// <summary>
        /// Getting <see cref="IMonitorCollectionData"/>instance.
        /// </summary>
        protected IMonitorCollectionData MonitorManagerData
        {
            get
            {
                // The null-conditional chain turns a missing object store, solution or working
                // project into a null result.
                IProject project = ObjectStore?.Solution?.WorkingProject;
                if (project == null)
                {
                    return null;
                }
                else
                {
                    IMonitorCollectionData monData = null;
                    // The result is the first project child that implements
                    // IMonitorCollectionData. Each miss sets monData back to null through the as
                    // cast, so it is still null after the loop when no child matches.
                    foreach (IObject obj in project.Children)
                    {
                        monData = obj as IMonitorCollectionData;
                        if (monData != null)
                        {
                            // find
                            break;
                        }
                    }

                    return monData;
                }
            }
        }

        /// <summary>Getting monitor list.</summary>
        /// <value>Monitor list.</value>
        public virtual IList<IMonitor> Monitors
        {
            get
            {
                // A read-only wrapper over the live list, so callers see later additions and
                // removals but cannot change the list through it.
                return mMonitors.AsReadOnly();
            }
        }

        /// <summary>Getting allowed state of adding new monitors.</summary>
        /// <value><c>True</c> if allowed,<c>false</c> otherwise.</value>
        public virtual bool IsAllowedToAddMonitor
        {
            get
            {
                // AddNewMonitor does not test this flag itself; it only reports the count against
                // the limit.
                return (mMonitors.Count < MONITOR_COUNT_MAX);
            }
        }

        /// <summary>Creating monitor list.</summary>
        public virtual void ConstructMonitor()
        {
            IMonitorCollectionData monitorManagerData = MonitorManagerData;

            // release monitors
            ReleaseMonitor();

            // The list has already been cleared at this point, so without a working project
            // Monitors ends up empty and MonitorChanged is not raised.
            if (monitorManagerData != null)
            {
                // construct monitors
                foreach (IMonitorData monitorData in MonitorCollectionData.Items)
                {
                    // Each stored IMonitorData gets a new Monitor wrapper bound to this
                    // component's Site.
                    var monitor = new Monitor(monitorData, Site);
                    mMonitors.Add(monitor);
                }
                // Raised once after the whole list is rebuilt, not once per monitor.
                OnMonitorChanged();
            }
        }

        /// <summary>Releasing monitor.</summary>
        public virtual void ReleaseMonitor()
        {
            // Only the in-memory wrappers are dropped; the stored collection is left as it is and
            // no MonitorChanged is raised.
            mMonitors.Clear();
        }

        /// <summary>Adding new monitor to the monitor manager.</summary>
        /// <param name="monitorType">Monitor type.</param>
        /// <param name="interval">Monitor update interval.</param>
        /// <param name="displayTimeSpan">Monitor display time span.</param>
        /// <returns>Created monitor.</returns>
        public virtual IMonitor AddNewMonitor(
                    MonitorTypes monitorType, int interval, int displayTimeSpan)
        {
            // All three checks below run before anything is changed, so a thrown
            // InvalidOperationException leaves both the stored collection and the list as they
            // were.
            IMonitorCollectionData monitorManagerData = MonitorCollectionData;
            if (monitorManagerData == null)
            {
                // null
                string message = Messages.NoMonitorCollectionData;

                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }

            IDomainObjectManager domainObjectManager = DomainObjectManager;
            if (domainObjectManager == null)
            {
                // null
                string message = Messages.DomainObjectManagerIsNotAvailable;

                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }

            // create parameter data
            IMonitorData monitorData =
                (IMonitorData)domainObjectManager.CreateDomainObject(
                            typeof(IMonitorData));

            if (monitorData == null)
            {
                string message = Messages.CreatingMonitorDataFailed;
                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }

            // The name is the collection's display name plus the first free "(n)" suffix among
            // current monitors; for example, collection name "Monitor" with "Monitor(1)" already
            // present gives "Monitor(2)".
            monitorData.DisplayName =
                GetUniqueMonitorName(monitorManagerData.DisplayName);
            monitorData.MonitorType = monitorType;
            monitorData.Interval = interval;
            monitorData.DisplayTimeSpan = displayTimeSpan;

            // add
            monitorManagerData.Items.Add(monitorData);

            // The wrapper is appended only after its data is in the stored collection, so the two
            // change together and MonitorChanged then fires once.
            Monitor monitor = new Monitor(monitorData, Site);
            mMonitors.Add(monitor);

            OnMonitorChanged();

            return monitor;
        }

        /// <summary>Adding new monitor item to the monitor.</summary>
        /// <param name="monitor">Monitor.</param>
        /// <param name="monitorParameterInfo">Monitor parameter information.</param>
        /// <returns>Created monitor item.</returns>
        public virtual IMonitorItem AddNewMonitorItem(
                    IMonitor monitor, IMonitorParameterInfo monitorParameterInfo)
        {
            // Unlike AddNewMonitor, no collection lookup is needed here, because the item data is
            // attached only through monitor.AddItem.
            IDomainObjectManager domainObjectManager = DomainObjectManager;
            if (domainObjectManager == null)
            {
                // null
                string message = Messages.DomainObjectManagerIsNotAvailable;

                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }

            // create monitor item data
            IMonitorItemData monitorItemData =
                (IMonitorItemData)domainObjectManager.CreateDomainObject(
                            typeof(IMonitorItemData));

            if (monitorItemData == null)
            {
                string message = Messages.CreatingMonitorItemDataFailed;
                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }

            // Values are copied once from monitorParameterInfo, whose Device and Parameter must be
            // non-null. Later reassignments on that info object do not reach the item.
            monitorItemData.DeviceName = monitorParameterInfo.Device.DisplayName;
            monitorItemData.ParameterId = monitorParameterInfo.Parameter.Id;
            monitorItemData.TransformCoefficient =
                monitorParameterInfo.TransformCoefficient;
            monitorItemData.DisplayUnit = monitorParameterInfo.DisplayUnit;
            monitorItemData.DisplayColor = monitorParameterInfo.DisplayColor;
            monitorItemData.MinValue = monitorParameterInfo.MinValue;
            monitorItemData.MaxValue = monitorParameterInfo.MaxValue;
            monitorItemData.Offset = monitorParameterInfo.Offset;

            IMonitorItem monitorItem = new MonitorItem(monitorItemData);
            // No MonitorChanged is raised for item changes; only reloading, adding and deleting
            // monitors raise it.
            monitor.AddItem(monitorItem);

            return monitorItem;
        }

        /// <summary>Delete all monitor items.</summary>
        /// <param name="monitor">Monitor.</param>
        public virtual void DeleteAllMonitorItems(IMonitor monitor)
        {
            // Handled entirely by the monitor; this manager's list and event are untouched.
            monitor.DeleteAllItems();
        }

        /// <summary>Deleting monitor from the monitor manager.</summary>
        /// <param name="monitor">Delete monitor.</param>
        public virtual void DeleteMonitor(IMonitor monitor)
        {
            // The wrapper leaves the in-memory list before the collection check, so if no
            // collection data is found, the monitor is already gone from Monitors when the
            // exception is thrown.
            mMonitors.Remove(monitor);

            IMonitorCollectionData monitorManagerData = MonitorCollectionData;
            if (monitorManagerData == null)
            {
                // null
                string message = Messages.NoMonitorCollectionData;

                Tracing.TraceEventError(0, message);
                throw new InvalidOperationException(message);
            }

            // The stored entry is reached through the monitor's MonitorData, which must be an
            // IMonitorData or the cast throws InvalidCastException.
            monitorManagerData.Items.Remove((IMonitorData)monitor.MonitorData);

            OnMonitorChanged();
        }

        /// <summary>
        /// Builds a new ProcessObserver on every call, bound to the device manager and to
        /// invokeControl. Unlike the other failures in this class, this one is thrown without a
        /// trace entry.
        /// </summary>
        public IProcessObserver GetProcessObserver(System.Windows.Forms.Control invokeControl)
        {
            var deviceManager = DeviceManager;
            if (deviceManager == null)
            {
                throw new InvalidOperationException(Messages.DeviceManagerIsNotAvailable);
            }
            return new ProcessObserver(deviceManager, invokeControl);
        }

        #endregion

        #region Event handler

        /// <summary>
        /// ComponentFramework.StartupCompleting
        /// </summary>
        private void ComponentFramework_StartupCompleting(
                                            object sender, EventArgs e)
        {
            // This handler, like the other three lifecycle handlers, only traces the event name.
            Tracing.TraceEventInformation(0, "StartupCompleting");
        }

        /// <summary>
        /// ComponentFramework.StartupCompleted
        /// </summary>
        private void ComponentFramework_StartupCompleted(
                                            object sender, EventArgs e)
        {
            Tracing.TraceEventInformation(0, "StartupCompleted");
        }

        /// <summary>
        /// ComponentFramework.Terminating
        /// </summary>
        private void ComponentFramework_Terminating(
                                            object sender,
                                            System.ComponentModel.CancelEventArgs e)
        {
            Tracing.TraceEventInformation(0, "Terminating");
        }

        /// <summary>
        /// ComponentFramework.Terminated
        /// </summary>
        private void ComponentFramework_Terminated(
                                            object sender, EventArgs e)
        {
            Tracing.TraceEventInformation(0, "Terminated");
        }

        #endregion

        #region Private, Protected Properties

        /// <summary>Getting <see cref="IObjectStore"/> instance.</summary>
        /// <value><see cref="IObjectStore"/> instance, Otherwise
        /// <c>null</c>.</value>
        protected IObjectStore ObjectStore
        {
            get
            {
                // The service is looked up on first use and cached; a null result is not cached,
                // so the service is requested again on the next access.
                if (mObjectStore == null)
                {
                    mObjectStore =
                        (IObjectStore)GetService(typeof(IObjectStore));
                }
                return mObjectStore;
            }
        }

        /// <summary>Getting <see cref="IDeviceContainerConfiguration"/> instance.</summary>
        /// <value><see cref="IDeviceContainerConfiguration"/> instance, Otherwise
        /// <c>null</c>.</value>
        protected IDeviceContainerConfiguration DeviceContainerConfiguration
        {
            get
            {
                // Cached the same way as the object store: it is fetched once it is available and
                // retried while GetService returns null.
                if (mDeviceContainerConfiguration == null)
                {
                    mDeviceContainerConfiguration =
                        (IDeviceContainerConfiguration)
                                GetService(typeof(IDeviceContainerConfiguration));
                }
                return mDeviceContainerConfiguration;
            }
        }

        /// <summary>Getting <see cref="IDeviceManager"/> instance.</summary>
        /// <value><see cref="IDeviceManager"/> instance, Otherwise
        /// <c>null</c>.</value>
        protected IDeviceManager DeviceManager
        {
            get
            {
                // Not cached itself; each access goes through the cached configuration and yields
                // null when that service or its device manager is missing.
                return DeviceContainerConfiguration?.DeviceManager;
            }
        }

        /// <summary>Getting <see cref="IDomainObjectManager"/> instance.</summary>
        /// <value><see cref="IDomainObjectManager"/> instance, Otherwise
        /// <c>null</c>.</value>
        protected IDomainObjectManager DomainObjectManager
        {
            get
            {
                // Null when the object store service is unavailable, which AddNewMonitor and
                // AddNewMonitorItem turn into an InvalidOperationException.
                return ObjectStore?.DomainObjectManager;
            }
        }

        /// <summary>Getting <see cref="IMonitorCollectionData"/>instance.</summary>
        protected IMonitorCollectionData MonitorCollectionData
        {
            get
            {
                // Same lookup as MonitorManagerData: the first working-project child that
                // implements IMonitorCollectionData, or null. AddNewMonitor, DeleteMonitor and the
                // ConstructMonitor loop read this property.
                IProject project = ObjectStore?.Solution?.WorkingProject;
                if (project == null)
                {
                    return null;
                }
                else
                {
                    IMonitorCollectionData monData = null;
                    foreach (IObject obj in project.Children)
                    {
                        monData = obj as IMonitorCollectionData;
                        if (monData != null)
                        {
                            // find
                            break;
                        }
                    }

                    return monData;
                }
            }
        }

        /// <summary>Get unique monitor display name.</summary>
        /// <param name="defaultName">Deafult name</param>
        /// <returns>Unique name.</returns>
        private string GetUniqueMonitorName(string defaultName)
        {
            // Numbering always starts at 1, so the bare default name is never returned; with
            // "Monitor(1)" and "Monitor(2)" present, the loop returns "Monitor(3)". Only monitors
            // in the in-memory list are checked.
            int sequence = 1;
            // The invariant culture keeps the suffix in plain digits whatever the current culture
            // is.
            string retName = defaultName + "(" +
                        sequence.ToString(CultureInfo.InvariantCulture) + ")";

            var existMonitor = GetMonitorByMonitorName(retName);

            while (existMonitor != null)
            {
                sequence++;
                retName = defaultName + "(" +
                        sequence.ToString(CultureInfo.InvariantCulture) + ")";
                existMonitor = GetMonitorByMonitorName(retName);
            }
            return retName;
        }

        /// <summary>Search monitor by monitor name.</summary>
        /// <param name="monitorName">Monitor name</param>
        /// <returns>Finded monitor.</returns>
        private IMonitor GetMonitorByMonitorName(string monitorName)
        {
            IMonitor retMonitor = null;

            // The comparison is case-sensitive and ordinal; the first monitor with exactly this
            // display name is returned, or null if none has it.
            foreach (var monitor in Monitors)
            {
                if (monitorName == monitor.DisplayName)
                {
                    retMonitor = monitor;
                    break;
                }
            }
            return retMonitor;
        }

        /// <summary>
        /// <see cref="MonitorChanged"/> event raise.
        /// </summary>
        protected void OnMonitorChanged()
        {
            // Does nothing when there are no subscribers; otherwise handlers run synchronously on
            // the calling thread with fresh EventArgs.
            MonitorChanged?.Invoke(this, new EventArgs());
        }

        #endregion
    }
}
