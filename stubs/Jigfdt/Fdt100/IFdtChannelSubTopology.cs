// Stands in for the FDT 1.2 COM interop interface IFdtChannelSubTopology (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IFdtChannelSubTopology
	{
		void OnAddChild(string childSystemTag);
		void OnRemoveChild(string childSystemTag);
		bool ScanRequest(string invokeId);
		bool ValidateAddChild(string childSystemTag);
		bool ValidateRemoveChild(string childSystemTag);
	}
}
