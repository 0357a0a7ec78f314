using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Draviria.InvSafetyParameter;
using Xunit;

public class SafetyParameterTests
{
    private static ParameterDefinitions Definitions()
    {
        return new FileHelper().LoadParameterDefinitions();
    }

    private static ParameterDefinition Def(ParameterDefinitions defs, string no)
    {
        return defs.GetParameter(no);
    }

    private static CommunicationResult Upload(FakeDrive drive, Blocks blocks, string password, ParameterDefinitions defs)
    {
        return new Communicator(new SafetyTransferChannel(drive)).Upload(blocks, password, defs.MaxBlock, defs);
    }

    [Fact]
    public void ShippedDefinitionsFileParses()
    {
        ParameterDefinitions defs = Definitions();
        Assert.Equal("30", defs.ModelCode);
        Assert.Equal("01", defs.ParameterVersion);
        Assert.Equal(6, defs.ParameterDefinitionList.Count);
        Assert.Equal(48, defs.GetCrc32TargetSize());
        Assert.Equal("1: Enabled", Def(defs, "S001").GetValueText(1));
        Assert.Equal("Dual channel", Def(defs, "S002").DefaultDataText);
        Assert.Equal("1.00", Def(defs, "S003").DefaultDataText);
        Assert.True(Def(defs, "S005").IsSigned);
    }

    [Fact]
    public void SignInTakesTheRegisteredAccountAndRefusesAWrongPassword()
    {
        Assert.True(new FileHelper().SaveAccountFile("admin", "abc123"));
        Assert.NotEqual("abc123", File.ReadAllLines(FileHelper.AccountFilePath)[1]);

        using (AuthenticationWindow window = new AuthenticationWindow(new FakeDrive()))
        {
            window.Show();
            TextBox user = (TextBox)typeof(AuthenticationWindow).GetField("TxtUserName", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window);
            TextBox password = (TextBox)typeof(AuthenticationWindow).GetField("TxtPassword", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window);
            MethodInfo login = typeof(AuthenticationWindow).GetMethod("OnBtnLoginClick", BindingFlags.NonPublic | BindingFlags.Instance);

            // The refusal shows a message box; a person closes it.
            int boxes = 0;
            Timer closer = new Timer();
            closer.Interval = 200;
            closer.Tick += delegate
            {
                foreach (Form form in new List<Form>(Application.OpenForms.Cast()))
                {
                    if (form != window) { boxes++; form.Close(); }
                }
            };
            closer.Start();
            user.Text = "admin";
            password.Text = "abc124";
            login.Invoke(window, null);
            closer.Stop();
            Assert.Equal(1, boxes);
            Assert.Equal(DialogResult.None, window.DialogResult);
            Assert.Equal("", password.Text);

            password.Text = "abc123";
            login.Invoke(window, null);
            Assert.Equal(DialogResult.OK, window.DialogResult);
        }
    }

    [Fact]
    public void ReadBlocksGivesTheDrivesValues()
    {
        ParameterDefinitions defs = Definitions();
        FakeDrive drive = new FakeDrive();
        drive.Blocks[1][4] = 0x58; drive.Blocks[1][5] = 0x02;   // S004 = 600 -> 60.0 Hz
        drive.Blocks[2][0] = 0xFB; drive.Blocks[2][1] = 0xFF;   // S005 = -5 -> -0.5 Hz
        Blocks blocks = new Blocks();

        CommunicationResult result = Upload(drive, blocks, "pass1", defs);

        Assert.Equal(TextId.Unspecified, result.ErrorMessageId);
        Assert.Equal(3, blocks.Count);
        Assert.Equal(600, blocks.GetValue(Def(defs, "S004")));
        Assert.Equal("-0.5", Def(defs, "S005").GetValueText(blocks.GetValue(Def(defs, "S005"))));
        Assert.Equal("02", result.Parameters["RevLow"]);
        Assert.Equal(0, drive.BadFrames);
    }

    [Fact]
    public void WriteBlocksStoresTheValuesAndTheirCrc()
    {
        ParameterDefinitions defs = Definitions();
        FakeDrive drive = new FakeDrive();
        Blocks blocks = Blocks.CreateEmpty(defs);
        blocks.SetValue(Def(defs, "S006"), 100000);
        blocks.SetValue(Def(defs, "S005"), -100);
        blocks.SetCrc32(defs);

        CommunicationResult result = new Communicator(new SafetyTransferChannel(drive)).Download(blocks, "pass1", defs);

        Assert.Equal(TextId.Unspecified, result.ErrorMessageId);
        Assert.Equal(0, drive.BadFrames);
        Assert.Equal(new byte[] { 0x9C, 0xFF, 0xA0, 0x86, 0x01, 0x00 }, new ArraySegment<byte>(drive.Blocks[2], 0, 6));
        byte[] covered = new byte[48];
        drive.Blocks[1].CopyTo(covered, 0);
        drive.Blocks[2].CopyTo(covered, 24);
        Assert.Equal(DriveSim.SafetyOption.Crc32(covered, 0, 48), BitConverter.ToUInt32(drive.Blocks[3], 0));
        Assert.Contains((byte)0x69, drive.Commands);
    }

