// Stands in for the FDT 1.2 COM interop enumeration COMResult (Jigfdt.COMInterop).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.COMInterop
{
	public enum COMResult
	{
		S_OK = 0,
		S_FALSE = 1
	}
}
