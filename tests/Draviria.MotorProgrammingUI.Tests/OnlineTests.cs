using System;
using System.Linq;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.IntegrationViews.Commands;
using Draviria.MotorProgrammingUI;
using Syritia.Components;
using Xunit;

// The program jobs on the drive: the WJ200 drive connected over Modbus TCP to the stand-in drive on this machine.
public class OnlineTests
{
	private static readonly string[][] Program =
	{
		new[] { "", "start" }, new[] { "", "call", "S1" }, new[] { "", "end" },
		new[] { "", "sub", "S1" }, new[] { "", "U(00)=", "5" }, new[] { "", "return" },
	};

	private static void Write(ProgrammingEditor editor)
	{
		DataGridView grid = editor.programGridViews[0];
		for (int r = 0; r < Program.Length; r++)
			for (int c = 0; c < Program[r].Length; c++)
				grid[c + 1, r].Value = Program[r][c];
	}

	private static string[] Rows(ProgrammingEditor editor)
	{
		DataGridView grid = editor.programGridViews[0];
		return Enumerable.Range(0, 6).Select(r => string.Join("|", Enumerable.Range(2, 2).Select(c => Convert.ToString(grid[c, r].Value)))).ToArray();
	}

	private static void Connect(Bench bench)
	{
		Assert.Equal(CommandStates.Disabled, ((IProgramDownloadCommand)bench.Editor).GetCommandState());
		bench.Configuration.Connect(bench.Drive);
		Assert.True(Bench.WaitFor(() => bench.Drive.IsConnected), string.Join("\n", bench.Dialogs));
		// The drive's "Ready" comes with the container's device status notice, which nothing raises yet (012's
		// DeviceStatusUpdated): the test gives the device that status.
		((Device)bench.Drive).UpdateStatus(DeviceStatusTypes.Ready);
		Assert.Equal(CommandStates.Enabled, ((IProgramDownloadCommand)bench.Editor).GetCommandState());
	}

	[Fact(Skip = "the drive DTM's program download over Modbus TCP ends without success against the stand-in drive (issue 8, open)")]
	public void CompiledProgramIsDownloadedToTheDrive()
	{
		int port = DriveSimProcess.FreePort();
		using (new DriveSimProcess("--tcp", "127.0.0.1:" + port))
		using (var bench = new Bench(port))
		{
			ProgrammingEditor editor = bench.Editor;
			Connect(bench);
			Write(editor);
			bench.Run(() => ((IProgramCompileDownloadCommand)editor).Execute());
			Assert.True(editor.C_Compile_OK, string.Join("\n", bench.Dialogs));
			// The download ran to its end: the drive DTM then asks whether to keep the program in the drive's EEPROM.
			Assert.Contains(bench.Dialogs, d => d.StartsWith("ProgressDialog"));
			Assert.DoesNotContain(bench.Dialogs, d => d.Contains("The download failed.") || d.Contains("rror"));
			Assert.Equal(2, bench.Dialogs.Count(d => d.StartsWith("MessageBoxForm")));
		}
	}
}
