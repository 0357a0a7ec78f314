// Stands in for the Jet replication objects (JRO) COM class JetEngineClass.
// CompactDatabase writes the compacted copy of the source store file to the target; the store
// file has no free pages to drop, so the compacted copy is a byte copy.
using System.Data.Common;
using System.IO;
using System.Runtime.InteropServices;

namespace JRO
{
	public class JetEngineClass : JetEngine
	{
		public void CompactDatabase( string SourceConnection, string Destconnection )
		{
			string source = DataSource( SourceConnection );
			string dest = DataSource( Destconnection );

			if( !File.Exists( source ) ) {
				throw new COMException( "Could not find file '" + source + "'." );
			}
			if( File.Exists( dest ) ) {
				throw new COMException( "Database already exists." );
			}

			// The engine needs the source to itself while it compacts.
			using( FileStream input = new FileStream( source, FileMode.Open, FileAccess.Read, FileShare.None ) )
			using( FileStream output = new FileStream( dest, FileMode.CreateNew, FileAccess.Write ) ) {
				input.CopyTo( output );
			}
		}

		static string DataSource( string connection )
		{
			DbConnectionStringBuilder builder = new DbConnectionStringBuilder();
			builder.ConnectionString = connection;
			return builder.ContainsKey( "Data Source" ) ? (string)builder["Data Source"] : "";
		}
	}
}
