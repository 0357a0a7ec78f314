/*
 * Wraps one persisted device data object together with the DTM tool that the device container
 * configuration registers for it, and exposes the device's name, channels, parameters, functions
 * and user templates. The constructor resolves services, registers the tool, finds the parent
 * channel and fills in missing channel, parameter list, program and template data before it builds
 * Channel wrappers. Parameter writes go through the parameter objects into the tool's schema, are
 * pushed with SetParams, are retried through a shared counter and are then saved as private data
 * in a transaction. Upload and download notifications drive the progress fields, the parameter
 * queues, a one-shot timer and a cache of current values, and NotifyError feeds the names of
 * failed download parameters between the start and finish notifications.
 */
namespace Draviria.Integration {
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Threading;
    using System.ComponentModel;
    using Syritia.ObjectStore;
    using Syritia.ObjectStore.DomainObjects;
    using Draviria.DeviceSchema;
    using Draviria.DeviceContainer;
    using Draviria.DtmCustomInterface;
    using Draviria.IntegrationDomain;
    using Jigfdt.Fdt100;

    using ParameterPath = System.String;
    using ParameterValue = System.String;

    /// <summary>
    /// A constructed Device always has a tool and device information, because the constructor
    /// throws whenever the tool yields no system tag, so the later null checks on the tool never
    /// fire after construction. Disposal releases only the progress timer and the transaction
    /// domain this object created.
    /// </summary>
    public class Device : System.IDisposable, IDevice {
        /// <summary>
        /// Markers around the attribute header at the start of a DTM error message. NotifyError
        /// reads only the text between the leading start marker and the first end marker, and it
        /// ignores messages that lack either one.
        /// </summary>
        internal const string MessageHeaderStart = "{{{";
        internal const string MessageHeaderEnd = "}}}";
        /// <summary>
        /// Attribute prefix whose value is the name of a parameter whose download failed;
        /// NotifyError collects each such name into the download error list.
        /// </summary>
        internal const string MessageAttrDLParam = "DLParam=";
        /// <summary>
        /// Attribute prefixes whose value, Positive or Negative, sets the logic flags that
        /// DownloadErrorParameterCheck compares against the error list when the current-value cache
        /// is updated.
        /// </summary>
        internal const string MessageAttrLogicDLParamsS = "LogicDLParamsS=";
        internal const string MessageAttrLogicDLParamsF = "LogicDLParamsF=";

		// private fields
		private string mSystemTag;
        /// <summary>
        /// Persisted domain object holding the name, description, channel data, private data and
        /// templates; every name or description change is written straight into it.
        /// </summary>
        private IDeviceData mDeviceData;
		private IServiceProvider mServiceProvider;
        private IDeviceInformation mDeviceInformation;
        /// <summary>
        /// DTM tool registered in the constructor; it supplies the parameter and function schemas,
        /// the online state and the private data, and it receives SetParams calls.
        /// </summary>
        private IDeviceTool mDeviceTool;
        /// <summary>
        /// Parent channel, given directly or looked up through the parent device; it stays null
        /// only for a device created with neither a parent device nor a parent channel.
        /// </summary>
        private IChannel mParent;
        private List<IChannel> mChannels;
        /// <summary>
        /// Schema most recently fetched from the tool by ParameterList or DeviceTypeInformation.
        /// The SetParameter family sends this object back to the tool, so it must be the schema
        /// that the edited parameter objects were built from.
        /// </summary>
        private DTMParameterSchema mParameters;
        /// <summary>
        /// Lazily built view of the exported variables; it is set to null after every write and on
        /// parameter change notifications so that the next access rebuilds it from the tool.
        /// </summary>
        private IParameterList mParameterList;
		/// <summary>
		/// Cache of parameter path to the value last known to be in the device. It is filled from
		/// the parameter list at first build, patched after downloads, partly or wholly cleared
		/// after uploads, and handed to each new ParameterList.
		/// </summary>
		private IDictionary<ParameterPath, ParameterValue> mParameterCurrentValues;
		private DeviceStatusTypes mStatus;
		/// <summary>
		/// Transfer ids: a non-null value, including the empty string that the timer-driven start
		/// overloads set, marks that transfer as in progress until the matching finish or cancel
		/// call sets it back to null.
		/// </summary>
		private string mDownloadId;
        private string mUploadId;
		private string mCompareId;
		/// <summary>
		/// Parameter queues for per-parameter transfers. In single-select mode each finish call
		/// consumes the head of the queue; in multi-select mode one finish call completes the whole
		/// queue.
		/// </summary>
		private List<IParameter> mDownloadParameters;
        private List<IParameter> mUploadParameters;
        /// <summary>
        /// Parameter names reported through DLParam attributes since the last download start; it is
        /// cleared by each NotifyDownloadStart overload.
        /// </summary>
        private List<string> mDownloadErrorParameters;
        /// <summary>
        /// Logic flags set by NotifyError and reset to false and true at every download start; the
        /// S flag is the one read on the success path of the cache update.
        /// </summary>
        private bool mLogicDLParamS;
        private bool mLogicDLParamF;
        private string mProgressTitle = string.Empty;
        private short mProgressCurrentPercent;
		private bool mProgressVisible;
		private ProgressResultTypes mProgressResult;
		/// <summary>
		/// One-shot timer that polls transfer progress. It is created by the timer-taking start
		/// overloads, re-armed after each partial finish and disposed when a queue empties, on
		/// cancel or on Dispose.
		/// </summary>
		private System.Threading.Timer mUploadDownloadTimer;
		private IObjectStore mObjectStore;
		/// <summary>
		/// Transaction domain owned by this device, created on first need and reused for every
		/// private data save that is not already inside an active transaction.
		/// </summary>
		private ITransactionDomain mTransactionDomain;
		private bool mDisposed;
		/// <summary>
		/// Nesting depth of the retry recursion shared by SetParameter, SetParameterEx and
		/// SetComment. It is zero between top-level calls, because every exit path resets it.
		/// </summary>
		private int retryCountForSetParameter = 0;
        private bool mUserOperationLock = false;
        private bool mIsDownloadInProgress = false;
		private bool mIsUploadInProgress = false;
		private bool mProgressEnd;

		/// <summary>
		/// Raised by OnPropertyChanged with the changed property's name; DisplayName, Description
		/// and OperationLock are the names raised in this class.
		/// </summary>
		public event EventHandler<PropertyChangedEventArgs> PropertyChanged;

		/// <summary>
		/// Raised with ParameterChangeType.Value when NotifyParameterChanged runs outside an
		/// upload, which includes the end of an upload.
		/// </summary>
		public event EventHandler<ParameterChangedEventArgs> ParameterChanged;

		/// <summary>
		/// Raised only by NotifyFunctionChanged, with empty event arguments.
		/// </summary>
		public event EventHandler<EventArgs> FunctionChanged;

