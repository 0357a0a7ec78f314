// Stands in for the FDT 1.2 COM interop interface IDtm (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtm
	{
		bool Config(string userInfo);
		bool Environment(string systemTag, IFdtContainer container);
		string GetFunctions(string operationState);
		bool InitNew(string deviceType);
		bool InvokeFunctionRequest(string invokeId, string functionCall);
		bool PrepareToDelete();
		bool PrepareToRelease();
		bool PrepareToReleaseCommunication();
		bool PrivateDialogEnabled(bool enabled);
		bool ReleaseCommunication();
		bool SetCommunication(IFdtCommunication communication);
		bool SetLanguage(int languageId);
	}
}
