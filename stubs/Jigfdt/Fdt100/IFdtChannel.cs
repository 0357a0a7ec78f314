// Stands in for the FDT 1.2 COM interop interface IFdtChannel (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IFdtChannel
	{
		string GetChannelParameters(string parameterPath, string protocolId);
		string GetChannelPath();
		bool SetChannelParameters(string parameterPath, string protocolId, string xmlDocument);
	}
}
