// Stands in for the FDT 1.2 COM interop interface IDtmSingleDeviceDataAccessEvents (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtmSingleDeviceDataAccessEvents
	{
		void OnDeviceItemListChanged(string systemTag);
		void OnItemListResponse(string invokeId, string response);
		void OnReadResponse(string invokeId, string response);
		void OnWriteResponse(string invokeId, string response);
	}
}
