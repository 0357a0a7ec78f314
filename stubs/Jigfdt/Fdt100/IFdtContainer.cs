// Stands in for the FDT 1.2 COM interop interface IFdtContainer (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IFdtContainer
	{
		string GetXmlSchemaPath();
		bool LockDataSet(string systemTag);
		bool SaveRequest(string systemTag);
		bool UnlockDataSet(string systemTag);
	}
}
