// Stands in for the FDT 1.2 COM interop interface IDtmParameter (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtmParameter
	{
		string GetParameters(string parameterPath);
		bool SetParameters(string parameterPath, string fdtXmlDocument);
	}
}
