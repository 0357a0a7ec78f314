// Stands in for the FDT 1.2 COM interop interface IDtmSingleDeviceDataAccess (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtmSingleDeviceDataAccess
	{
		bool CancelRequest(string invokeId);
		int GetCommunicationList();
		void ItemListRequest(string invokeId);
		bool ReadRequest(string invokeId, string itemSelectionList);
		bool WriteRequest(string invokeId, string itemList);
	}
}
