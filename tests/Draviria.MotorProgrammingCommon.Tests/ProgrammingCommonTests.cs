using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Draviria.MotorProgrammingCommon;
using Xunit;

public class ProgrammingCommonTests
{
	// A tiny definition set: start(1), end(2), sub(3), return(4), LABEL(5), assignment V=N (6), call R (7).
	static string Prg(int id, string name, string fmt0, string fmt1, string mask0, string mask1, string valMask, string addrPrg, string addrMask)
	{
		var f = new List<string> { id.ToString(), name, "0", "0", "0", "4", "&H0" + id + "000000", "&HFF000000", "&H00000000",
			fmt0, fmt1, "", "", "", "", "", "0", name, "", "", "", "", "", "",
			mask0, mask1, "", "", "", "", "", valMask, addrPrg, "", "", addrMask, "", "", "", "" };
		return string.Join(",", f);
	}

	static ProgrammingCommon Load(params string[] skip)
	{
		string spec = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
		Directory.CreateDirectory(spec + "Data\\T_Program");
		var files = new Dictionary<string, string[]>
		{
			{ "variable.csv", new[] { "0,1,3,0,-16,U(00),0", "1,1,3,0,-16,U(01),0", "2,1,1,0,16,X00,0" } },
			{ "Data.csv", new[] { "TaskMax,1", "Line,8", "CodeDataSize,1024", "TaskNum,2", "PassWord,8", "IsLittleEndian,0", "Work,2,0", "TaskEntryPoint,2,1", "U(),0,2" } },
			{ "Format.csv", new[] { "Command,M,<Cmd>,0,0,0,1", "Label,L,<Label>,0,0,0,1", "Sub,R,<Sub>,0,0,0,1", "Dest,V,<Var>,1,2,0,1", "Value,N,<Value>,1,1,0,1" } },
			{ "ProgramItem.csv", new[] { "Cmd,start,16,1,0,0,1,Start", ",call,16,7,0,0,1,Call", "Var,U(00),0,0,0,3,1,U0" } },
			{ "Program.csv", new[] {
				Prg(1, "start", "M", "", "", "", "", "", ""), Prg(2, "end", "M", "", "", "", "", "", ""),
				Prg(3, "sub", "M", "R", "", "&H000000FF", "", "", ""), Prg(4, "return", "M", "", "", "", "", "", ""),
				Prg(5, "LABEL", "M", "", "", "", "", "", "&H0000FFFF"),
				Prg(6, "LET", "V", "N", "&H0000FF00", "@&H000000FF", "&H00030000", "", ""),
				Prg(7, "call", "M", "R", "", "&H000000FF", "", "R", "&H0000FF00") } },
		};
		foreach (var f in files)
			if (!skip.Contains(f.Key))
				File.WriteAllText(spec + "Data\\T_Program\\" + f.Key, string.Join("\r\n", f.Value) + "\r\n", Encoding.Unicode);
		var pc = new ProgrammingCommon();
		pc.EzSQLogFlag = 0;
		pc.setPath(spec, spec);
		pc.FilePrefixName = "T";
		pc.getVariableInfo();
		pc.getDataInfo();
		pc.getFormatInfo();
		pc.getProgramItemInfo();
		pc.getProgramInfo();
		Directory.Delete(spec, true);
		return pc;
	}

	static ProgrammingCommon Editor(params string[][] rows)
	{
		var pc = Load();
		pc.changeMaxSize();
		pc.setFormatList();
		var grid = new DataGridView { ColumnCount = 10, RowCount = 8 };
		var task = new prgEditTaskInfo { TaskName = "Task1", PrgLine = rows.Length };
		for (int r = 0; r < grid.RowCount; r++)
			task.PrgEditTbl.Add(new prgEditInfo());
		for (int r = 0; r < rows.Length; r++)
			for (int c = 0; c < rows[r].Length; c++)
				grid[c + 1, r].Value = rows[r][c];
		pc.gridView = grid;
		pc.PrgEditTask.Add(task);
		pc.Last_CNT = rows.Length;
		return pc;
	}

	static readonly string[][] Program =
	{
		new[] { "", "start" }, new[] { "", "call", "S1" }, new[] { "", "end" },
		new[] { "", "sub", "S1" }, new[] { "", "U(00)=", "5" }, new[] { "", "return" },
	};

	[Fact]
	public void LoadsTheDefinitionFiles()
	{
		var t = Load().programmingTbl;
		Assert.Equal(7, t.ProgramTbl.Count);
		Assert.Equal(5, t.LabelTbl.PrgID);
		Assert.True(t.ProgramTbl[5].mask.valflg[1]);
		Assert.Equal("&H000000FF", t.ProgramTbl[5].mask.mask[1]);
		Assert.True(t.VariableTbl[0].signedFlag);
		Assert.Equal(2, t.DataTbl[0].size);
		Assert.Equal(1, t.ProgramSettingTbl.programTask.EntryPoint.Count);
		Assert.Equal(new[] { 2, 1 }, t.ProgramItemTbl.Select(g => g.prgItems.Count));
	}

	[Fact]
	public void MissingDefinitionFileFailsItsLoader()
	{
		var pc = Load("Format.csv");
		Assert.False(pc.getFormatInfo());
		Assert.Null(pc.programmingTbl.FormatTbl);
	}

	[Fact]
	public void CompilesMainAndSubroutineToByteCode()
	{
		var pc = Editor(Program);
		Assert.True(pc.Compile(0));
		// call carries the subroutine number and its code address 12; U(00)=5 sets the literal flag in byte 1.
		Assert.Equal(new byte[] { 1, 0, 0, 0, 7, 0, 12, 1, 2, 0, 0, 0, 3, 0, 0, 1, 6, 1, 0, 5, 4, 0, 0, 0 }, pc.PrgCodeData.CDatas[0].dt);
	}

