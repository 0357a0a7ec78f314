// Stands in for the FDT 1.2 COM interop interface IFdtDialog (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IFdtDialog
	{
		string UserDialog(string systemTag, string userMessage);
	}
}
