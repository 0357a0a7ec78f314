// Stands in for the FDT 1.2 COM interop interface IFdtCommunication (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IFdtCommunication
	{
		void Abort(string fieldbusFrame);
		bool ConnectRequest(IFdtCommunicationEvents callBack, string invokeId, string protocolId, string fieldbusFrame);
		bool DisconnectRequest(string invokeId, string fieldbusFrame);
		string GetSupportedProtocols();
		bool SequenceBegin(string fieldbusFrame);
		bool SequenceEnd(string fieldbusFrame);
		bool SequenceStart(string fieldbusFrame);
		bool TransactionRequest(string invokeId, string fieldbusFrame);
	}
}
