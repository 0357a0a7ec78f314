// Stands in for the FDT 1.2 COM interop interface IDtmDocumentation (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtmDocumentation
	{
		string GetDocumentation(string functionCall);
	}
}
