// Stands in for the FDT 1.2 COM interop interface UCOMIPersistPropertyBag (Jigfdt.COMInterop).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.COMInterop
{
	public interface UCOMIPersistPropertyBag
	{
		void InitNew();
	}
}
