// Stands in for the FDT 1.2 COM interop interface IDtmEvents (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtmEvents
	{
		void OnApplicationClosed(string invokeId);
		void OnChannelFunctionChanged(string systemTag, string channelPath);
		void OnDownloadFinished(string invokeId, bool success);
		void OnErrorMessage(string systemTag, string errorMessage);
		void OnFunctionChanged(string systemTag);
		void OnInvokedFunctionFinished(string invokeId, bool success);
		void OnNavigation(string systemTag);
		void OnOnlineStateChanged(string systemTag, bool onlineState);
		void OnParameterChanged(string systemTag, string parameter);
		void OnPreparedToRelease(string systemTag);
		void OnPreparedToReleaseCommunication(string systemTag);
		void OnPrint(string systemTag, string functionCall);
		void OnProgress(string systemTag, string title, short percent, bool show);
		void OnScanResponse(string invokeId, string response);
		void OnUploadFinished(string invokeId, bool success);
	}
}
