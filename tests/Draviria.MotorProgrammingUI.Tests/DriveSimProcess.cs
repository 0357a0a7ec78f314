using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;

/// <summary>The stand-in drive (bin/DriveSim.exe) for one test, started as the Modbus tests start it; Dispose ends it.</summary>
public sealed class DriveSimProcess : IDisposable
{
	private readonly Process process;

	public static string RepoRoot
	{
		get { return Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..")); }
	}

	public DriveSimProcess(params string[] options)
	{
		string exe = Path.Combine(RepoRoot, "bin", "DriveSim.exe");
		string data = Path.Combine(RepoRoot, "014_DraviriaInverter", "src", "Data");
		var start = new ProcessStartInfo("mono", "\"" + exe + "\" --data \"" + data + "\" " + string.Join(" ", options))
		{
			UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true
		};
		process = Process.Start(start);
		string line = process.StandardOutput.ReadLine();
		if (line == null || !line.StartsWith("ready"))
		{
			Dispose();
			throw new InvalidOperationException("DriveSim did not start: " + line);
		}
	}

	/// <summary>A control line on the drive's standard input ("run 1" ...).</summary>
	public void Send(string line)
	{
		process.StandardInput.WriteLine(line);
	}

	public static int FreePort()
	{
		var listener = new TcpListener(IPAddress.Loopback, 0);
		listener.Start();
		int port = ((IPEndPoint)listener.LocalEndpoint).Port;
		listener.Stop();
		return port;
	}

	public void Dispose()
	{
		try
		{
			process.StandardInput.WriteLine("quit");
			process.StandardInput.Flush();
		}
		catch (IOException)
		{
		}
		if (!process.WaitForExit(5000)) process.Kill();
		process.Dispose();
	}
}
