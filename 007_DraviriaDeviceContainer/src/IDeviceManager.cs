using System;
using System.Collections.Generic;

namespace Draviria.DeviceContainer
{
	using Draviria.DeviceSchema;
	using Draviria.Integration;
	
	/// <summary>
	/// Host-side contract for the driver catalog and the drivers placed in it. Most operations
	/// address a driver by its systemTag string and a channel by its channelPath string.
	/// </summary>
	public interface IDeviceManager
	{
		FDTUserInformationSchema UserInfo { get; set; }
		
		IDeviceContainerOutput IOutput { get; set; }

		IDictionary<string, CatalogItem> CatalogCollection { get; }
		
		IList<string> VendorList { get; }

		IDictionary<string, String> ProtocolList { get; }
		
		BrowseAxControlCallback BrowseControlCallback { get; set; }
		
		ICollection<string> RegistedDtmList { get; }
		
		bool UserDialogEnabled { get; set; }
		
		/// <summary>
		/// This property is write-only, so callers can hand over the main form but can never read
		/// it back through this interface.
		/// </summary>
		System.Windows.Forms.Form AppMainForm { set; }
		
		bool Releasing();
		
		void UpdateCatalog();
		
		IList<CatalogItem> QueryByVendor(string name);
		
		IList<CatalogItem> QueryByProtocol(string uuid);
		
		/// <summary>
		/// This is the yes/no check that sits beside AddDtm and takes the same path, class id and
		/// target type.
		/// </summary>
		bool isAddDtm(string channelPath, string clsid, Fdt_DtmDeviceType targetType);
		
		/// <summary>
		/// The result is a string rather than a bool, so callers read success or failure from the
		/// returned value.
		/// </summary>
		string AddDtm(string channelPath, string clsid, Fdt_DtmDeviceType targetType,object privateData);
		
		/// <summary>
		/// This is the check that sits beside DeleteDtm and takes the same systemTag.
		/// </summary>
		bool isDeleteDtm(string systemTag);
		
		bool DeleteDtm(string systemTag);
		
		/// <summary>
		/// Lock and unlock come as a pair on the same systemTag.
		/// </summary>
		bool LockDtmDataSet(string systemTag);
		
		bool UnlockDtmDataSet(string systemTag);
		
		IDictionary<string, IDeviceTool> GetRootDtm();
		
		/// <summary>
		/// The map is keyed by channel, with the tool as the value.
		/// </summary>
		IDictionary<IDeviceChannel, IDeviceTool> GetParentDtm(string systemTag);

		/// <summary>
		/// This map is the reverse shape of GetParentDtm: it is keyed by tool, with the channel as
		/// the value.
		/// </summary>
		IDictionary<IDeviceTool, IDeviceChannel> GetChildDtm(string systemTag);

		bool Connect(string systemTag);

		bool Disconnect(string systemTag);
		
		/// <summary>
		/// A function is started by systemTag, but StopFunction and GetActiveXControl take only an
		/// invokeId.
		/// </summary>
		string StartFunction(string systemTag, string functionId);
		
		bool StopFunction(string invokeId);
		
		IDeviceActiveX GetActiveXControl(string invokeId);
		
		bool CancelLoadParams(string systemTag, string invokeId);
		
		IDeviceTool GetDtmInstance(string systemTag);
		
		IDeviceChannel GetChannelInstance(string channelPath);
		
		bool IsDownloadable(string systemTag);
		
		string DownloadParams(string systemTag, string paramId);
		
		string UploadParams(string systemTag, string paramId);
		
		/// <summary>
		/// Entries that do not match are returned through the out array, separately from the string
		/// result.
		/// </summary>
		string CompareOnlineDataSet(string systemTag, out Fdt_EnumeratorEntry[] unmatchList);
		
		string GetDeviceStatus(string systemTag);

		/// <summary>
		/// Scan and CancelScan take a channel path, not a system tag.
		/// </summary>
		bool Scan(string channelPath);

		bool CancelScan(string channelPath);
		
		void SetUserInfo(string projectName,string userLevel,string userName);
		
		/// <summary>
		/// This event is used when UI application has been terminated.
		/// </summary>
		event EventHandler<FdtEventArgs> DtmApplicationClosedEvent;
		
		/// <summary>
		/// This event is used when the download is finished.
		/// </summary>
		event EventHandler<FdtEventArgs> DtmDownloadFinishedEvent;
		
		/// <summary>
		/// This event is used when the upload is finished.
		/// </summary>
		event EventHandler<FdtEventArgs> DtmUploadFinishedEvent;
		
		/// <summary>
		/// This event is used to notify that an error occur during device setting.
		/// </summary>
		event EventHandler<FdtEventArgs> DtmErrorEvent;
		
		/// <summary>
		/// This event is used to notify that a function is finished.
		/// </summary>
		event EventHandler<FdtEventArgs> DtmFunctionFinishedEvent;
		
		/// <summary>
		/// This event is used to notify that a DTM has prepared to release. When receive this event, you should stop all functions and release all interface been acquired.
		/// </summary>
		event EventHandler<FdtEventArgs> DtmPrepareToReleaseEvent;
		
		/// <summary>
		/// This event is used to notify that a DTM has prepared to release. When receive this event, you should release all DTM communication interface been acquired.
		/// </summary>
		event EventHandler<FdtEventArgs> DtmPrepareToReleaseCommunicationEvent;

		event EventHandler<FdtEventArgs> DtmProgressEvent;
		
		event EventHandler<FdtEventArgs> DtmFunctionChangedEvent;

		event EventHandler<FdtEventArgs> ChannelFunctionChangedEvent;

		event EventHandler<FdtEventArgs> DtmOnlineStateChangedEvent;

		event EventHandler<FdtEventArgs> DtmCommStateChangedEvent;
		
		event EventHandler<FdtEventArgs> DtmParameterChangedEvent;
		
		event EventHandler<FdtEventArgs> OnlineDeviceItemListChanging;

		event EventHandler<FdtEventArgs> OnlineDeviceItemListChanged;

		event EventHandler<FdtEventArgs> OnlineReadResponsed;

		event EventHandler<FdtEventArgs> OnlineWriteResponsed;

		event EventHandler<FdtEventArgs> OfflineDeviceItemListChanged;
		
		event EventHandler<FdtEventArgs> ScanedEvent;		
	}
}