		#region Public Constructor/Destructor
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="deviceData">device data object.</param>
		/// <param name="serviceProvider">service provider.</param>
		/// <param name="parentDevice">Parent device.</param>
		/// <param name="parentChannel">Parent channel.</param>
		/// <param name="deviceInfo">deviceInformation object for this device.</param>
		public Device(IDeviceData deviceData, IServiceProvider serviceProvider, IDevice parentDevice, IChannel parentChannel, IDeviceInformation deviceInfo)
        {
            // Fields are set before any service lookup, so the throw paths below leave a partly
            // initialised object that the caller never receives.
            this.mDeviceData = deviceData;
            this.mServiceProvider = serviceProvider;
            this.mParent = parentChannel;
            // Status stays None until a caller reports a new one through UpdateStatus.
            this.mStatus = DeviceStatusTypes.None;
            this.mDownloadParameters = new List<IParameter>();
            this.mUploadParameters = new List<IParameter>();
            this.mDownloadErrorParameters = new List<string>();
            this.mLogicDLParamS = false;
            // Same initial pair as the reset done at every download start: S false and F true.
            this.mLogicDLParamF = true;
			this.mProgressResult = ProgressResultTypes.Succeeded;
			this.retryCountForSetParameter = 0;
            
			// get DeviceContainerConfiguration
			IDeviceContainerConfiguration deviceContainerConfiguration = (IDeviceContainerConfiguration)serviceProvider.GetService(typeof(IDeviceContainerConfiguration));
			if (deviceContainerConfiguration == null) {
				string message = Properties.Messages.DeviceContainerConfigurationIsNotAvailable;
				Tracing.TraceEventError(0, message);
				throw new System.InvalidOperationException(message);
			}

			// find DeviceCatalog
			IDeviceContainerCatalog deviceContainerCatalog = (IDeviceContainerCatalog)serviceProvider.GetService(typeof(IDeviceContainerCatalog));
			if (deviceContainerCatalog == null) {
				string message = Properties.Messages.DeviceContainerCatalogIsNotAvailable;
				Tracing.TraceEventError(0, message);
				throw new System.InvalidOperationException(message);
			}
			// The catalog is needed only when no device information is passed in, but its absence
			// aborts construction in every case.
			IDeviceCatalog deviceCatalog = deviceContainerCatalog.Catalog;
			if (deviceCatalog == null) {
				string message = Properties.Messages.NoDeviceCatalog;
				Tracing.TraceEventError(0, message);
				throw new System.InvalidOperationException(message);
            }

			// find object store and manager
			IObjectStore objectStore = this.ObjectStore;
			if (objectStore == null) {
				string message = Properties.Messages.ObjectStoreIsNotAvailable;
				Tracing.TraceEventError(0, message);
				throw new System.InvalidOperationException(message);
			}
			// The domain object manager creates every channel, parameter list, program and
			// template collection object added below.
			IDomainObjectManager objectManager = objectStore.DomainObjectManager;
			if (objectManager == null) {
				string message = Properties.Messages.DomainObjectManagerIsNotAvailable;
				Tracing.TraceEventError(0, message);
				throw new System.InvalidOperationException(message);
			}

			// find device information by device key
			if (deviceInfo != null) {
				this.mDeviceInformation = deviceInfo;
			} else {
				foreach (IDeviceInformation info in deviceCatalog.AllDevices) {
					if (string.CompareOrdinal(info.DeviceKey, this.mDeviceData.DeviceKey) == 0) {
						this.mDeviceInformation = info;
						break;
					}
				}
			}

	        // add dtm, must execute after device information found
			object privateData = deviceData.DtmPrivateData;
			// Passing the persisted private data lets the tool restore its state; null private
			// data means a new device, whose fresh private data is saved further down.
			this.mDeviceTool = this.mDeviceInformation == null ? null : deviceContainerConfiguration.AddDevice(this.mDeviceInformation, parentDevice, parentChannel, privateData);
			// An empty system tag is treated the same as a missing tool, so both end in the throw
			// below.
			this.mSystemTag = this.mDeviceTool == null ? string.Empty : this.mDeviceTool.SystemTag;
			if (string.IsNullOrEmpty(this.mSystemTag)) {
				// The message names the device only when private data existed, that is, when an
				// already saved device failed to load.
				string message = privateData == null ? Properties.Messages.AddingDeviceFailed : string.Format(Properties.Messages.AddingSpecifiedDeviceFailed, deviceData.DisplayName);
				Tracing.TraceEventError(0, message);
				throw new System.InvalidOperationException(message);
			}

            // find parent channel
            if (parentDevice != null) {
                if (this.mParent == null) {
                    string parentChannelTag = deviceContainerConfiguration.GetParentChannelTag(this.mSystemTag, parentDevice.SystemTag);
                    foreach (IChannel channel in parentDevice.Channels) {
                        if (channel.ChannelTag == parentChannelTag) {
                            this.mParent = channel;
                        }
                    }
                }
                if (this.mParent == null) {
                    string message = privateData == null ? Properties.Messages.AddingDeviceFailed : string.Format(Properties.Messages.AddingSpecifiedDeviceFailed, deviceData.DisplayName);
                    Tracing.TraceEventError(0, message);
                    throw new System.InvalidOperationException(message);
                }
            }

			// create channel data object
            if (this.mDeviceTool != null && privateData == null) {
				// save DTM private data into device data
				this.SaveDtmPrivateData();
			}
			// Starts from every channel tag the tool reports and removes each tag already present
			// in the device data; List.Remove drops one occurrence per data channel, and what is
			// left becomes new channel data objects.
			List<string> dtmChannels;
            if (this.mDeviceTool == null) {
                dtmChannels = new List<string>();
            } else {
                dtmChannels = new List<string>(this.mDeviceTool.DtmChannels.Keys);
            }
            foreach (IChannelData channelData in this.mDeviceData.Channels) {
				dtmChannels.Remove(channelData.ChannelTag);
			}
			foreach (string channelTag in dtmChannels) {
				IChannelData channelData = (IChannelData)objectManager.CreateDomainObject(typeof(IChannelData));
				channelData.ChannelTag = channelTag;
				// A new channel's display name is its tag, with a numeric suffix when another
				// channel already uses that name.
				channelData.DisplayName = this.GetUniqueChannelName(channelTag);
				deviceData.Channels.Add(channelData);
			}
			// A device whose DTM gives parameters keeps one parameter list: the node the parameter sheet opens from.
			if (this.mDeviceTool != null && this.mDeviceData.ParameterLists.Count == 0 && this.mDeviceTool.Parameters != null) {
				deviceData.ParameterLists.Add((IParameterListData)objectManager.CreateDomainObject(typeof(IParameterListData)));
			}
			// A device that the program configuration gives an editor keeps one program of the type it names: the node
			// the program editor opens from (the project tree shows it for a programmable device).
			ProgramConfigurationListItem program = ProgramConfigurationListItem.GetProgramConfiguration((Syritia.Components.ISyritiaConfigurationService)serviceProvider.GetService(typeof(Syritia.Components.ISyritiaConfigurationService)), this.mDeviceInformation);
			if (this.mDeviceTool != null && this.mDeviceData.Program.Count == 0 && program != null) {
				deviceData.Program.Add((IProgramData)objectManager.CreateDomainObject(System.Reflection.Assembly.Load(program.DomainObjectAssemblyName).GetType(program.DomainObjectInterfaceType)));
			}
			// A device whose DTM keeps user templates lists them in a collection made with the device (it is not kept in
			// the file): the templates of its data (their ids kept as the values), named as the DTM names them.
			IUserTemplate userTemplate = this.ComIDtm as IUserTemplate;
			if (userTemplate != null && this.mDeviceData.UserTemplateDataCollection == null) {
				IUserTemplateStoreDataCollection collection = (IUserTemplateStoreDataCollection)objectManager.CreateDomainObject(typeof(IUserTemplateStoreDataCollection));
				collection.Owner = this.mDeviceData;
				foreach (IPersistPropertyData template in this.mDeviceData.DtmPrivateDataPersist) {
					// The stored Value of each persisted template becomes its TemplateId through
					// an invariant-culture conversion, and the DTM is asked for that id's name and
					// description.
					template.TemplateId = Convert.ToString(template.Value, CultureInfo.InvariantCulture);
					TemplateInfo info = userTemplate.GetTemplateInfo(template.TemplateId);
					template.DisplayName = info.Name;
					template.Description = info.Description;
					template.Owner = collection;
					collection.Items.Add(template);
				}
				this.mDeviceData.UserTemplateDataCollection = collection;
			}

            // build channels
            this.mChannels = new List<IChannel>();
            foreach (IChannelData channelData in this.mDeviceData.Channels) {
				this.mChannels.Add(new Channel(channelData, serviceProvider, this));
			}
		}

		/// <summary>
		/// The finalizer passes false, so it only sets the disposed flag and leaves the timer and
		/// the transaction domain alone.
		/// </summary>
		~Device() {
			this.Dispose(false);
		}

		/// <summary>
		/// Disposes any resources.
		/// </summary>
		public void Dispose() {
			// Suppressing finalization after an explicit dispose stops the finalizer from running
			// Dispose(false) later.
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}
		#endregion

        #region public properties
		/// <summary>
		/// Reference to internal implementation of DTM instance.
		/// </summary>
		[Browsable(false)]
		public virtual string SystemTag {
			get {
				return this.mSystemTag;
			}
		}

		/// <summary>
		/// Alias name of this device.
		/// </summary>
		[LocalizedDisplayName("DeviceName")]
		public virtual string DisplayName {
			get {
				return this.mDeviceData.DisplayName;
			}
			set {
				// Nothing happens when the name is unchanged. Otherwise the name is validated
				// first, and the check may throw before anything changes; monitor items are then
				// renamed while the data still holds the old name, because matching uses that old
				// name, and only then is the new name stored.
				if (this.mDeviceData.DisplayName != value) {
					IConfiguration configuration = (IConfiguration)this.mServiceProvider.GetService(typeof(IConfiguration));
					if (configuration == null) {
						string message = Properties.Messages.ConfigurationIsNotAvailable;
						throw new InvalidOperationException(message);
					}
					PropertyDescriptor descriptor = TypeDescriptor.GetProperties(this).Find("DisplayName", false);
                    PropertyInputCheck.CheckDeviceDisplayName(value, this, configuration, descriptor);

					IMonitorManager monitorManager = (IMonitorManager)this.mServiceProvider.GetService(typeof(IMonitorManager));
					if (monitorManager == null) {
						string message = Properties.Messages.MonitorManagerIsNotAvailable;
						throw new InvalidOperationException(message);
					}
					foreach (IMonitor monitor in monitorManager.Monitors) {
						foreach (IMonitorItem item in monitor.Items) {
							if (item.DeviceName == this.mDeviceData.DisplayName) {
								item.DeviceName = value;
							}
						}
					}

					this.mDeviceData.DisplayName = value;
					// Besides raising the event, OnPropertyChanged passes this device to the
					// configuration as the user device name.
					this.OnPropertyChanged("DisplayName");
				}
			}
		}

		/// <summary>
		/// Descryption text of this device.
		/// </summary>
		[LocalizedDisplayName("DeviceDescription")]
		public virtual string Description {
			get {
				return this.mDeviceData.Description;
			}
			set {
				// No validation or equality check: the value is stored and the event is raised
				// even when it is unchanged.
				this.mDeviceData.Description = value;
				this.OnPropertyChanged("Description");
			}
		}

		/// <summary>
		/// Gets DTM information.
		/// </summary>
		[Browsable(false)]
		public virtual IDeviceInformation Information {
			get {
				return this.mDeviceInformation;
			}
		}

		/// <summary>
		/// Gets COM interface object of DTM.
		/// </summary>
		[Browsable(false)]
		public virtual IDtm ComIDtm {
			get {
				// Null only when no tool exists, which a constructed device never has.
				return this.mDeviceTool == null ? null : this.mDeviceTool.ComIDtm;
			}
		}

		/// <summary>
		/// Gets device data object.
		/// </summary>
		[Browsable(false)]
		public virtual object DeviceData {
			get {
				return this.mDeviceData;
			}
		}

		/// <summary>
		/// Is the device connecting?
		/// </summary>
		[Browsable(false)]
		public virtual bool IsConnecting {
			get {
				// Connection state is read live from the tool on every access and is not cached
				// here.
				return this.mDeviceTool == null ? false : this.mDeviceTool.CommOpenStatus;
			}
		}

		/// <summary>
		/// Is the device connected?
		/// </summary>
		[Browsable(false)]
		public virtual bool IsConnected {
			get {
				return this.mDeviceTool == null ? false : this.mDeviceTool.OnlineStatus;
			}
		}

		/// <summary>
		/// Gets communication status of this device.
		/// </summary>
		[Browsable(false)]
		public virtual DeviceStatusTypes Status {
			get {
				return this.mStatus;
			}
		}

        /// <summary>
        /// Gets parent channel.
        /// </summary>
        [Browsable(false)]
        public virtual IChannel Parent {
            get {
                return this.mParent;
            }
        }

        /// <summary>
		/// Is Slave address specified?
		/// </summary>
		[Browsable(false)]
		public virtual bool SlaveAddressSpecified {
			get {
				// False when the schema holds no slave address group; otherwise the group's own
				// specified flag decides.
				DTMParameterSchemaSlaveAddress slaveAddress = this.SlaveAddressData;
				return slaveAddress == null ? false : slaveAddress.slaveAddressSpecified;
			}
		}

