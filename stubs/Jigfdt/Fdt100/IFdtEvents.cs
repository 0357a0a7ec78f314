// Stands in for the FDT 1.2 COM interop interface IFdtEvents (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IFdtEvents
	{
		void OnChildParameterChanged(string systemTag);
		void OnLockDataSet(string systemTag, string userName);
		void OnParameterChanged(string systemTag, string parameter);
		bool OnUnlockDataSet(string systemTag, string userName);
	}
}
