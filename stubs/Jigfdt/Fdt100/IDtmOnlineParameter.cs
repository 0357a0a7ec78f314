// Stands in for the FDT 1.2 COM interop interface IDtmOnlineParameter (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtmOnlineParameter
	{
		bool CancelAction(string invokeId);
		bool DownloadRequest(string invokeId, string parameterPath);
		bool UploadRequest(string invokeId, string parameterPath);
	}
}