	[Fact]
	public void ANumberWithTheDecimalsOfItsScaleCompilesToItsScaledValue()
	{
		// 1.15 * 100 is 114.99999999999999 in double arithmetic
		var pc = Editor(new[] { "", "start" }, new[] { "", "U(00)=", "1.15" }, new[] { "", "end" });
		pc.programmingTbl.FormatTbl[4].dataScale = 100;
		Assert.True(pc.Compile(0));
		Assert.Equal(new byte[] { 6, 1, 0, 115 }, pc.PrgCodeData.CDatas[0].dt.GetRange(4, 4));
	}

	[Fact]
	public void CodeOutsideTheMainBlockIsRejected()
	{
		var pc = Editor(new[] { "", "start" }, new[] { "", "end" }, new[] { "", "U(00)=", "5" });
		Assert.False(pc.Source_Check(0));
		Assert.Equal(2, pc.errorLine);
	}

	[Fact]
	public void SubroutineWithoutReturnIsRejectedAtItsStart()
	{
		var pc = Editor(new[] { "", "start" }, new[] { "", "end" }, new[] { "", "sub", "S1" }, new[] { "", "U(00)=", "5" });
		Assert.False(pc.Source_Check(0));
		Assert.Equal(2, pc.errorLine);
	}

	[Fact]
	public void CallOfAnUnknownSubroutineFailsOnItsArgument()
	{
		var pc = Editor(new[] { "", "start" }, new[] { "", "call", "S9" }, new[] { "", "end" });
		Assert.False(pc.Source_Check(0));
		Assert.Equal(1, pc.errorLine);
		Assert.Equal(3, pc.errorPoint);
	}

	[Fact]
	public void ASubLineOffersTheNameOfItsSubroutine()
	{
		// a second "sub" with no name yet: its name cell lists SUB2, as an upload names it
		var pc = Editor(new[] { "", "start" }, new[] { "", "end" }, new[] { "", "sub", "S1" }, new[] { "", "return" }, new[] { "", "sub" });
		pc.setSubName();
		pc.gridView.CurrentCell = pc.gridView[3, 4];
		Assert.Contains("SUB2", pc.setCombListAndButton(3));
	}

	static List<byte> Download(ProgrammingCommon pc)
	{
		pc.PrgCodeInfo.PrgName = "P1";
		pc.PrgCodeInfo.prgSize = 24;
		pc.PrgCodeInfo.PrgLine = 6;
		Assert.True(pc.setValue());
		pc.PrgCodeData.TaskNum = 1;
		pc.PrgCodeData.EntryPointDatas.Add(0);
		pc.PrgCodeData.UDatas.Add(new UserData { name = "U()", size = 2, dt = new List<double> { -2, 7 } });
		return pc.PrgCodeDataToByteList(pc.PrgCodeData);
	}

	[Fact]
	public void ByteListRoundTripsInTheDeviceByteOrder()
	{
		var pc = Editor(Program);
		Assert.True(pc.Compile(0));
		var bytes = Download(pc);
		// big-endian device: program size 24 at bytes 88..91, U(00) = -2 at 96, code in word order after 256.
		Assert.Equal(new byte[] { 0, 0, 0, 24 }, bytes.GetRange(88, 4));
		Assert.Equal(new byte[] { 0xFF, 0xFE }, bytes.GetRange(96, 2));
		Assert.Equal(new byte[] { 1, 0, 0, 0, 7, 0, 12, 1 }, bytes.GetRange(256, 8));
		var back = pc.ByteListToPrgCodeData(bytes);
		Assert.Equal(new double[] { -2, 7 }, back.UDatas[0].dt);
		Assert.Equal(1, back.TaskNum);
		Assert.Equal(24, back.CDatas[0].dt.Count);
		Assert.Equal(24, BitConverter.ToInt32(back.prgSizeB, 0));
	}

	[Fact]
	public void BuildingTheDownloadTwiceGivesTheSameBytes()
	{
		var pc = Editor(Program);
		Assert.True(pc.Compile(0));
		Assert.Equal(Download(pc), pc.PrgCodeDataToByteList(pc.PrgCodeData));
	}

	[Fact]
	public void DecompilesUploadedCodeIntoTheGrid()
	{
		var pc = Editor(Program);
		Assert.True(pc.Compile(0));
		pc.ULPrgCodeData = pc.ByteListToPrgCodeData(Download(pc));
		pc.UpDataSet(pc.ULPrgCodeData);
		var grid = new DataGridView { ColumnCount = 10, RowCount = 8 };
		Assert.True(pc.DeCompileCode(grid, 0));
		string Row(int r) => string.Join("|", Enumerable.Range(2, 2).Select(c => grid[c, r].Value as string));
		Assert.Equal(new[] { "start|", "call|SUB1", "end|", "sub|SUB1", "U(00)=|5", "return|" }, Enumerable.Range(0, 6).Select(Row));
	}

	[Fact]
	public void StringHelpersReadHexAndReportOverflow()
	{
		var pc = new ProgrammingCommon();
		Assert.Equal(0xF0, pc.strToByte("&H0F0"));
		Assert.Equal("BC", pc.Mid("ABCD", 2, 2));
		Assert.False(pc.CheckCLng("99999999999999999999", out long v, out int errno));
		Assert.Equal(6, errno);
	}
}