        /// <summary>
        /// Gets slave address.
        /// </summary>
        [Browsable(false)]
        public virtual string SlaveAddress {
            // Empty both when there is no slave address group and when the address is not marked
            // as specified; otherwise the address value is converted with its default ToString.
            get {
                DTMParameterSchemaSlaveAddress slaveAddress = this.SlaveAddressData;
                if (slaveAddress == null) {
                    return string.Empty;
                } else if (slaveAddress.slaveAddressSpecified) {
                    return slaveAddress.slaveAddress.ToString();
                } else {
                    return string.Empty;
                }
            }
        }
        /// <summary>
        /// Set bus information using XML document.
        /// </summary>
        [Browsable(false)]
        public virtual string BusInformationXml {
            // Null or empty XML is ignored. Otherwise the XML is parsed into a bus information
            // object, written over the first bus information entry of the tool's schema and then
            // pushed to the tool restricted to the BusInformation path.
            set {
                if (!String.IsNullOrEmpty(value)) {
                    DTMParameterSchemaBusInformation businfo = new DTMParameterSchemaBusInformation();
                    businfo.Load(value);
                    this.BusInformation = businfo;
                    // SetPrams BusInformation
                    this.mDeviceTool.SetParams(this.mDeviceTool.Parameters, "FDT/DtmDevice/BusInformation");
                }
            }
        }

		/// <summary>
		/// Gets device type information.
		/// </summary>
		[Browsable(false)]
		public virtual string DeviceTypeInformation {
			// Refreshes mParameters from the tool as a side effect, so a later write sends this
			// schema. The result is empty unless the schema has exactly one item that is the FDT
			// root and that root carries a device type.
			get {
				Fdt_DtmDeviceType deviceType = null;

				DTMParameterSchemaFDT fdt = null;
				string pinfo = string.Empty;

				if (this.mDeviceTool != null) {
					this.mParameters = this.mDeviceTool.Parameters;
				}
				if (this.mParameters != null && this.mParameters.Items.Length == 1) {
					fdt = this.mParameters.Items[0] as DTMParameterSchemaFDT;
				}
				if (fdt != null) {
					deviceType = fdt.DtmDeviceType;
				}
				if (deviceType != null) {
					pinfo = deviceType.deviceTypeInformation;
				}
				return pinfo;
			}
		}

		/// <summary>
		/// Gets parameter schema.
		/// </summary>
		[Browsable(false)]
		public virtual IParameterList ParameterList {
			// Rebuilt only when the cached list is null. The chain from schema to single FDT item
			// to DtmDevice to single exported variables entry to DtmVariables yields null at the
			// first missing link, and the list is then built from null variables. The cache is
			// filled from the list whenever it is still null, so the first build records the
			// baseline of current values.
			get {
				if (this.mParameterList == null) {
					if (this.mDeviceTool == null) {
						this.mParameters = null;
					} else {
						this.mParameters = this.mDeviceTool.Parameters;
					}
					DTMParameterSchemaFDT fdt = this.mParameters == null ? null : ((this.mParameters.Items.Length == 1) ? (this.mParameters.Items[0] as DTMParameterSchemaFDT) : null);
					DTMParameterSchemaDtmDevice dtm = fdt == null ? null : fdt.DtmDevice;
					DTMParameterSchemaExportedVariables vars = dtm == null ? null : dtm.ExportedVariables.Length == 1 ? dtm.ExportedVariables[0] : null;
					Fdt_DtmVariables variables = vars == null ? null : vars.DtmVariables;
					this.mParameterList = new ParameterList(variables, this.mParameterCurrentValues);
				}
				if (this.mParameterCurrentValues == null) {
					this.mParameterCurrentValues = this.mParameterList.GetCurrentValues();
				}
				return this.mParameterList;
			}
		}

        /// <summary>
        /// Gets All Parameter.
        /// </summary>
        [Browsable(false)]
        public virtual IList<IParameter> AllParameters {
            // Each access flattens the whole tree again, and it may also rebuild the parameter
            // list first.
            get {
                return GetAllParameters(this.ParameterList);
            }
        }

		/// <summary>
		/// Channels of this device.
		/// </summary>
		[Browsable(false)]
		public virtual IList<IChannel> Channels {
			get {
				// Read-only wrapper over the live list; callers can't add or remove channels
				// through it.
				return this.mChannels.AsReadOnly();
			}
		}

		/// <summary>
		/// Child devices of all channel.
		/// </summary>
		[Browsable(false)]
		public virtual IList<IDevice> Children {
			// Depth-first: each child device is followed at once by all of its own descendants,
			// channel by channel.
			get {
				List<IDevice> result = new List<IDevice>();
				foreach (IChannel channel in this.mChannels) {
					foreach (IDevice device in channel.Devices) {
						result.Add(device);
						result.AddRange(device.Children);
					}
				}
				return result;
			}
		}

		/// <summary>
		/// Is Upload or Download or Compare running?
		/// </summary>
		[Browsable(false)]
		public bool IsInProgress {
			// Short-circuits at the first true value, but the upload and download getters it calls
			// also write their cached flags.
			get {
				bool progress = false;
				progress = progress ? progress : this.IsUploadInProgress;
				progress = progress ? progress : this.IsDownloadInProgress;
				progress = progress ? progress : this.IsCompareInProgress;
				return progress;
			}
		}

		/// <summary>
		/// Gets Id of Download current running.
		/// </summary>
		[Browsable(false)]
		public virtual string DownloadId {
			get {
				return this.mDownloadId;
			}
		}

		/// <summary>
		/// Gets list of parameter current downloading.
		/// </summary>
		[Browsable(false)]
		public virtual IList<IParameter> DownloadParameters {
			get {
				return this.mDownloadParameters.AsReadOnly();
			}
		}

		/// <summary>
		/// Is Download downloading?
        /// </summary>
        [Browsable(false)]
        public virtual bool IsDownloadInProgress {
            get {
                bool progress = false;
                // True while a download id is set, including the empty id of the timer-driven
                // start, or while the download queue is non-empty; the setter's value is
                // overwritten by the next read.
                progress = progress ? progress : this.mDownloadId != null;
                progress = progress ? progress : this.mDownloadParameters.Count > 0;
                this.mIsDownloadInProgress = progress;
                return progress;
            }
            set {
                this.mIsDownloadInProgress = value;
            }
        }

        /// <summary>
        /// Gets Id of Upload current running.
        /// </summary>
        [Browsable(false)]
        public virtual string UploadId {
			get {
				return this.mUploadId;
			}
		}

		/// <summary>
		/// Gets list of parameter current uploading.
		/// </summary>
		[Browsable(false)]
		public virtual IList<IParameter> UploadParameters {
			get {
				return this.mUploadParameters.AsReadOnly();
			}
		}

		/// <summary>
		/// Is Upload uploading?
        /// </summary>
        [Browsable(false)]
        public virtual bool IsUploadInProgress {
            get {
                bool progress = false;
                // Same rule as downloads: an upload id or a non-empty upload queue.
                progress = progress ? progress : this.mUploadId != null;
                progress = progress ? progress : this.mUploadParameters.Count > 0;
                this.mIsUploadInProgress = progress;
                return progress;
            }
            set {
                this.mIsUploadInProgress = value;
            }
        }

        /// <summary>
        /// Gets ProgressEnd
        /// </summary>
        [Browsable(false)]
        public virtual bool ProgressEnd {
            get {
                return this.mProgressEnd;
            }
            set {
                this.mProgressEnd = value;
            }
        }

        /// <summary>
        /// Gets Id of Compare current running.
        /// </summary>
        [Browsable(false)]
		public virtual string CompareId {
			get {
				return this.mCompareId;
			}
		}

		/// <summary>
		/// Is Compare running?
		/// </summary>
		[Browsable(false)]
		public virtual bool IsCompareInProgress {
			get {
				// Compare has no queue, so only its id counts.
				return this.mCompareId != null;
			}
		}

		/// <summary>
		/// Gets current progress title.
		/// </summary>
		[Browsable(false)]
		public virtual string ProgressTitle {
			get {
				return this.mProgressTitle;
			}
		}

		/// <summary>
		/// Gets current progress percentage.
		/// </summary>
		[Browsable(false)]
		public virtual short ProgressCurrentPercent {
			get {
				return this.mProgressCurrentPercent;
			}
		}

		/// <summary>
		/// Is progress visible?
		/// </summary>
		[Browsable(false)]
		public virtual bool ProgressVisible {
			get {
				return this.mProgressVisible;
			}
		}

		/// <summary>
		/// Gets result of current progressing.
		/// </summary>
		[Browsable(false)]
		public virtual ProgressResultTypes ProgressResult {
			get {
				return this.mProgressResult;
			}
		}
	    #endregion

        #region DTM 対応機能リスト
		/// <summary>
		/// Gets functions which DTM supports.
		/// </summary>
		[Browsable(false)]
		public virtual IFunction Function {
			// A new Function wrapper is built on every access; null when the tool exposes no
			// function data.
			get {
				IFunction function = null;
				DTMFunctionsSchemaFunctions functions = this.FunctionData;
				if (functions != null) function = new Function(functions);
				return function;
			}
		}

        /// <summary>
        /// Gets standard functions which DTM supports.
        /// </summary>
        [Browsable(false)]
        public virtual IFunction[] StandardFunctions {
            // Null when there is no function data, and an empty array when there are functions but
            // none of type Standard.
            get {
                IFunction[] standardFunctions = null;
                IFunction allFunction = this.Function;
                if (allFunction != null) {
                    List<IFunction> fList = new List<IFunction>();
                    foreach (IFunction function in allFunction.AllSubFunctions) {
                        if (function.Type == FunctionTypes.Standard) {
                            fList.Add(function);
                        }
                    }
                    standardFunctions = new IFunction[fList.Count];
                    fList.CopyTo(standardFunctions);
                }
                return standardFunctions;
            }
        }

		/// <summary>
		/// Is Programable?
		/// </summary>
		[Browsable(false)]
		public virtual bool Programable {
			get {
				bool result = false;
				if (this.mDeviceTool != null) {
					result = this.mDeviceTool.Programable;
				}
				return result;
			}
		}

        /// <summary>
        /// Gets or sets the User Operation Lock is effecitve or not.
        /// </summary>
        [Browsable(false)]
        public virtual bool UserOperationLock {
            get {
                return this.mUserOperationLock;
            }
            // The change event is raised under the name OperationLock, not the property name, and
            // only when the value actually changes.
            set {
                bool oldvalue = this.mUserOperationLock;
                this.mUserOperationLock = value;
                if (oldvalue != this.mUserOperationLock) {
                    this.OnPropertyChanged("OperationLock");
                }
            }
        }

