using System;
using System.Linq;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.IntegrationViews.Commands;
using Draviria.MotorProgrammingUI;
using Syritia.Components;
using Xunit;

// The program jobs on the drive: the WJ200 drive connected over Modbus TCP to the stand-in drive on this machine.
// One collection with the editor tests: each bench registers the DTMs and answers every open dialog, so they run one at a time.
[Collection("Bench")]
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
		// Online, the state the editor reads as "Ready", comes with the drive's online notice.
		Assert.True(Bench.WaitFor(() => ((IProgramDownloadCommand)bench.Editor).GetCommandState() == CommandStates.Enabled), string.Join("\n", bench.Dialogs));
	}

	[Fact]
	public void CompiledProgramIsDownloadedAndUploadsBack()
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
			bench.Run(() => ((IProgramNewCommand)editor).Execute());
			bench.Run(() => ((IProgramUploadCommand)editor).Execute());
			Assert.True(bench.Dialogs.Any(d => d.Contains("The program was uploaded.")), string.Join("\n", bench.Dialogs));
			// The drive keeps no subroutine names: the upload names them anew.
			Assert.Equal(new[] { "start|", "call|SUB1", "end|", "sub|SUB1", "U(00)=|5", "return|" }, Rows(editor));
		}
	}

	[Fact]
	public void PasswordEepromAndClearJobsRunOnTheDrive()
	{
		int port = DriveSimProcess.FreePort();
		using (new DriveSimProcess("--tcp", "127.0.0.1:" + port))
		using (var bench = new Bench(port))
		{
			ProgrammingEditor editor = bench.Editor;
			Connect(bench);
			// The password dialog reads the drive's password state; a password is typed twice and set.
			bool typed = false;
			bench.Answer = f =>
			{
				if (f.GetType().Name != "PasswordSet" || typed) return false;
				typed = true;
				foreach (Control box in Bench.AllControls(f).Where(c => c.Name == "passwordTbx" || c.Name == "passwordCheckTbx")) box.Text = "abc";
				var set = (Button)Bench.AllControls(f).First(c => c.Name == "setBtn");
				f.BeginInvoke((Action)set.PerformClick);
				return true;
			};
			bench.Run(() => ((IProgramPasswordSetCommand)editor).Execute());
			bench.Run(() => ((IProgramSaveCommand)editor).Execute(true));
			bench.Run(() => ((IProgramLoadCommand)editor).Execute());
			bench.Run(() => ((IProgramClearCommand)editor).Execute());
			string dialogs = string.Join("\n", bench.Dialogs);
			foreach (string done in new[] { "The password was set.", "saved to the EEPROM", "loaded from the EEPROM", "The programs were cleared." })
				Assert.True(dialogs.Contains(done), done + "\n" + dialogs);
		}
	}
}
