/*
 * Declares what one device tool exposes: its catalog entry, tag, name, channels keyed by string,
 * functions and parameters, and reads and writes of offline and online parameters keyed by item
 * name with Fdt_Variant values.
 */
using System.Collections.Generic;

namespace Draviria.DeviceContainer
{
	using Draviria.DeviceSchema;

    using Jigfdt.Fdt100;
	public interface IDeviceTool
	{
        CatalogItem CatalogInfo { get; }
		
		string SystemTag { get; }
		
		string Name { get; }

		IDictionary<string, ChannelProxy> DtmChannels { get; }
	
		DTMFunctionsSchema Functions { get; }

		DTMParameterSchema Parameters { get; }
		
		object DtmPrivateData { get; }

		bool OnlineStatus { get; }

		bool CommOpenStatus { get; }

		DTMItemListSchema OnlineItemList { get; }

        IDtm ComIDtm { get; }

		bool Programable { get; }
		
		bool IsDownloadMultiSelectable { get; }
		
		bool IsPrivateDataDirty { get; }
		
		void GetParams();
		
		bool SetParams(DTMParameterSchema param,string paramId);
		
		void AbortOnlineParams(string invokeId);
		
		/// <summary>
		/// The invokeId given here is the same kind of key that AbortOnlineParams takes, so a
		/// caller keeps it in order to abort this read.
		/// </summary>
		bool GetOnlineParams(string invokeId, ICollection<string> items); 
		
		string SetOnlineParams(IDictionary<string, Fdt_Variant> items); 

		IDictionary<string, Fdt_Variant> GetOfflineParams(ICollection<string> items);
	
		IDictionary<string, Fdt_Variant> SetOfflineParams(IDictionary<string, Fdt_Variant> items);
	}
}