        /// <summary>
        /// Gets User Template of DTM
        /// </summary>
        [Browsable(false)]
        public virtual bool UserTemplateAvailable {
            get {
                // Availability depends only on whether the DTM's COM object implements the user
                // template interface.
                return this.ComIDtm is IUserTemplate;
            }
        }

        /// <summary>
        /// Gets User Template of DTM
        /// </summary>
        [Browsable(false)]
        public virtual TemplateInfo[] UserTemplateInfos {
            get {
                // Null when the DTM lacks the template interface; otherwise one GetTemplateInfo
                // call per id, in the order GetTemplateList returns them.
                TemplateInfo[] utinfos = null;
                IUserTemplate ut = this.ComIDtm as IUserTemplate;
                if (ut != null) {
                    string[] templateids = ut.GetTemplateList();
                    utinfos = new TemplateInfo[templateids.Length];
                    for (int i = 0; i < templateids.Length; i++) {
                        utinfos[i] = ut.GetTemplateInfo(templateids[i]);
                    }
                }
                return utinfos;
            }
        }

        /// <summary>
        /// Gets Is multiple batch Saving
        /// </summary>
        [Browsable(false)]
        public virtual bool IsDownloadMultiSelectable {
            get {
                // Chooses between the two queue modes used by the finish notifications and
                // NotifyProgress: true means one finish call completes the whole queue.
                return this.mDeviceTool.IsDownloadMultiSelectable;
            }
        }
        #endregion

        #region DTM 動作設定
        [Browsable(false)]
        public virtual bool IsDirty {
			get {
				// Dirty state is read from the tool's private data, not from the persisted copy.
				return this.mDeviceTool.IsPrivateDataDirty;
			}
		}

		/// <summary>
		/// Updates device status.
		/// </summary>
		/// <param name="status">new status.</param>
		/// <returns>true when status was changed.</returns>
		public virtual bool UpdateStatus(DeviceStatusTypes status) {
			// Always stores the new status and reports whether it differed from the old one.
			bool changed = this.mStatus != status;
			this.mStatus = status;
			return changed;
        }
        #endregion

        #region DTM読み書き
        /// <summary>
        /// Set parameter values to DTM.
        /// </summary>
		/// <param name="parameterSettingValues">List of Parameter paths and values.</param>
		/// <param name="savePrivateData">save private data into DomainObject immediately.</param>
		public virtual void SetParameter(IList<ParameterSettingValue> parameterSettingValues, bool savePrivateData) {
			// Entries whose value fails to parse are collected here and retried against a freshly
			// read parameter list.
			bool retry = false;
			IList<ParameterSettingValue> retryTarget = new List<ParameterSettingValue>() ;
			if (this.mDeviceTool == null) {
				throw new InvalidOperationException(Properties.Messages.NotExistDtmInstance);
			}

            bool changed = false;
            string grp = null;
            string pEnt = null;
            // Only modified entries count. grp keeps the first group name and becomes empty when a
            // later entry's group differs; pEnt keeps the first path and becomes empty at the
            // second modified entry. Example: two modified entries in group A give target A, one
            // entry gives its path, and mixed groups give an empty target.
            foreach (ParameterSettingValue value in parameterSettingValues) {
                if (value.IsModified) {
                    IParameter p = value.Parameter;
                    if (grp == null) {
                        grp = p.GroupName;
                    } else if (grp != p.GroupName) {
                        grp = string.Empty;
                    }

                    if (pEnt == null)
                    {
                        pEnt = p.Path;
                    }
                    else
                    {
                        pEnt = string.Empty;
                    }

                    try {
                        // A FormatException from the value setter marks the entry for retry, while
                        // any other exception leaves the method at once.
                        p.ValueString = value.Value;
                        ///--------------------------------
                        ///パラメータ退避処理
                        ///--------------------------------
                        IParameter newP = FindParameter(this.ParameterList, p.Path);
                        if (newP != null && newP != p) {
                            newP.ValueString = value.Value;
                        }
                    }
                    catch (FormatException)
                    {
                        retry = true;
                        retryTarget.Add(value);
                    }
                    // Set even when parsing failed, so a failed value still leads to a SetParams
                    // call and to the error handling below.
                    changed = true;
                }
            }
            if (changed) {
                string target;
                if (string.IsNullOrEmpty(pEnt)) {
                    target = grp == null ? string.Empty : grp;
                } else {
                    target = pEnt;
                }
                // Sends the cached schema, which the parameter setters have modified, narrowed to
                // the chosen path or group.
                bool result = this.mDeviceTool.SetParams(this.mParameters, target);
                if (!result || retry)
                {
                    //パラメータ取得異常時リトライ処理
                    if (this.retryCountForSetParameter < 3)
                    {
                        this.mDeviceTool.GetParams();
                        this.mParameterList = null;

                        IList<ParameterSettingValue> retryParameterSettingValues = parameterSettingValues;
                        for (int i = 0; i < retryParameterSettingValues.Count; i++)
                        {
                            foreach (ParameterSettingValue value in retryTarget)
                            {
                                if (retryParameterSettingValues[i].Equals(value))
                                {
                                    ParameterSettingValue psv = new ParameterSettingValue();
                                    psv.Parameter = FindParameter(this.ParameterList, value.Parameter.Path);
                                    psv.Value = value.Value;
                                    retryParameterSettingValues[i] = psv;
                                }
                            }
                        }

                        try
                        {
                            this.retryCountForSetParameter += 1;
                            this.SetParameter(retryParameterSettingValues, savePrivateData);

                            // A nested call that returns normally has reset the counter to zero on
                            // its way out, so reaching zero here means the retried values were
                            // accepted and this level's failures are cleared.
                            if (this.retryCountForSetParameter == 0)
                            {
                                retry = false;
                                retryTarget.Clear();
                                result = true;
                            }
                        }
                        catch (Exception)
                        {
                            // Resetting before rethrowing lets the next top-level call start at
                            // depth zero; the bare throw keeps the original stack trace.
                            this.retryCountForSetParameter = 0;
                            throw;
                        }
                    }
                }
                // Private data is saved only after the tool accepted the values, so a failed write
                // is not persisted.
                if (result) {
                    if (savePrivateData) {
                        ///--------------------------------
                        ///パラメータ退避処理
                        ///--------------------------------
                        this.SaveDtmPrivateData();
                    }
                }
                // The list is dropped after each attempt so the next access reflects what the tool
                // now holds.
                this.mParameterList = null;

                ///--------------------------------
                /// 複数のエラーが一度に発生した場合に対応するための処理
                ///--------------------------------
                if (!result || retry)
                {
                    // Only the first failing entry is named in the message, as a leading space
                    // followed by name=value.
                    string msg = string.Empty;
                    if (retryTarget.Count > 0)
                    {
                        msg = " " + retryTarget[0].Parameter.Name + "=" + retryTarget[0].Value;
                    }
                    if (retry)
                    {
                        // Invalid means a value could not be parsed; Failed means the tool
                        // rejected SetParams.
                        throw new ArgumentException(Properties.Messages.SettingParameterValueInvalid + msg);
                    }
                    else
                    {
                        throw new ArgumentException(Properties.Messages.SettingParameterValueFailed + msg);
                    }
                }
            }
            // Reached by every normal exit, including calls with no modified entries.
            this.retryCountForSetParameter = 0;
        }

