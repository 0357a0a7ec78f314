using System.IO;
using System.Reflection;
using Xunit;

public class ProgramTests
{
	// Program is internal with a private Main, so it is run through reflection on the exe assembly.
	static void RunMain(params string[] args)
	{
		Assembly.Load("OptimizationBatch").GetType("OptimizationBatch.Program")
			.GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic)
			.Invoke(null, new object[] { args });
	}

	[Fact]
	public void CompactsFileInPlaceKeepingItsContent()
	{
		string path = Path.GetTempFileName();
		byte[] content = { 0, 1, 2, 3, 250, 251, 252, 253 };
		File.WriteAllBytes(path, content);
		File.SetLastWriteTime(path, new System.DateTime(2000, 1, 1));
		try {
			RunMain(path);
			// The compacted copy was written back over the file, and it reads back the same.
			Assert.True(File.GetLastWriteTime(path).Year > 2000);
			Assert.Equal(content, File.ReadAllBytes(path));
		}
		finally {
			File.Delete(path);
		}
	}

	[Fact]
	public void AFileThatCannotBeCompactedEndsWithAFailingExitCode()
	{
		try {
			RunMain(Path.Combine(Path.GetTempPath(), "no-such-solution.mdb"));
			Assert.Equal(1, System.Environment.ExitCode);
		}
		finally {
			System.Environment.ExitCode = 0;
		}
	}
}
