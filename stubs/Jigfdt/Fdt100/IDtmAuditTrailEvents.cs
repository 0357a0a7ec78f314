// Stands in for the FDT 1.2 COM interop interface IDtmAuditTrailEvents (Jigfdt.Fdt100).
// Own code written from its callers; it holds only the members they call or implement.
namespace Jigfdt.Fdt100
{
	public interface IDtmAuditTrailEvents
	{
		void OnAuditTrailEvent(string systemTag, string logEntry);
		bool OnEndTransaction(string systemTag);
		bool OnStartTransaction(string systemTag);
	}
}
