/*
 * Compacts the Jet database named by the first argument into a temporary file through JRO, then
 * copies the result over the original, retrying up to ten times one second apart; on the last
 * failure it prints the error and sets exit code 1.
 */
using System;
using System.IO;
using System.Threading;
using JRO;


namespace OptimizationBatch
{
	class Program
	{
		static void Main( string[] args )
		{
			int COUNT = 10;
			int INTERVAL = 1000;

			JetEngine jetEngine = new JetEngineClass();

			string head = "Provider=Microsoft.Jet.OLEDB.4.0;";
			string solutionPath = "";

			string compactedPath = Path.GetTempFileName();
			// GetTempFileName creates an empty file, so it is removed here to keep only the name
			// as the compaction target.
			File.Delete( compactedPath );

			for( int i = 0 ; i < COUNT ; i++ ) {
				try {
					if( 1 <= args.Length ) {
						solutionPath = args[0];
					}
					jetEngine.CompactDatabase(
						head + "Data Source=" + solutionPath,
						head + "Data Source=" + compactedPath
						);
					File.Copy( compactedPath, solutionPath, true );
				}
				catch( Exception ex ) {
					// Each retry compacts into the same path again, so any leftover output is
					// removed first.
					if( File.Exists( compactedPath ) ) {
						File.Delete( compactedPath );
					}
					if( i == COUNT - 1 ) {
						Console.Error.WriteLine( ex.Message );
						Environment.ExitCode = 1;
						break;
					}
					Thread.Sleep( INTERVAL );
					continue;
				}

				break;
			}
		}
	}
}
