// Stands in for the FDT 1.2 COM interop interface IDtmScanEvents (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtmScanEvents
	{
		void OnScanHardwareResponse(string invokeId, string response);
		void OnScanResponse(string invokeId, string response);
	}
}