        /// <summary>
		/// Set parameter values to DTM EX (Set Export Variable).
		/// </summary>
		/// <param name="parameterSettingValues">List of parameter setting values.</param>
		/// <param name="savePrivateData">save private data into DomainObject immediately.</param>
		/// <param name="version">fdtver</param>
		/// <param name="devicetype">fdtdev</param>
		public virtual void SetParameterEx(IList<ParameterSettingValueEx> parameterSettingValues, bool savePrivateData, string version, string devicetype) {
            // Same flow as SetParameter, but also sets units and keeps out-of-range values apart
            // from unparsable ones.
            bool retry = false;
            IList<ParameterSettingValueEx> retryTarget = new List<ParameterSettingValueEx>();
            IList<ParameterSettingValueEx> retryRangeTarget = new List<ParameterSettingValueEx>();
            if (this.mDeviceTool == null) {
                throw new InvalidOperationException(Properties.Messages.NotExistDtmInstance);
            }

            bool changed = false;
            string grp = null;
            string pEnt = null;
            foreach (ParameterSettingValueEx value in parameterSettingValues) {
                if (value.IsModified) {
                    IParameter p = value.Parameter;
                    if (grp == null) {
                        grp = p.GroupName;
                    } else if (grp != p.GroupName) {
                        grp = string.Empty;
                    }
                    if (pEnt == null)
                    {
                        pEnt = p.Path;
                    }
                    else
                    {
                        pEnt = string.Empty;
                    }

                    try
                    {
                        // The unit is set before the value, so the value is interpreted under the
                        // new unit.
                        p.UnitString = value.Unit;
                        p.ValueString = value.Value;
                        ///--------------------------------
                        ///パラメータ退避処理
                        ///--------------------------------
                        IParameter newP = FindParameter(this.ParameterList, p.Path);
                        if (newP != null && newP != p)
                        {
                            newP.UnitString = value.Unit;
                            newP.ValueString = value.Value;
                        }
                    }
                    catch (FormatException)
                    {
                        retry = true;
                        retryTarget.Add(value);
                    }
                    catch (ArgumentOutOfRangeException) {
                        retry = true;
                        retryRangeTarget.Add(value);
                    }
                    changed = true;
                }
            }
            if (changed) {
                string target;
                if (string.IsNullOrEmpty(pEnt)) {
                    target = grp == null ? string.Empty : grp;
                } else {
                    target = pEnt;
                }

				//----------------------------
				//エクスポートパラメータの引数として、
				//パーサが参照しているバージョン情報をセットする
				//例:descriptor="FileVersion=4.2;DeviceType=3010;Retry=false"
				//----------------------------
				DTMParameterSchemaFDT Fdt = this.mParameters.Items[0] as DTMParameterSchemaFDT;
				Fdt_DtmVariables fdtVaribles = Fdt.DtmDevice.ExportedVariables[0].DtmVariables;
				fdtVaribles.descriptor = "FileVersion=" + version + ";DeviceType=" + devicetype + ";Retry=" + retry.ToString();

                // When the first SetParams succeeds it is sent a second time, and the second
                // result decides.
                bool result = this.mDeviceTool.SetParams(this.mParameters, target);
                if (result) {
                    result = this.mDeviceTool.SetParams(this.mParameters, target);
                }
                if (!result || retry) {
                    //パラメータ取得異常時リトライ処理
                    if (this.retryCountForSetParameter < 3) {
                        this.mDeviceTool.GetParams();
                        this.mParameterList = null;

                        // Both failure lists are matched against each caller entry, and each match
                        // is rebuilt with its value and unit bound to the rebuilt list's
                        // parameter.
                        IList<ParameterSettingValueEx> retryParameterSettingValues = parameterSettingValues;
                        for (int i = 0; i < retryParameterSettingValues.Count; i++)
                        {
                            foreach (ParameterSettingValueEx value in retryTarget)
                            {
                                if (retryParameterSettingValues[i].Equals(value))
                                {
                                    ParameterSettingValueEx psv = new ParameterSettingValueEx();
                                    psv.Parameter = FindParameter(this.ParameterList, value.Parameter.Path);
                                    psv.Value = value.Value;
                                    psv.Unit = value.Unit;
                                    retryParameterSettingValues[i] = psv;
                                }
                            }

                            foreach (ParameterSettingValueEx value in retryRangeTarget)
                            {
                                if (retryParameterSettingValues[i].Equals(value))
                                {
                                    ParameterSettingValueEx psv = new ParameterSettingValueEx();
                                    psv.Parameter = FindParameter(this.ParameterList, value.Parameter.Path);
                                    psv.Value = value.Value;
                                    psv.Unit = value.Unit;
                                    retryParameterSettingValues[i] = psv;
                                }
                            }
                        }

                        try
                        {
                            this.retryCountForSetParameter += 1;
                            this.SetParameterEx(retryParameterSettingValues, savePrivateData, version, devicetype);
                            if (this.retryCountForSetParameter == 0) {
                                retry = false;
                                retryTarget.Clear();
                                retryRangeTarget.Clear();
                                result = true;
                            }
                        }
                        catch (Exception) {
                            this.retryCountForSetParameter = 0;
                            throw;
                        }
                    }
                }
                if (result) {
                    if (savePrivateData) {
                        ///--------------------------------
                        ///パラメータ退避処理
                        ///--------------------------------
                        this.SaveDtmPrivateData();
                    }
                }
                this.mParameterList = null;

                ///--------------------------------
                /// 複数のエラーが一度に発生した場合に対応するための処理
                ///--------------------------------
                if (!result || retry) {
                    string msg = string.Empty;
                    // A format failure is named in preference to a range failure; only the first
                    // entry of the chosen list is named.
                    if (retryTarget.Count > 0) {
                        msg = " " + retryTarget[0].Parameter.Name + "=" + retryTarget[0].Value;
                    } else if (retryRangeTarget.Count > 0) {
                        msg = " " + retryRangeTarget[0].Parameter.Name + "=" + retryRangeTarget[0].Value;
                    }
                    // With a named entry the message is Invalid; without one it is Failed, thrown
                    // only when the tool rejected the write.
                    if (!string.IsNullOrEmpty(msg)) {
                        throw new ArgumentException(Properties.Messages.SettingParameterValueInvalid + msg);
                    } else if (!result) {
                        throw new ArgumentException(Properties.Messages.SettingParameterValueFailed);
                    }
                }
            }
            this.retryCountForSetParameter = 0;
        }

		/// <summary>
        /// Set parameter comment to DTM.
        /// </summary>
        /// <param name="parameterComments">List of Parameter paths and comments.</param>
        /// <param name="savePrivateData">save private data into DomainObject immediately.</param>
        public virtual void SetComment(IList<ParameterComment> parameterComments, bool savePrivateData) {
			// Same flow as SetParameter, applied to parameter comments instead of values.
			bool retry = false;
			IList<ParameterComment> retryTarget = new List<ParameterComment>() ;
			if (this.mDeviceTool == null) {
				throw new InvalidOperationException(Properties.Messages.NotExistDtmInstance);
			}

            bool changed = false;
            string grp = null;
            string pEnt = null;
            foreach (ParameterComment value in parameterComments) {
                if (value.IsModified) {
                    IParameter p = value.Parameter;
                    if (grp == null) {
                        grp = p.GroupName;
                    } else if (grp != p.GroupName) {
                        grp = string.Empty;
                    }

                    if (pEnt == null)
                    {
                        pEnt = p.Path;
                    }
                    else
                    {
                        pEnt = string.Empty;
                    }
                    try {
                        // The comment setter's FormatException marks the entry for retry; other
                        // exceptions propagate.
                        p.Comment = value.Value;
                        ///--------------------------------
                        ///パラメータ退避処理
                        ///--------------------------------
                        IParameter newP = FindParameter(this.ParameterList, p.Path);
                        if (newP != null && newP != p) {
                            newP.Comment = value.Value;
                        }
                    }
                    catch (FormatException)
                    {
                        retry = true;
                        retryTarget.Add(value);
                    }
                    changed = true;
                }
            }
            if (changed) {
                string target;
                if (string.IsNullOrEmpty(pEnt)) {
                    target = grp == null ? string.Empty : grp;
                } else {
                    target = pEnt;
                }
                // Comments travel inside the same schema object, so they reach the tool through
                // SetParams like values do.
                bool result = this.mDeviceTool.SetParams(this.mParameters, target);
                if (!result || retry)
                {
                    //パラメータ取得異常時リトライ処理
                    if (this.retryCountForSetParameter < 3)
                    {
                        this.mDeviceTool.GetParams();
                        this.mParameterList = null;

                        // As in SetParameter, the caller's list is modified in place when failed
                        // entries are rebound to the rebuilt list.
                        IList<ParameterComment> retryParameterSettingValues = parameterComments;
                        for (int i = 0; i < retryParameterSettingValues.Count; i++)
                        {
                            foreach (ParameterComment value in retryTarget)
                            {
                                if (retryParameterSettingValues[i].Equals(value))
                                {
                                    ParameterComment psv = new ParameterComment();
                                    psv.Parameter = FindParameter(this.ParameterList, value.Parameter.Path);
                                    psv.Value = value.Value;
                                    retryParameterSettingValues[i] = psv;
                                }
                            }
                        }

                        try
                        {
                            this.retryCountForSetParameter += 1;
                            this.SetComment(retryParameterSettingValues, savePrivateData);
                            if (this.retryCountForSetParameter == 0)
                            {
                                retry = false;
                                retryTarget.Clear();
                                result = true;
                            }
                        }
                        catch (Exception)
                        {
                            this.retryCountForSetParameter = 0;
                            throw;
                        }
                    }
                }
                if (result) {
                    if (savePrivateData) {
                        ///--------------------------------
                        ///パラメータ退避処理
                        ///--------------------------------
                        this.SaveDtmPrivateData();
                    }
                }
                this.mParameterList = null;

                ///--------------------------------
                /// 複数のエラーが一度に発生した場合に対応するための処理
                ///--------------------------------
                if (!result || retry)
                {
                    string msg = string.Empty;
                    if (retryTarget.Count > 0)
                    {
                        msg = " " + retryTarget[0].Parameter.Name + "=" + retryTarget[0].Value;
                    }
                    if (retry)
                    {
                        throw new ArgumentException(Properties.Messages.SettingParameterValueInvalid + msg);
                    }
                    else
                    {
                        throw new ArgumentException(Properties.Messages.SettingParameterValueFailed + msg);
                    }
                }
            }
            this.retryCountForSetParameter = 0;
        }
        #endregion

        #region 親デバイス管理
        /// <summary>
        /// DTM の private data を Objectstore に保存する。
        /// </summary>
        public virtual void SaveDtmPrivateData() {
            // Copies the tool's private data into the persisted device data and does nothing when
            // the data already holds that same reference.
            if (this.mDeviceTool == null) {
                throw new InvalidOperationException(Properties.Messages.NotExistDtmInstance);
            }

			object privateData = this.mDeviceTool.DtmPrivateData;
			if (this.mDeviceData.DtmPrivateData == privateData) return;

            ITransactionDomain oldDomain;
            ITransactionDomain newDomain;
			IObjectStore objectStore = this.ObjectStore;
            if (objectStore == null) {
                oldDomain = null;
                newDomain = null;
            } else {
                oldDomain = objectStore.CurrentTransactionDomain;
				// Inside an active transaction the write simply joins it. Otherwise this device's
				// own domain becomes current, a transaction is started, committed and cleared, and
				// on an exception it is rolled back.
				if (!oldDomain.IsTransactionActive) {
                    newDomain = this.TransactionDomain;
                    objectStore.CurrentTransactionDomain = newDomain;
                    newDomain.StartTransaction("SaveDtmPrivateData");
                } else {
                    newDomain = null;
                }
            }
            try
            {
                this.mDeviceData.DtmPrivateData = privateData;
                if (newDomain!=null && newDomain.IsTransactionActive) {
                    newDomain.CommitTransaction();
                    newDomain.ClearTransactions();
                }
            }
            catch (Exception e)
            {
                if (newDomain != null && newDomain.IsTransactionActive) {
                    newDomain.RollbackTransaction();
                }
                throw e;
            }
            finally {
                // The store's previous current domain is restored whenever it was switched, on
                // success and on failure alike.
                if (objectStore != null && object.ReferenceEquals(objectStore.CurrentTransactionDomain, oldDomain) == false) {
                    objectStore.CurrentTransactionDomain = oldDomain;
                }
            }
        }
        #endregion

        #region NotifyEvents
		/// <summary>
        /// Notifies DTM that parameter changed.
        /// </summary>
        public virtual void NotifyParameterChanged() {
            // Ignored during an upload: the upload finish notifications call this method
            // themselves once the upload state no longer reports a transfer in progress.
            if (!this.IsUploadInProgress) {
				this.mParameterList = null;
				this.OnParameterChanged(ParameterChangeType.Value);
            }
        }

