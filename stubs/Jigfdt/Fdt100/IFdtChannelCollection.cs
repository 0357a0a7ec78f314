// Stands in for the FDT 1.2 COM interop interface IFdtChannelCollection (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call.
using System.Collections;

namespace Jigfdt.Fdt100
{
	public interface IFdtChannelCollection : IEnumerable
	{
		new IEnumerator GetEnumerator();

		IFdtChannel get_Item(ref object pvarIndex);
	}
}
