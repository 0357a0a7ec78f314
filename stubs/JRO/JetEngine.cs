// Stands in for the Jet replication objects (JRO) COM interop interface JetEngine.
// Own code written from its callers; it holds only the members they call.
namespace JRO
{
	public interface JetEngine
	{
		void CompactDatabase( string SourceConnection, string Destconnection );
	}
}
