// Members of ProgrammingEditor that the other pieces of the class, its designer code and the command interfaces it
// declares call but that were not in the repository: written from their callers, the dialogs and messages beside
// them and the drive interface (IMotorProgrammingInfo) they lead to.
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.UIFramework;
using Draviria.IntegrationUI;
using Draviria.IntegrationViews.Commands;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingUI.Properties;

namespace Draviria.MotorProgrammingUI
{
    public partial class ProgrammingEditor
    {
        #region デザイナのイベント

        private void cutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ((IEditCutCommand)this).Execute();
        }

        private void copyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ((IEditCopyCommand)this).Execute();
        }

        private void pasteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ((IEditPasteCommand)this).Execute();
        }

        private void insertToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ((IEditInsertCommand)this).Execute();
        }

        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ((IEditDeleteCommand)this).Execute();
        }

        private void findToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ((IEditFindCommand)this).Execute();
        }

        private void replaseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ((IEditReplaceCommand)this).Execute();
        }

        // Undo and redo stay disabled in the context menu (Load disables them and nothing enables them).
        private void undoToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void redoToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Task grids added after Load have only this handler: an edit marks the grid as user-changed, the program as
        /// not compiled and modified. Load fills the grid before the editor is ready, which changes nothing.
        /// </summary>
        private void programmingEditorGridView1_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (ProgramDisplay_OK)
            {
                DataGridView_CellValueChanged(sender, e);
            }
        }

        private void TaskTabControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (ProgramDisplay_OK)
            {
                currentCellChanged();
            }
        }

        /// <summary>The program name: at most 16 bytes (LenB), as the drive keeps it.</summary>
        private void ProgramNameTxt_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar) && 16 < prgCommon.LenB(ProgramNameTxt.Text + e.KeyChar))
            {
                e.Handled = true;
            }
        }

        private void ProgramNameTxt_TextChanged(object sender, EventArgs e)
        {
            if (prgCommon == null)
            {
                return;
            }
            prgCommon.PrgCodeInfo.PrgName = ProgramNameTxt.Text;
            if (ProgramDisplay_OK)
            {
                C_Compile_OK = false;
                isProgramDirty = true;
            }
        }

        private void ProgramNameTxt_Validating(object sender, CancelEventArgs e)
        {
            if (16 < prgCommon.LenB(ProgramNameTxt.Text))
            {
                ProgramNameTxt.Text = prgCommon.MidB(ProgramNameTxt.Text, 1, 16);
            }
        }

        /// <summary>The program number takes digits only.</summary>
        private void ProgramNoTxt_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar))
            {
                e.Handled = true;
            }
        }

        private void ProgramNoTxt_TextChanged(object sender, EventArgs e)
        {
            if (prgCommon == null)
            {
                return;
            }
            prgCommon.PrgCodeInfo.PrgNum = ProgramNoTxt.Text;
            if (ProgramDisplay_OK)
            {
                C_Compile_OK = false;
                isProgramDirty = true;
            }
        }

        /// <summary>Shows each task's run state and counter as the drive reports them while it is connected.</summary>
        private void StatusTimer_Tick(object sender, EventArgs e)
        {
            if (mDevice == null || !mDevice.IsConnected || mIMotorProgrammingInfo == null)
            {
                return;
            }
            ProgramRunStatus status = new ProgramRunStatus();
            mIMotorProgrammingInfo.GetProgramRunStatus(ref status);
            for (int task = 0; status != null && task < status.prgStatus.Count && task < status.prgCounts.Count; task++)
            {
                SetProgramStatusTxt(task, status.prgStatus[task]);
                SetProgramCounterTxt(task, status.prgCounts[task].ToString());
            }
        }

        /// <summary>An editor that cannot show the device's program closes itself once Load has returned.</summary>
        private void CloseTimer_Tick(object sender, EventArgs e)
        {
            CloseTimer.Stop();
            if (mEditorFrame != null)
            {
                mEditorFrame.Close();
            }
        }

        #endregion

        #region メッセージログ

        private void Message(string text)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(text);
            }
        }

        private void Message(string text, Uri jump)
        {
            IMessageLog2 log = MessageLog;
            if (log != null)
            {
                log.Message(text, jump);
            }
        }

        /// <summary>Clears the find log and brings it to view for the results that follow.</summary>
        private void ClearMessageLog()
        {
            IMessageLogs2 logs = MessageLogs;
            if (logs != null)
            {
                logs.ClearMessageLog(MessageLogCategory);
                logs.Show(MessageLogCategory);
            }
        }

        /// <summary>
        /// Jumps to a find result: motorprogramming:tag/program/function tab/task tab/line selects that tab and task
        /// and puts the cursor on the line.
        /// </summary>
        void IJumpableUri.Jump(Uri destination, object tag)
        {
            string[] segments = destination.Segments;
            if (segments.Length < 3)
            {
                return;
            }
            string line = Uri.UnescapeDataString(segments[segments.Length - 1]);
            string task = Uri.UnescapeDataString(segments[segments.Length - 2]).TrimEnd('/');
            string function = Uri.UnescapeDataString(segments[segments.Length - 3]).TrimEnd('/');
            foreach (TabPage functionTab in programTabControl.TabPages)
            {
                TabControl taskTabControl = GetTabControl(functionTab);
                if (functionTab.Text != function || taskTabControl == null)
                {
                    continue;
                }
                foreach (TabPage taskTab in taskTabControl.TabPages)
                {
                    if (taskTab.Text != task)
                    {
                        continue;
                    }
                    programTabControl.SelectedTab = functionTab;
                    taskTabControl.SelectedTab = taskTab;
                    DataGridView grid = GetDataGridView(taskTab);
                    for (int row = 0; row < grid.RowCount; row++)
                    {
                        if (GetCellString(grid, 0, row) == line)
                        {
                            grid.CurrentCell = grid[1, row];
                            grid.Focus();
                            return;
                        }
                    }
                }
            }
        }

        #endregion

        #region プログラムソース

        /// <summary>
        /// The program as text, the form LoadProgramSource and the import read: the program information one value a
        /// line, then for each task its size ("rows,columns"), a header and its rows, then for each data table its size
        /// ("rows,4"), a header and its rows, every cell quoted.
        /// </summary>
        private string GenerateProgramSource()
        {
            using (StringWriter sw = new StringWriter())
            {
                sw.WriteLine(prgCommon.PrgCodeInfo.PrgName);
                sw.WriteLine(prgCommon.PrgCodeInfo.PrgNum);
                sw.WriteLine(prgCommon.PrgCodeInfo.ToolName);
                sw.WriteLine(prgCommon.PrgCodeInfo.ToolVer);
                sw.WriteLine(prgCommon.PrgCodeInfo.EdStartTime);
                sw.WriteLine(prgCommon.PrgCodeInfo.EdRenewTime);
                sw.WriteLine(prgCommon.PrgCodeInfo.DeviceType);
                sw.WriteLine(prgCommon.PrgCodeInfo.prgSize.ToString());
                sw.WriteLine(prgCommon.PrgCodeInfo.PrgLine.ToString());
                sw.WriteLine(prgCommon.PrgCodeInfo.DataSum.ToString("X"));
                sw.WriteLine(prgCommon.PrgCodeInfo.CodeSum.ToString("X"));
                sw.WriteLine(DateTime.Now.ToString("yyyyMMddHHmmss"));
                foreach (ProgrammingEditorGridView grid in programGridViews)
                {
                    WriteGridSource(sw, grid);
                }
                for (int i = 0; i < DataTabControl.TabCount; i++)
                {
                    WriteGridSource(sw, GetDataGridView(DataTabControl.TabPages[i]));
                }
                return sw.ToString();
            }
        }

        private void WriteGridSource(StringWriter sw, DataGridView grid)
        {
            sw.WriteLine(grid.RowCount.ToString() + "," + grid.ColumnCount.ToString());
            string[] cells = new string[grid.ColumnCount];
            for (int c = 0; c < grid.ColumnCount; c++)
            {
                cells[c] = "\"" + ChangeExportCsvString(grid.Columns[c].HeaderText ?? "") + "\"";
            }
            sw.WriteLine(string.Join(",", cells));
            for (int r = 0; r < grid.RowCount; r++)
            {
                for (int c = 0; c < grid.ColumnCount; c++)
                {
                    cells[c] = "\"" + ChangeExportCsvString(GetCellString(grid, c, r)) + "\"";
                }
                sw.WriteLine(string.Join(",", cells));
            }
        }

        #endregion

        #region ドライブへのコマンド

        /// <summary>A command on the drive: its device connected and ready, and the drive taking programs.</summary>
        private CommandStates DriveCommandState()
        {
            if (false == mDevice.IsConnected
                || Draviria.Integration.DeviceStatusTypes.Ready != mDevice.Status
                || false == mIMotorProgrammingInfo.CheckProgramSupport())
            {
                return CommandStates.Disabled;
            }
            return CommandStates.Enabled;
        }

        void IProgramUploadCommand.Execute()
        {
            UpLoadDialog ud = new UpLoadDialog();
            if (ud.ShowDialog() != DialogResult.OK)
            {
                return;
            }
            if (!mIMotorProgrammingInfo.UploadProgram(Guid.NewGuid().ToString()))
            {
                MessageBox.Show(Messages.UploadFailed, Strings.DataTitle);
                return;
            }
            ProgressDialog dialog = new ProgressDialog(Device, this, Messages.ProgramUploading, 2);
            if (dialog.ShowDialog() != DialogResult.OK)
            {
                MessageBox.Show(Messages.UploadFailed, Strings.DataTitle);
                return;
            }

            PrgCodeDataTbl uploaded = mIMotorProgrammingInfo.GetUploadProgram();
            short difference;
            string question;
            if (prgCommon.UpDataCheck(uploaded, out difference))
            {
                question = Messages.UploadSameSource;
            }
            else if (difference == 5)
            {
                MessageBox.Show(Messages.UploadDataInvarid, Strings.DataTitle);
                return;
            }
            else
            {
                question = Messages.UploadDifferentSource;
            }
            if (MessageBox.Show(question + "\r\n" + Messages.UploadOverwriteSource, Strings.DataTitle, MessageBoxButtons.YesNo) != DialogResult.Yes)
            {
                return;
            }

            prgCommon.ULPrgCodeData = uploaded;
            prgCommon.UpDataSet(uploaded);
            if (!DisplayUploadProgrammingCode())
            {
                MessageBox.Show(Messages.UploadFailed, Strings.DataTitle);
                return;
            }
            ProgramNameTxt.Text = prgCommon.PrgCodeInfo.PrgName;
            ProgramNoTxt.Text = prgCommon.PrgCodeInfo.PrgNum;
            prgCommon.setLabelName();
            prgCommon.setSubName();
            isProgramDirty = true;
            MessageBox.Show(Messages.UploadSuccess, Strings.DataTitle);
        }

        CommandStates IProgramUploadCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        void IProgramCompileDownloadCommand.Execute()
        {
            ((IProgramCompileCommand)this).Execute();
            if (C_Compile_OK)
            {
                ((IProgramDownloadCommand)this).Execute();
            }
        }

        CommandStates IProgramCompileDownloadCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        void IProgramPasswordSetCommand.Execute()
        {
            using (PasswordSet dialog = new PasswordSet(this))
            {
                dialog.ShowDialog();
            }
        }

        CommandStates IProgramPasswordSetCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        /// <summary>Stores the drive's program in its EEPROM; after clearing all programs it runs without the success message.</summary>
        void IProgramSaveCommand.Execute(bool menu)
        {
            if (!mIMotorProgrammingInfo.ProgramEepromRequest(Guid.NewGuid().ToString(), (short)ProgramEepromReqTypes.EepromSave))
            {
                MessageBox.Show(Messages.SaveFailed, Strings.DataTitle);
            }
            else if (menu)
            {
                MessageBox.Show(Messages.SaveSuccess, Strings.DataTitle);
            }
        }

        CommandStates IProgramSaveCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        /// <summary>Brings the program kept in the drive's EEPROM back into its memory.</summary>
        void IProgramLoadCommand.Execute()
        {
            if (mIMotorProgrammingInfo.ProgramEepromRequest(Guid.NewGuid().ToString(), (short)ProgramEepromReqTypes.EepromLoad))
            {
                MessageBox.Show(Messages.LoadSuccess, Strings.DataTitle);
            }
            else
            {
                MessageBox.Show(Messages.LoadFailed, Strings.DataTitle);
            }
        }

        CommandStates IProgramLoadCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        /// <summary>Empties all programs in the drive: the drive takes the clear data, as a download.</summary>
        void IProgramClearCommand.Execute()
        {
            if (MessageBox.Show(Strings.ClearStarting, Strings.DataTitle, MessageBoxButtons.OKCancel) != DialogResult.OK)
            {
                return;
            }
            if (!mIMotorProgrammingInfo.ProgramEepromRequest(Guid.NewGuid().ToString(), (short)ProgramEepromReqTypes.EepromClear))
            {
                MessageBox.Show(Messages.ClearFailed, Strings.DataTitle);
                return;
            }
            ProgressDialog dialog = new ProgressDialog(Device, this, Messages.ProgramClearing, 3);
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                MessageBox.Show(Messages.ClearSuccess, Strings.DataTitle);
                return;
            }
            short status;
            mIMotorProgrammingInfo.GetDownloadStatus(out status);
            MessageBox.Show(status == 2 ? Messages.ClearBreak : Messages.ClearFailed, Strings.DataTitle);
        }

        CommandStates IProgramClearCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        void IProgramRunCommand.Execute()
        {
            mIMotorProgrammingInfo.ProgramRunRequest((short)ProgramRunReqTypes.ProgramRun);
        }

        CommandStates IProgramRunCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        void IProgramContinueCommand.Execute()
        {
            mIMotorProgrammingInfo.ProgramRunRequest((short)ProgramRunReqTypes.ProgramContinue);
        }

        CommandStates IProgramContinueCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        void IProgramStopCommand.Execute()
        {
            mIMotorProgrammingInfo.ProgramRunRequest((short)ProgramRunReqTypes.ProgramStop);
        }

        CommandStates IProgramStopCommand.GetCommandState()
        {
            return DriveCommandState();
        }

        #endregion

        #region プログラムファイル

        void IProgramImportCommand.Execute()
        {
            openFileDialog1.Filter = Strings.CsvFilter;
            if (openFileDialog1.ShowDialog() == DialogResult.OK && ImportProgrammingCode(openFileDialog1.FileName))
            {
                isProgramDirty = true;
            }
        }

        CommandStates IProgramImportCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        void IProgramExportCommand.Execute()
        {
            saveFileDialog1.Filter = Strings.CsvFilter;
            if (saveFileDialog1.ShowDialog() == DialogResult.OK)
            {
                ExportProgrammingCode(saveFileDialog1.FileName);
            }
        }

        CommandStates IProgramExportCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        #endregion
    }
}
