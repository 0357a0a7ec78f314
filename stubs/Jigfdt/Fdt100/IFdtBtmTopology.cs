// Stands in for the FDT 1.2 COM interop interface IFdtBtmTopology (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IFdtBtmTopology
	{
		string CreateChild(string deviceType, string channelPath);
		bool DeleteChild(string systemTag, string channelPath);
		IBtm GetBtmForSystemTag(string systemTag);
		string GetBtmInfoList();
		string GetChildNodes(string systemTag, string channelPath);
		string GetParentNodes(string systemTag);
		bool MoveChild(string systemTag, string destinationchannelPath);
		bool ReleaseBtmForSystemTag(string systemTag);
	}
}
