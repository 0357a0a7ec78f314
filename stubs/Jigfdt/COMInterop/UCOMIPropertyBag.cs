// Stands in for the FDT 1.2 COM interop interface UCOMIPropertyBag (Jigfdt.COMInterop).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.COMInterop
{
	public interface UCOMIPropertyBag
	{
		void Read(string pszPropName, out object pVar, UCOMIErrorLog pErrorLog);
		void Write(string pszPropName, ref object pVar);
	}
}