    [Fact]
    public void ChangedPasswordIsTheOnlyOneTheDriveTakes()
    {
        ParameterDefinitions defs = Definitions();
        FakeDrive drive = new FakeDrive();

        CommunicationResult result = new Communicator(new SafetyTransferChannel(drive)).ChangePassword("pass1", "Secret9", defs);

        Assert.Equal(TextId.Unspecified, result.ErrorMessageId);
        Assert.Equal("Secret9", drive.Password);
        Assert.Equal(TextId.M023E, Upload(drive, new Blocks(), "pass1", defs).ErrorMessageId);
        Assert.Equal(TextId.Unspecified, Upload(drive, new Blocks(), "Secret9", defs).ErrorMessageId);
    }

    [Fact]
    public void ReplyWithBadCrcFailsTheRead()
    {
        ParameterDefinitions defs = Definitions();
        FakeDrive drive = new FakeDrive();
        drive.CorruptReplies = true;

        CommunicationResult result = Upload(drive, new Blocks(), "pass1", defs);

        Assert.True(result.IsTimeout);
        Assert.Equal(TextId.M022E, result.ErrorMessageId);
    }

    [Fact]
    public void BusyDriveIsAskedAgain()
    {
        ParameterDefinitions defs = Definitions();
        FakeDrive drive = new FakeDrive();
        drive.Uncomplete[0x61] = new KeyValuePair<byte, int>(51, 3);

        CommunicationResult result = Upload(drive, new Blocks(), "pass1", defs);

        Assert.Equal(TextId.Unspecified, result.ErrorMessageId);
        Assert.Equal(4, drive.Commands.FindAll(c => c == 0x61).Count);
    }

    [Fact]
    public void SequenceErrorOnClosingCountsOnlyInTheMiddleOfAWrite()
    {
        ParameterDefinitions defs = Definitions();
        FakeDrive drive = new FakeDrive();
        drive.Uncomplete[0x6C] = new KeyValuePair<byte, int>(50, 1);
        Assert.Equal(TextId.Unspecified, Upload(drive, new Blocks(), "pass1", defs).ErrorMessageId);

        drive.Uncomplete[0x6C] = new KeyValuePair<byte, int>(50, 1);
        CommunicationResult result = new Communicator(new SafetyTransferChannel(drive)).Download(Blocks.CreateEmpty(defs), "pass1", defs);
        Assert.Equal(TextId.M021E, result.ErrorMessageId);

        drive.Uncomplete[0x64] = new KeyValuePair<byte, int>(50, 1);
        Assert.Equal(TextId.M026E, Upload(drive, new Blocks(), "pass1", defs).ErrorMessageId);
    }

    [Fact]
    public void EditCellRefusesBadValuesAndCollectsGoodOnes()
    {
        ParameterDefinitions defs = Definitions();
        using (DataGridView grid = new DataGridView())
        {
            for (int i = 0; i < 7; i++) grid.Columns.Add("c" + i, "c" + i);
            ParameterRows rows = new ParameterRows();
            ParameterRow row = new ParameterRow(new Parameter(Def(defs, "S004"), 600), new Parameter(Def(defs, "S004"), 600), grid);
            rows.Add(row);
            grid.Rows.Add(row);
            UIHelper.IsModified = false;
            DataGridViewCell cell = (DataGridViewCell)row.EditCell;

            cell.Value = "400.1";
            Assert.True(rows.HasError);
            cell.Value = "45.55";
            Assert.True(rows.HasError);
            cell.Value = "45.5";
            Assert.False(rows.HasError);
            Assert.True(UIHelper.IsModified);
            rows.CollectData();
            Assert.Equal(455, row.EditValue.Value);
            Assert.Equal("\"S004\",455,\"45.5\"", row.EditValue.Stringfy());
        }
    }
}

static class FormCollectionExtensions
{
    public static IEnumerable<Form> Cast(this FormCollection forms)
    {
        foreach (Form form in forms) yield return form;
    }
}