        /// <summary>
        /// Notifies DTM that function changed.
        /// </summary>
        public virtual void NotifyFunctionChanged() {
            // The handler is copied to a local before the null check so that an unsubscribe
            // between the check and the call can't clear it.
            EventHandler<EventArgs> handler = this.FunctionChanged;
            if (handler != null) {
                handler(this, new EventArgs());
            }
        }

		/// <summary>
		/// Notifies DTM that DtmProgress is started.
		/// </summary>
		/// <param name="downloadId">ID of downloading.</param>
        public virtual void NotifyDownloadStart(string downloadId) {
            // Every download start clears the error names and restores the default logic flags, so
            // NotifyError results apply only to the current download.
            this.mDownloadErrorParameters.Clear();
            this.mLogicDLParamS = false;
            this.mLogicDLParamF = true;
            // called at starting downloading
			this.mDownloadId = downloadId;
            this.mProgressTitle = string.Empty;
            // The percentage is kept while a download queue is active, so an id-based start during
            // a queued download doesn't reset the progress.
            if (this.mDownloadParameters.Count <= 0) {
                this.mProgressCurrentPercent = 0;
            }
            this.mProgressVisible = false;
            this.mProgressResult = ProgressResultTypes.Succeeded;
        }

        /// <summary>
		/// Notifies DTM that DtmProgress is started.
		/// </summary>
		/// <param name="downloadId">ID of downloading.</param>
		/// <param name="parameters">parameters.</param>
        public virtual void NotifyDownloadStart(string downloadId, IList<IParameter> parameters) {
            this.mDownloadErrorParameters.Clear();
            this.mLogicDLParamS = false;
            this.mLogicDLParamF = true;
            // called at starting downloading parameters
            this.mDownloadId = downloadId;
            // The queue is replaced rather than extended, and the percentage always restarts at
            // zero.
            this.mDownloadParameters.Clear();
            this.mDownloadParameters.AddRange(parameters);
            this.mProgressTitle = string.Empty;
            this.mProgressCurrentPercent = 0;
            this.mProgressVisible = false;
            this.mProgressResult = ProgressResultTypes.Succeeded;
        }

        /// <summary>
        /// Notifies DTM that download started.
        /// </summary>
        /// <param name="parameters">parameters.</param>
        /// <param name="timerCallback">callback to resolve busy.</param>
        public virtual void NotifyDownloadStart(IList<IParameter> parameters, TimerCallback timerCallback) {
            this.mDownloadErrorParameters.Clear();
            this.mLogicDLParamS = false;
            this.mLogicDLParamF = true;
            // The empty id still counts as a download in progress.
            this.mDownloadId = string.Empty;
            this.mDownloadParameters.Clear();
            this.mDownloadParameters.AddRange(parameters);
            this.mProgressTitle = string.Empty;
            this.mProgressCurrentPercent = 0;
            this.mProgressVisible = false;
            this.mProgressResult = ProgressResultTypes.Succeeded;

            // setup progress bar update timer
            if (this.mUploadDownloadTimer != null) {
                this.mUploadDownloadTimer.Dispose();
                this.mUploadDownloadTimer = null;
            }
            if (timerCallback != null) {
                // Due time zero and an infinite period: the callback runs once at once with this
                // device as its state, and the finish notifications re-arm it.
                this.mUploadDownloadTimer = new System.Threading.Timer(timerCallback, this, 0, System.Threading.Timeout.Infinite);
            }
        }

        /// <summary>
        /// Notifies DTM that DtmProgress is finished.
        /// </summary>
        /// <param name="success">success or fail.</param>
        public virtual void NotifyDownloadFinished(bool success) {
            // Three cases: an empty queue means a whole-device download; multi-select finishes the
            // whole queue in one call; otherwise only the head of the queue has finished.
            this.mDownloadId = null;
            // called at finishing downloading
            if (this.mDownloadParameters.Count <= 0) {
                this.mProgressCurrentPercent = 100;
                if (success) {
                    this.UpdateParameterCurrentValue(success);
                    this.mProgressResult = ProgressResultTypes.Succeeded;
                } else {
                    // DeviceTypeId is parsed as a decimal, which throws on non-numeric text. Below
                    // the limit the cache is also updated after a failure, with !success passed as
                    // true, so the S logic flag is applied; above it a failed download leaves the
                    // cache unchanged.
                    if (decimal.Parse(this.Information.DeviceTypeId) < 2000)
                    {
                        this.UpdateParameterCurrentValue(!success);
                    }
                    this.mProgressResult = ProgressResultTypes.Failed;
                }
            } else {
                if (this.mDeviceTool.IsDownloadMultiSelectable) {
                    if (success) {
                        this.UpdateParameterCurrentValue(success, this.mDownloadParameters);
                        this.mProgressResult = ProgressResultTypes.Succeeded;
                    } else {
                        if (decimal.Parse(this.Information.DeviceTypeId) < 2000)
                        {
                            this.UpdateParameterCurrentValue(!success, this.mDownloadParameters);
                        }
                        this.mProgressResult = ProgressResultTypes.Failed;
                    }
                    this.mDownloadParameters.Clear();
                } else {
                    if (success) {
                        // Only the parameter at the head of the queue is written to the cache
                        // before it is removed.
                        this.UpdateParameterCurrentValue(success, this.mDownloadParameters[0]);
                    } else if (decimal.Parse(this.Information.DeviceTypeId) < 2000) {
                        this.UpdateParameterCurrentValue(!success, this.mDownloadParameters[0]);
                    }
                    this.mDownloadParameters.RemoveAt(0);
                    if (this.mDownloadParameters.Count <= 0) {
                        this.mProgressCurrentPercent = 100;
                        if (success) {
                            this.mProgressResult = ProgressResultTypes.Succeeded;
                        } else {
                            this.mProgressResult = ProgressResultTypes.Failed;
                        }

                        // cleanup progress bar update timer
                        if (this.mUploadDownloadTimer != null) {
                            this.mUploadDownloadTimer.Dispose();
                            this.mUploadDownloadTimer = null;
                        }
                    } else {
                        if (success) {
                            // The remaining gap is split over the parameters still pending plus
                            // the one just done. Example with four queued parameters: 0 plus 100/4
                            // gives 25, then 25 plus 75/3 gives 50, then 50 plus 50/2 gives 75,
                            // and the last finish sets 100.
                            this.mProgressCurrentPercent += (short)((100 - this.mProgressCurrentPercent) / (this.mDownloadParameters.Count + 1));
                        } else {
                            // A failure mid-queue abandons the remaining parameters and jumps to
                            // 100 percent.
                            this.mProgressCurrentPercent = 100;
                            this.mProgressResult = ProgressResultTypes.Failed;
                            this.mDownloadParameters.Clear();
                        }

                        // change polling timer
                        if (this.mUploadDownloadTimer != null) {
                            // Re-arms the one-shot poll to fire once after 100 ms.
                            this.mUploadDownloadTimer.Change(100, System.Threading.Timeout.Infinite);
                        }
                    }
                }
            }
        }

        /// <summary>
		/// Notifies DTM that DtmProgress is started.
		/// </summary>
		/// <param name="uploadId">ID of uploading.</param>
        public virtual void NotifyUploadStart(string uploadId) {
            // called at starting uploading
			this.mUploadId = uploadId;
            this.mProgressTitle = string.Empty;
            // Same rule as the download start: the percentage survives while an upload queue is
            // active.
            if (this.mUploadParameters.Count <= 0) {
                this.mProgressCurrentPercent = 0;
            }
            this.mProgressVisible = false;
            this.mProgressResult = ProgressResultTypes.Succeeded;
        }

        /// <summary>
        /// Notifies DTM that DtmProgress is started.
        /// </summary>
        /// <param name="uploadId">ID of uploading.</param>
		/// <param name="parameters">Parameters.</param>
        public virtual void NotifyUploadStart(string uploadId, IList<IParameter> parameters) {
            // called at starting uploading parameters
            this.mUploadId = uploadId;
            this.mUploadParameters.Clear();
            this.mUploadParameters.AddRange(parameters);
            this.mProgressTitle = string.Empty;
            this.mProgressCurrentPercent = 0;
            this.mProgressVisible = false;
            this.mProgressResult = ProgressResultTypes.Succeeded;
        }

        /// <summary>
        /// Notifies DTM that upload started.
        /// </summary>
        /// <param name="parameters">parameters.</param>
        /// <param name="timerCallback">callback to resolve busy.</param>
        public virtual void NotifyUploadStart(IList<IParameter> parameters, TimerCallback timerCallback) {
            // Unlike the download overload, the download error list and logic flags are left
            // untouched.
            this.mUploadId = string.Empty;
            this.mUploadParameters.Clear();
            this.mUploadParameters.AddRange(parameters);
            this.mProgressTitle = string.Empty;
            this.mProgressCurrentPercent = 0;
            this.mProgressVisible = false;
            this.mProgressResult = ProgressResultTypes.Succeeded;

            // setup progress bar update timer
            if (this.mUploadDownloadTimer != null) {
                this.mUploadDownloadTimer.Dispose();
                this.mUploadDownloadTimer = null;
            }
            if (timerCallback != null) {
                this.mUploadDownloadTimer = new System.Threading.Timer(timerCallback, this, 0, System.Threading.Timeout.Infinite);
            }
		}

