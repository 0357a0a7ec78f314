// Stands in for the FDT 1.2 COM interop interface IFdtTopology (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IFdtTopology
	{
		string CreateChild(string deviceType, string channelPath);
		bool DeleteChild(string systemTag, string channelPath);
		string GetChildNodes(string systemTag, string channelPath);
		IDtm GetDtmForSystemTag(string systemTag);
		string GetDtmInfoList();
		string GetParentNodes(string systemTag);
		bool MoveChild(string systemTag, string destinationchannelPath);
		bool ReleaseDtmForSystemTag(string systemTag);
	}
}
