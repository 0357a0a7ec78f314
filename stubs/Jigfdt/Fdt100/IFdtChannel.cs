// Stands in for the FDT 1.2 COM interop interface IFdtChannel (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call.
namespace Jigfdt.Fdt100
{
	public interface IFdtChannel
	{
	}
}