		/// <summary>
        /// Notifies DTM that UploadProgress is finished.
        /// </summary>
        /// <param name="success">success or fail.</param>
        public virtual void NotifyUploadFinished(bool success) {
            this.mUploadId = null;
            // called at finishing uploading
            if (this.mUploadParameters.Count <= 0) {
                this.mProgressCurrentPercent = 100;
                // The whole cache is dropped and, once the list has been rebuilt, reloaded with
                // every current value from it.
                if (success) {
					// clear current value from cache
					this.mParameterCurrentValues = null;
                    this.mProgressResult = ProgressResultTypes.Succeeded;
                } else {
                    this.mProgressResult = ProgressResultTypes.Failed;
                }
				// The upload id is already null and the queue empty here, so the change
				// notification is not suppressed.
				this.NotifyParameterChanged();
				// Reloaded now, with no sheet open as well: at a later first access the tool may hold
				// values that a wizard set and that are not the device's.
				if (success && this.mParameterCurrentValues == null) {
					this.mParameterCurrentValues = this.ParameterList.GetCurrentValues();
				}
            } else {
                if (this.mDeviceTool.IsDownloadMultiSelectable) {
                    // 複数選択できる時は、すべてを書き込み済みにする
                    this.mProgressCurrentPercent = 100;
                    if (success) {
                        // clear current value in cache
                        foreach (IParameter parameter in this.mUploadParameters) {
                            // After a multi-select upload, the cached values of every uploaded
                            // path are dropped so they no longer count as current.
                            this.mParameterCurrentValues.Remove(parameter.Path);
                        }
                        this.mProgressResult = ProgressResultTypes.Succeeded;
                    } else {
                        this.mProgressResult = ProgressResultTypes.Failed;
                    }
                    this.mUploadParameters.Clear();
					this.NotifyParameterChanged();
				} else {
                    // In single-select mode only the head parameter's cached value is dropped, and
                    // only when the cache exists.
                    if (success && this.mParameterCurrentValues != null) {
                        // clear current value in cache
                        this.mParameterCurrentValues.Remove(this.mUploadParameters[0].Path);
                    }
                    this.mUploadParameters.RemoveAt(0);
                    if (this.mUploadParameters.Count <= 0) {
                        this.mProgressCurrentPercent = 100;
                        if (success) {
                            this.mProgressResult = ProgressResultTypes.Succeeded;
                        } else {
                            this.mProgressResult = ProgressResultTypes.Failed;
                        }

                        // cleanup progress bar update timer
                        if (this.mUploadDownloadTimer != null) {
                            this.mUploadDownloadTimer.Dispose();
                            this.mUploadDownloadTimer = null;
                        }
						this.NotifyParameterChanged();
					} else {
                        if (success) {
                            // Same percentage split as downloads, for example 0 to 25 with three
                            // parameters still pending.
                            this.mProgressCurrentPercent += (short)((100 - this.mProgressCurrentPercent) / (this.mUploadParameters.Count + 1));
                        } else {
                            this.mProgressCurrentPercent = 100;
                            this.mProgressResult = ProgressResultTypes.Failed;
                            this.mUploadParameters.Clear();
                        }

                        // change polling timer
                        if (this.mUploadDownloadTimer != null) {
                            this.mUploadDownloadTimer.Change(100, System.Threading.Timeout.Infinite);
                        }
					}
				}
			}
        }

        /// <summary>
        /// Notifies every error messages that DTM generated.
        /// </summary>
        /// <param name="message">error message.</param>
        public virtual void NotifyError(string message) {
            // Example: a message starting with the header markers around DLParam=P1,
            // LogicDLParamsS=Positive adds P1 to the error list and sets the S flag. Values other
            // than Positive or Negative leave a flag unchanged, and empty DLParam values are
            // skipped.
            if (message != string.Empty) {
                try {
                    // pase error message
                    if (!message.StartsWith(MessageHeaderStart) || !message.Contains(MessageHeaderEnd)) return;
                    // Takes the text from the end of the start marker up to the first end marker;
                    // the start marker has no closing braces, so that length is never negative.
                    string attrdata = message.Substring(MessageHeaderStart.Length, message.IndexOf(MessageHeaderEnd) - MessageHeaderStart.Length);
                    if (attrdata.Length <= 0) return;
                    // Attributes are comma-separated and trimmed, so a comma inside a value splits
                    // it.
                    string[] eattrs = attrdata.Split(',');
                    foreach (string rawAttr in eattrs) {
                        string attr = rawAttr.Trim();
                        if (attr.StartsWith(MessageAttrLogicDLParamsS)) {
                            string paramvalue = attr.Substring(attr.IndexOf('=') + 1);
                            if (paramvalue.Equals("Positive")) {
                                this.mLogicDLParamS = true;
                            }
                            if (paramvalue.Equals("Negative")) {
                                this.mLogicDLParamS = false;
                            }
                        }
                        if (attr.StartsWith(MessageAttrLogicDLParamsF)) {
                            string paramvalue = attr.Substring(attr.IndexOf('=') + 1);
                            if (paramvalue.Equals("Positive")) {
                                this.mLogicDLParamF = true;
                            }
                            if (paramvalue.Equals("Negative")) {
                                this.mLogicDLParamF = false;
                            }
                        }
                        if (attr.StartsWith(MessageAttrDLParam)) {
                            string paramvalue;
                            try {
                                paramvalue = attr.Substring(attr.IndexOf("=") + 1);
                            } catch (ArgumentOutOfRangeException) {
                                continue;
                            }
                            if (paramvalue.Length > 0 ) {
                                this.mDownloadErrorParameters.Add(paramvalue);
                            }
                        }
                    }
                } catch {
                }
            }
        }
		#endregion

		#region Compare
		/// <summary>
        /// Notifies DTM that CompareProgress is started.
        /// </summary>
        /// <param name="compareId">ID of comparing.</param>
        public virtual void NotifyCompareStart(string compareId) {
            // called at starting comparing
			this.mCompareId = compareId;
			// The percentage is kept while an upload queue is active, the same test as upload
			// start.
			this.mProgressTitle = string.Empty;
			if (this.mUploadParameters.Count <= 0) {
                this.mProgressCurrentPercent = 0;
            }
            this.mProgressVisible = false;
            this.mProgressResult = ProgressResultTypes.Succeeded;
        }

        /// <summary>
        /// Notifies DTM that CompareProgress is finished.
        /// </summary>
        /// <param name="success">success or fail.</param>
        public virtual void NotifyCompareFinished(bool success) {
            // Compare ends in one call: the id is cleared and the percentage set to 100 whatever
            // the result.
            this.mCompareId = null;
            // called at finishing comparing
            this.mProgressCurrentPercent = 100;
            if (success) {
                this.mProgressResult = ProgressResultTypes.Succeeded;
            } else {
                this.mProgressResult = ProgressResultTypes.Failed;
            }
        }
        #endregion

        #region Change Progress
        /// <summary>
        /// Clears the progress.
        /// </summary>
        public virtual void ClearProgress() {
            // The result of the last transfer is left as it was.
            this.mProgressTitle = string.Empty;
            this.mProgressCurrentPercent = 0;
            this.mProgressVisible = false;
        }

        /// <summary>
        /// Displays a progress.
        /// </summary>
        /// <param name="title">Title.</param>
		/// <param name="currentPercent">Percentage of progression.</param>
        /// <param name="visible">Visibility.</param>
        public virtual void NotifyProgress(string title, short currentPercent, bool visible) {
            this.mProgressTitle = title;
            this.mProgressVisible = visible;
            // Title and visibility are always taken. The DTM's percentage is taken only without
            // queues or in multi-select mode; in single-select queues the finish notifications
            // compute it instead.
            if ((this.mDownloadParameters.Count <= 0 && this.mUploadParameters.Count <= 0) || this.mDeviceTool.IsDownloadMultiSelectable) {
                this.mProgressCurrentPercent = currentPercent;
            }
        }

        /// <summary>
        /// Notifies DTM that DtmProgress is cancelled.
        /// </summary>
        public virtual void NotifyUploadDownloadCancel() {
            // Clears both transfers and both queues together, whichever was running, and marks the
            // result as Cancelled.
            this.mDownloadId = null;
            this.mUploadId = null;
			this.mUploadParameters.Clear();
			this.mDownloadParameters.Clear();
			this.mProgressTitle = string.Empty;
            this.mProgressCurrentPercent = 0;
            this.mProgressVisible = false;
			this.mProgressResult = ProgressResultTypes.Cancelled;

            // cleanup progress bar update timer
            if (this.mUploadDownloadTimer != null) {
                this.mUploadDownloadTimer.Dispose();
                this.mUploadDownloadTimer = null;
            }
		}
		#endregion

		#region public attributes
		/// <summary>
		/// Gets the name of device.
		/// </summary>
		[LocalizedDisplayName("DeviceTypeName")]
		public string DeviceTypeName {
			get {
				return this.mDeviceInformation.DisplayName;
			}
		}

		/// <summary>
		/// Gets the protocol names of device.
		/// </summary>
		[LocalizedDisplayName("DeviceProtocolNames")]
		public string ProtocolNames {
			get {
				return this.mDeviceInformation.ProtocolNames;
			}
		}

		/// <summary>
		/// Gets the vendor names of device.
		/// </summary>
		[LocalizedDisplayName("DeviceVenderName")]
		public string VenderName {
			get {
				return this.mDeviceInformation.VenderName;
			}
		}

		/// <summary>
		/// Gets the version of device.
		/// </summary>
		[LocalizedDisplayName("DeviceVersion")]
		public string Version {
			get {
				return this.mDeviceInformation.Version;
			}
		}

		/// <summary>
		/// The value is dropped unless the schema has exactly one FDT item whose device already has
		/// at least one bus information entry, and then only that first entry is replaced.
		/// </summary>
		protected DTMParameterSchemaBusInformation BusInformation {
			set {
				DTMParameterSchemaFDT fdt = null;
				DTMParameterSchemaDtmDevice dtm = null;
				DTMParameterSchema schema = this.mDeviceTool.Parameters;
				if (schema != null) {
					fdt = schema.Items.Length == 1 ? (schema.Items[0] as DTMParameterSchemaFDT) : null;
				}
				if (fdt != null) {
					dtm = fdt.DtmDevice;
				}
				if (dtm != null) {
					if (dtm.BusInformation != null && dtm.BusInformation.Length > 0) {
						dtm.BusInformation[0] = value;
					}
				}
			}
		}

		protected DTMParameterSchemaSlaveAddress SlaveAddressData {
			get {
				DTMParameterSchemaSlaveAddress result;
				// Walks bus information entries in order and returns the first slave address group
				// found, so later entries are never consulted once one matches.
				DTMParameterSchemaFDT fdt = this.mDeviceTool.Parameters == null ? null : this.mDeviceTool.Parameters.Items.Length == 1 ? this.mDeviceTool.Parameters.Items[0] as DTMParameterSchemaFDT : null;
				DTMParameterSchemaDtmDevice dtm = fdt == null ? null : fdt.DtmDevice;
				if (dtm == null) {
					result = null;
				} else {
					result = null;
					foreach (DTMParameterSchemaBusInformation busInfo in dtm.BusInformation) {
						object[] groups = busInfo.GroupInBusInformation;
						if (groups != null) {
							foreach (object info in groups) {
								if (info is DTMParameterSchemaSlaveAddress) {
									result = (DTMParameterSchemaSlaveAddress)info;
									break;
								}
							}
							if (result != null) break;
						}
					}
				}
				return result;
			}
		}

