using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.IntegrationUI;
using Draviria.IntegrationViews.Commands;
using Draviria.MotorProgrammingUI;
using Syritia.Components;
using Xunit;

// The drive program editor (019) on the WJ200 definition (014's Data/WJ200_Program), its program kept in the project
// (018), driven through the commands the menus give it; online jobs against the stand-in drive.
[Collection("Bench")]
public class ProgramEditorTests
{
	// Main program calling a subroutine that sets U(00) to 5.
	private static readonly string[][] Program =
	{
		new[] { "", "start" }, new[] { "", "call", "S1" }, new[] { "", "end" },
		new[] { "", "sub", "S1" }, new[] { "", "U(00)=", "5" }, new[] { "", "return" },
	};

	private static T Field<T>(ProgrammingEditor editor, string name)
	{
		return (T)typeof(ProgrammingEditor).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(editor);
	}

	private static object Call(ProgrammingEditor editor, string name, params object[] arguments)
	{
		return typeof(ProgrammingEditor).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(editor, arguments);
	}

	private static bool Click(Form form, string text)
	{
		Button button = Bench.AllControls(form).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == text);
		if (button != null) button.PerformClick();
		return button != null;
	}

	private static DataGridView Grid(ProgrammingEditor editor, int task = 0)
	{
		return editor.programGridViews[task];
	}

	private static void Write(ProgrammingEditor editor, string[][] rows)
	{
		DataGridView grid = Grid(editor);
		for (int r = 0; r < rows.Length; r++)
			for (int c = 0; c < rows[r].Length; c++)
				grid[c + 1, r].Value = rows[r][c];
	}

	/// <summary>Rows as "label|mnemonic|parameter1", as far as the program goes.</summary>
	private static string[] Rows(ProgrammingEditor editor, int count)
	{
		DataGridView grid = Grid(editor);
		return Enumerable.Range(0, count).Select(r => string.Join("|", Enumerable.Range(1, 3).Select(c => Convert.ToString(grid[c, r].Value)))).ToArray();
	}

	private static readonly string[] Written = { "|start|", "|call|S1", "|end|", "|sub|S1", "|U(00)=|5", "|return|" };

	[Fact]
	public void NewAddAndDelKeepTheTasks()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			Assert.True(editor.ProgramDisplay_OK, string.Join("\n", bench.Dialogs));
			TabControl tasks = Field<TabControl>(editor, "TaskTabControl");
			bench.Run(() => ((IProgramAddCommand)editor).Execute());
			Assert.Equal(2, tasks.TabCount);
			// TaskMax of the definition is 2: a third is refused.
			bench.Run(() => ((IProgramAddCommand)editor).Execute());
			Assert.Equal(2, tasks.TabCount);
			Assert.Contains(bench.Dialogs, d => d.Contains("No more tasks"));
			bench.Run(() => ((IProgramDelCommand)editor).Execute());
			Assert.Equal(1, tasks.TabCount);
			Assert.Equal(CommandStates.Disabled, ((IProgramDelCommand)editor).GetCommandState());

			Write(editor, Program);
			bench.Run(() => ((IProgramNewCommand)editor).Execute());
			Assert.Equal(new[] { "|start|", "|end|", "||" }, Rows(editor, 3));
			Assert.True(editor.IsDirty);
		}
	}

	[Fact]
	public void CutPasteInsertAndDeleteMoveRows()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			Write(editor, Program);
			DataGridView grid = Grid(editor);
			grid.Focus();
			// Copy row 5 (U(00)=5), paste it over row 7.
			grid.CurrentCell = grid[1, 4];
			grid.ClearSelection();
			grid.Rows[4].Selected = true;
			bench.Run(() => ((IEditCopyCommand)editor).Execute());
			grid.CurrentCell = grid[1, 6];
			grid.ClearSelection();
			grid.Rows[6].Selected = true;
			bench.Run(() => ((IEditPasteCommand)editor).Execute());
			Assert.Equal("|U(00)=|5", Rows(editor, 7)[6]);
			// Insert an empty row before row 2, then delete it again.
			grid.CurrentCell = grid[1, 1];
			grid.ClearSelection();
			grid.Rows[1].Selected = true;
			bench.Run(() => ((IEditInsertCommand)editor).Execute());
			Assert.Equal(new[] { "|start|", "||", "|call|S1" }, Rows(editor, 3));
			bench.Run(() => ((IEditDeleteCommand)editor).Execute());
			Assert.Equal(new[] { "|start|", "|call|S1" }, Rows(editor, 2));
			// Cut row 7 (the pasted copy).
			grid.CurrentCell = grid[1, 6];
			grid.ClearSelection();
			grid.Rows[6].Selected = true;
			bench.Run(() => ((IEditCutCommand)editor).Execute());
			Assert.Equal("||", Rows(editor, 7)[6]);
		}
	}

	[Fact]
	public void FindAllListsTheRowsAndJumpsBack()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			Write(editor, Program);
			bench.Run(() => ((IEditFindCommand)editor).Execute());
			Form search = Application.OpenForms.OfType<SearchDialog>().Single();
			Bench.AllControls(search).OfType<TextBox>().First(t => t.Name == "SearchSearchTextBox").Text = "S1";
			bench.Run(() => Bench.AllControls(search).OfType<Button>().First(b => b.Name == "SearchAllSearchBtn").PerformClick());
			Uri[] jumps = bench.EditorFrame.Log.Lines.Where(l => l.Value != null).Select(l => l.Value).ToArray();
			Assert.Equal(2, jumps.Length);
			// motorprogramming:tag/program/function tab/task tab/line: the device and program that 016's jump resolves.
			Assert.Equal(Uri.EscapeDataString(bench.Program.DisplayName) + "/", jumps[1].Segments[1]);
			Assert.Equal("4", jumps[1].Segments.Last());

			Grid(editor).CurrentCell = Grid(editor)[1, 0];
			((IJumpableUri)editor).Jump(jumps[1], null);
			Assert.Equal(3, Grid(editor).CurrentCell.RowIndex);

			// Replace all on the replace page: S1 becomes S2 in both rows.
			TabControl pages = Bench.AllControls(search).OfType<TabControl>().Single();
			pages.SelectedIndex = 1;
			Bench.AllControls(search).OfType<TextBox>().First(t => t.Name == "ReplaceSearchTextBox").Text = "S1";
			Bench.AllControls(search).OfType<TextBox>().First(t => t.Name == "ReplaceReplaceTextBox").Text = "S2";
			bench.Run(() => Bench.AllControls(search).OfType<Button>().First(b => b.Name == "ReplaceAllReplaceBtn").PerformClick());
			Assert.Equal(new[] { "|call|S2", "|end|", "|sub|S2" }, Rows(editor, 4).Skip(1));
			search.Close();
		}
	}

	[Fact]
	public void FindOpensWithOneDataTable()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			// A definition with a single data table: the data page has one tab.
			Field<TabControl>(editor, "DataTabControl").TabPages.RemoveAt(1);
			Grid(editor).CurrentCell = Grid(editor)[2, 0];
			bench.Run(() => ((IEditFindCommand)editor).Execute());
			Form search = Application.OpenForms.OfType<SearchDialog>().Single();
			TabControl pages = Bench.AllControls(search).OfType<TabControl>().Single();
			pages.SelectedIndex = 1;
			Assert.Equal(1, pages.SelectedIndex);
			search.Close();
		}
	}

	[Fact]
	public void CompileMakesTheCodeAndAnErrorPointsAtItsLine()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			Write(editor, Program);
			bench.Run(() => ((IProgramCompileCommand)editor).Execute());
			Assert.True(editor.C_Compile_OK, string.Join("\n", bench.Dialogs));
			Assert.Contains(bench.Dialogs, d => d.Contains("The program was compiled.") && d.Contains("24 byte"));

			// A command after end lies outside every block.
			Grid(editor)[2, 6].Value = "U(01)=";
			Grid(editor)[3, 6].Value = "1";
			bench.Dialogs.Clear();
			bench.Run(() => ((IProgramCompileCommand)editor).Execute());
			Assert.False(editor.C_Compile_OK);
			Assert.Contains(bench.Dialogs, d => d.Contains("Task1") && d.Contains("Compile check error (7 line)"));
		}
	}

	[Fact]
	public void SavedIntoTheProjectTheProgramOpensAgainAndClosingSavesEdits()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			Write(editor, Program);
			Field<TextBox>(editor, "ProgramNameTxt").Text = "Pump";
			Assert.True(editor.IsDirty);
			Assert.True(editor.SaveProgramToProject());
			Assert.False(editor.IsDirty);
			Assert.Equal("Pump", bench.Program.ProgramName);

			// A second editor on the same program shows it as saved.
			var again = new ProgrammingEditor { Device = bench.Drive, ProgramData = bench.Program };
			again.EditorFrame = new Bench.Frame(again, bench.Store);
			var window = new Form();
			window.Controls.Add(again);
			window.Show();
			Application.DoEvents();
			Assert.Equal(Written, Rows(again, 6));
			Assert.Equal("Pump", Field<TextBox>(again, "ProgramNameTxt").Text);
			Assert.False(again.IsDirty);

			// Edited and closed: the frame's closing writes the edit into the project.
			Grid(again)[3, 4].Value = "7";
			((Bench.Frame)again.EditorFrame).Close();
			Assert.Contains("\"U(00)=\",\"7\"", bench.Program.ProgramSource);
			window.Dispose();
		}
	}

	[Fact]
	public void ACloneOrCopyOfTheSavedProgramKeepsIt()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			Write(editor, Program);
			Field<TextBox>(editor, "ProgramNameTxt").Text = "Pump";
			Assert.True(editor.SaveProgramToProject());
			var program = (Syritia.Internal.ObjectStore.Model.AutomationObject)bench.Program;
			foreach (var copy in new[] { program.Clone(), program.Create(program, null, new Syritia.Internal.ObjectStore.Model.CopyArguments()) })
			{
				var data = (Draviria.IntegrationDomain.IProgramData)copy;
				Assert.Equal(bench.Program.ProgramSource, data.ProgramSource);
				Assert.Contains("\"U(00)=\",\"5\"", data.ProgramSource);
				Assert.Equal("Pump", data.ProgramName);
				Assert.Equal(bench.Program.ModifiedTime, data.ModifiedTime);
				Assert.Equal(bench.Program.ToolVersion, data.ToolVersion);
			}
		}
	}

	[Fact]
	public void ExportedProgramImportsBackAndAFileThatIsNoProgramIsRefused()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			string file = Path.Combine(Path.GetTempPath(), "ProgramEditorTests" + Guid.NewGuid().ToString("N") + ".csv");
			try
			{
				Write(editor, Program);
				Call(editor, "ExportProgrammingCode", file);
				Assert.Equal("ProgramEditorTes", File.ReadLines(file).First());
				bench.Run(() => ((IProgramNewCommand)editor).Execute());
				Assert.Equal("||", Rows(editor, 3)[2]);
				Assert.True((bool)Call(editor, "ImportProgrammingCode", file), string.Join("\n", bench.Dialogs));
				Assert.Equal(Written, Rows(editor, 6));

				// A file without tasks: the editor asks whether to go on; No keeps the program.
				File.WriteAllText(file, "hello\r\n");
				bench.Dialogs.Clear();
				bench.Answer = form => form.GetType().Name == "MessageBoxForm" && Click(form, "No");
				Assert.False((bool)Call(editor, "ImportProgrammingCode", file));
				Assert.Contains(bench.Dialogs, d => d.Contains("The tasks of the file do not match this device."));
				Assert.Equal(Written, Rows(editor, 6));
			}
			finally
			{
				File.Delete(file);
			}
		}
	}

	[Fact]
	public void AFileWithAnExtraDataTableImportsTheTablesThatFit()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			string file = Path.Combine(Path.GetTempPath(), "ProgramEditorTests" + Guid.NewGuid().ToString("N") + ".csv");
			try
			{
				Write(editor, Program);
				Call(editor, "ExportProgrammingCode", file);
				File.AppendAllText(file, "1,4\r\n\"Variable\",\"Definition\",\"Result\",\"Comment\"\r\n\"UX(00)\",\"1\",\"\",\"\"\r\n");
				Assert.True((bool)Call(editor, "ImportProgrammingCode", file), string.Join("\n", bench.Dialogs));
				Assert.Contains(bench.Dialogs, d => d.Contains("The data tables of the file do not match this device."));
				Assert.Equal(Written, Rows(editor, 6));
			}
			finally
			{
				File.Delete(file);
			}
		}
	}

	[Fact]
	public void DataFormulaTakesAHexRowAndRefusesAMissingOperand()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			DataGridView data = Bench.AllControls(Field<TabControl>(editor, "DataTabControl").TabPages[0]).OfType<DataGridView>().First();
			data[1, 0].Value = "U(01)+1";
			data[1, 1].Value = "&H10";
			bench.Run(() => editor.CalculationRun());
			Assert.Equal("17", data[2, 0].Value);
			// "(3+)" lacks an operand: refused, not worked out as 3.
			data[1, 0].Value = "2*(3+)";
			bench.Run(() => editor.CalculationRun());
			Assert.Contains(bench.Dialogs, d => d.Contains("Invalid formula"));
		}
	}

	[Fact]
	public void EnterInTheSelectorOnTheLastRowStaysThere()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			DataGridView grid = Grid(editor);
			grid.CurrentCell = grid[2, grid.RowCount - 1];
			Call(editor, "comboBox1_KeyDown", null, new KeyEventArgs(Keys.Enter));
			Assert.Equal(grid.RowCount - 1, grid.CurrentCell.RowIndex);
		}
	}

	[Fact]
	public void PrintDrawsTheSelectedProgram()
	{
		using (var bench = new Bench())
		{
			ProgrammingEditor editor = bench.Editor;
			Write(editor, Program);
			bench.Answer = form =>
			{
				if (form is Draviria.MotorProgrammingUI.PrintSelectDialog)
				{
					Bench.AllControls(form).OfType<CheckBox>().First(c => c.Name == "ProgramCheckBox").Checked = true;
					Bench.AllControls(form).OfType<Button>().First(b => b.Name == "OKBtn").PerformClick();
					return true;
				}
				// This machine has no printer: the preview reports it and is closed.
				if (form is PrintPreviewDialog) form.Close();
				return false;
			};
			bench.Run(() => ((IFilePrintCommand)editor).Execute());
			Assert.Contains(bench.Dialogs, d => d.StartsWith("PrintPreviewDialog"));

			// The page the preview would show, drawn as the print document draws it.
			using (var page = new System.Drawing.Bitmap(850, 1100))
			using (var graphics = System.Drawing.Graphics.FromImage(page))
			{
				graphics.Clear(System.Drawing.Color.White);
				Call(editor, "printDocumentProgram_BeginPrint", null, new System.Drawing.Printing.PrintEventArgs());
				var args = new System.Drawing.Printing.PrintPageEventArgs(graphics, new System.Drawing.Rectangle(50, 50, 750, 1000), new System.Drawing.Rectangle(0, 0, 850, 1100), null);
				Call(editor, "printDocumentProgram_PrintPage", null, args);
				Assert.False(args.HasMorePages);
				int dark = 0;
				for (int y = 0; y < page.Height; y += 2)
					for (int x = 0; x < page.Width; x += 2)
						if (page.GetPixel(x, y).GetBrightness() < 0.5) dark++;
				Assert.True(dark > 100);
			}
		}
	}
}