		protected DTMFunctionsSchemaFunctions FunctionData {
			get {
				// Takes the first schema item only when it is the FDT root, and then its first
				// Functions entry; any missing or empty step yields null.
				DTMFunctionsSchema schema = this.mDeviceTool.Functions;
				object[] items = schema == null ? null : schema.Items;
				DTMFunctionsSchemaFDT fdt = items == null ? null : items.Length > 0 ? items[0] as DTMFunctionsSchemaFDT : null;
				return fdt == null ? null : fdt.Functions.Length > 0 ? fdt.Functions[0] : null;
			}
		}

		/// <summary>
		/// A null lookup result is not cached, so the service provider is asked again on the next
		/// access.
		/// </summary>
		private IObjectStore ObjectStore {
            get {
                if (this.mObjectStore == null && this.mServiceProvider != null) {
					this.mObjectStore = (IObjectStore)this.mServiceProvider.GetService(typeof(IObjectStore));
                }
                return this.mObjectStore;
            }
        }

		/// <summary>
		/// Created once and reused; Dispose closes it and, when the store still has it as current,
		/// clears that reference.
		/// </summary>
		private ITransactionDomain TransactionDomain {
            get {
                if (this.mTransactionDomain == null) {
					IObjectStore objectStore = this.ObjectStore;
					if (objectStore != null) {
						this.mTransactionDomain = objectStore.CreateTransactionDomain();
					}
                }
                return this.mTransactionDomain;
            }
        }

		/// <summary>
		/// Shows the persisted display name, for example in lists and property grids.
		/// </summary>
		public override string ToString() {
			return this.DisplayName;
		}

		protected virtual void Dispose(bool disposing) {
            // Repeated calls return at once, and managed resources are released only on an
            // explicit Dispose.
            if (this.mDisposed) {
                return;
            }
            if (disposing) {
                // dispose polling timer
                if (this.mUploadDownloadTimer != null) {
                    this.mUploadDownloadTimer.Dispose();
                    this.mUploadDownloadTimer = null;
                }
                // close transaction domain
                if (this.mTransactionDomain != null) {
                    this.mTransactionDomain.Close();
					IObjectStore objectStore = this.ObjectStore;
                    if (objectStore != null && object.ReferenceEquals(objectStore.CurrentTransactionDomain, this.mTransactionDomain)) {
                        objectStore.CurrentTransactionDomain = null;
                    }
                    this.mTransactionDomain = null;
                }
            }
            this.mDisposed = true;
		}

		/// <summary>
		/// Tries the plain name first, then appends a number starting at 2. Example: with channels
		/// named Ch and Ch(2) present, tag Ch yields Ch(3).
		/// </summary>
		private string GetUniqueChannelName(string defaultName) {
			string name = defaultName;
			IChannelData existChild = this.GetChannelDataByDisplayName(name);
			int number = 1;
			while (existChild != null) {
				number += 1;
				name = defaultName + "(" + number.ToString(CultureInfo.InvariantCulture) + ")";
				existChild = this.GetChannelDataByDisplayName(name);
			}
			return name;
		}

		private IChannelData GetChannelDataByDisplayName(string displayName) {
			IChannelData result = null;
			foreach (IChannelData channel in this.mDeviceData.Channels) {
				if (channel.DisplayName == displayName) {
					result = channel;
					break;
				}
			}
			return result;
		}

		/// <summary>
		/// Pre-order flattening: a list's own parameters come before those of its children,
		/// recursively.
		/// </summary>
		private static IList<IParameter> GetAllParameters(IParameterList parameterList) {
			List<IParameter> result = new List<Integration.IParameter>(parameterList.Parameters);
			foreach (IParameterList child in parameterList.Children) {
				IList<IParameter> childParameters = GetAllParameters(child);
				result.AddRange(childParameters);
			}
			return result;
		}

		/// <summary>
		/// Flattens the whole tree on every call and returns the first exact path match, or null
		/// when the path is absent.
		/// </summary>
		private static IParameter FindParameter(IParameterList parameterList, string parameterPath) {
			IParameter result = null;
			IList<IParameter> all = GetAllParameters(parameterList);
			foreach (IParameter p in all) {
				if (p.Path == parameterPath) {
					result = p;
					break;
				}
			}
			return result;
		}

		// update parameter current values after writing succeeded
		protected void UpdateParameterCurrentValue(bool success) {
			// Without a cache there is nothing to update. Paths missing from the cache are added
			// with their value unconditionally, and existing ones change only when the error check
			// allows.
			if (this.mParameterCurrentValues == null) return;
			IList<IParameter> all = GetAllParameters(this.ParameterList);

			bool logic;
			foreach (IParameter p in all) {
				// Each parameter has its own try, so one DTM exception skips only that parameter.
				try {
					if (!this.mParameterCurrentValues.ContainsKey(p.Path)) {
						this.mParameterCurrentValues.Add(p.Path, p.ValueString);
					} else {
                        logic = success ? this.mLogicDLParamS : this.mLogicDLParamF;
                        if (this.DownloadErrorParameterCheck(logic, p.Name)) {
							this.mParameterCurrentValues[p.Path] = p.ValueString;
						}
					}
				} catch {
					// device maker may not implement this interface correctly.
					// ignore this exception.
				}
			}
		}
		// update parameter current values after writing succeeded
		protected void UpdateParameterCurrentValue(bool success, IParameter parameter) {
			if (this.mParameterCurrentValues == null) return;
			try {
                bool logic = success ? this.mLogicDLParamS : this.mLogicDLParamF;
                if (this.DownloadErrorParameterCheck(logic, parameter.Name)) {
                    // The indexer adds the path when it is missing, so a queued parameter is
                    // cached even if absent before.
                    this.mParameterCurrentValues[parameter.Path] = parameter.ValueString;
                }
			} catch {
				// device maker may not implement this interface correctly.
				// ignore this exception.
			}
		}

		// update parameter current values after writing succeeded
		protected void UpdateParameterCurrentValue(bool success, IList<IParameter> parameters) {
			if (this.mParameterCurrentValues == null) return;
			// One try wraps the loop, so an exception stops the remaining parameters as well.
			try {
                bool logic;
                foreach (IParameter p in parameters) {
                    logic = success ? this.mLogicDLParamS : this.mLogicDLParamF;
                    if (this.DownloadErrorParameterCheck(logic, p.Name)) {
                        this.mParameterCurrentValues[p.Path] = p.ValueString;
                    }
                }
			} catch {
				// device maker may not implement this interface correctly.
				// ignore this exception.
			}
		}

        /// <summary>
        /// Check Error Download Parameters
        /// </summary>
        /// <param name="logic">Logic Pattern</param>
        /// <param name="pID">Paameter</param>
        private bool DownloadErrorParameterCheck(bool logic, string pID)
        {
            bool retflg = true;
            // True when membership in the error list equals the logic flag. Example with error
            // list P1 and flag false: P1 is skipped, P2 is updated; with flag true only P1 is
            // updated.
            if (this.mDownloadErrorParameters.Contains(pID) != logic) {
                retflg = false;
            }
            return retflg;
        }

		protected void OnPropertyChanged(string propertyName) {
			// Listeners are notified before the configuration update below.
			EventHandler<PropertyChangedEventArgs> handler = this.PropertyChanged;
			if (handler != null) {
				handler(this, new PropertyChangedEventArgs(propertyName));
			}
			if (propertyName == "DisplayName") {
				// カタログにあるユーザーデバイスの名称を更新
				IDeviceContainerConfiguration config = (IDeviceContainerConfiguration)this.mServiceProvider.GetService(typeof(IDeviceContainerConfiguration));
				// Unlike the DisplayName setter, a missing configuration is silently ignored here.
				if (config == null) {
					return;
				}

				config.UserDeviceName = this;
			}
		}

		protected void OnParameterChanged(ParameterChangeType changeType) {
			EventHandler<ParameterChangedEventArgs> handler = this.ParameterChanged;
			if (handler != null) {
				handler(this, new ParameterChangedEventArgs(changeType));
			}
        }

		/// <summary>
		/// No-op without the template interface. Item names other than DisplayName and Description
		/// leave the info unchanged, but it is still written back.
		/// </summary>
		public virtual void SetUserTemplateInfo(string templateId, string itemName, string value) {
		  IUserTemplate ut = this.ComIDtm as IUserTemplate;
		  if(ut!=null) {
		    TemplateInfo ti = ut.GetTemplateInfo(templateId);
		    switch(itemName) {
		      case "DisplayName":
		        ti.Name = value;
		        break;
		      case "Description":
		        ti.Description = value;
		        break;
		    }
		    ut.SetTemplateInfo(templateId, ti);
		  }
		}
		
		/// <summary>
		/// Only a Normal result counts as deleted; any other result, or a DTM without the
		/// interface, returns false.
		/// </summary>
		public bool DeleteUserTemplate(string templateId) {
            bool bResult = false;
            IUserTemplate ut = this.ComIDtm as IUserTemplate;
            if (ut != null) {
                if (ut.DeleteTemplate(templateId) == UserTmplResult.Normal) {
                    bResult = true;
                }
            }
            return bResult;
        }

        /// <summary>
        /// コミュニケーションフロー機能の有無により、有効を判定する
        /// </summary>
        /// <param name="function">function to check.</param>
        /// <returns>false when the function is not available.</returns>
        public bool DecisionCommFunction(IFunction function) {
            // フィールドバス以外の場合
            if (this.Information.DeviceType != DeviceTypes.Fieldbus) {
                // Every device that is not a fieldbus device accepts every function.
                return true;
            }
            // コミュニケーションプロファイル以外の場合
            if (this.Information.DeviceTypeId != "8001") {
                // Plain string equality, so only this exact id text goes on to the function check.
                return true;
            }
            // コミュニケーションフローの場合
            if (function.ID == "4") {
                // Only this one function id is rejected; every other function stays available.
                return false;
            }
            return true;
        }
        #endregion
    }
}
