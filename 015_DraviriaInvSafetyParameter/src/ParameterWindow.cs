using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Draviria.InvSafetyTransaction;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// 安全機能パラメータの編集画面: the parameter grid (No, name, edit value, current value,
    /// unit, default, range), reading from and writing to the drive, the drive password change
    /// and the parameter CSV file.
    /// </summary>
    [ComVisible(false)]
    public class ParameterWindow : Form
    {
        private IInvSafetyTransaction transaction;
        private ParameterDefinitions definitions;
        private ParameterRows rows = new ParameterRows();
        private RowComparator comparator = new RowComparator();
        /// <summary>The blocks last read from or written to the drive; null before.</summary>
        private Blocks currentBlocks;
        private DataGridView grid;

        public ParameterWindow(IInvSafetyTransaction transaction, string deviceName, ParameterDefinitions definitions)
        {
            this.transaction = transaction;
            this.definitions = definitions;

            this.Text = ResourceTextMapping.GetText(TextId.F001) + " - " + deviceName;
            this.ClientSize = new Size(900, 520);
            this.StartPosition = FormStartPosition.CenterScreen;

            grid = new DataGridView();
            grid.Dock = DockStyle.Fill;
            grid.AllowUserToAddRows = false;
            grid.AllowUserToDeleteRows = false;
            grid.RowHeadersVisible = false;
            string[] headers = { "No.", "Name", "Edit value", "Current value", "Unit", "Default", "Range" };
            int[] widths = { 70, 260, 130, 130, 60, 110, 130 };
            for (int i = 0; i < headers.Length; i++)
            {
                DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
                column.HeaderText = headers[i];
                column.Width = widths[i];
                column.ReadOnly = (i != 2);
                column.SortMode = DataGridViewColumnSortMode.Programmatic;
                grid.Columns.Add(column);
            }
            grid.ColumnHeaderMouseClick += new DataGridViewCellMouseEventHandler(this.Grid_ColumnHeaderMouseClick);

            FlowLayoutPanel panel = new FlowLayoutPanel();
            panel.Dock = DockStyle.Top;
            panel.Height = 36;
            AddButton(panel, "Read from drive", this.BtnRead_Click);
            AddButton(panel, "Write to drive", this.BtnWrite_Click);
            AddButton(panel, "Change password", this.BtnPassword_Click);
            AddButton(panel, "Open file...", this.BtnOpen_Click);
            AddButton(panel, "Save file...", this.BtnSave_Click);
            AddButton(panel, "Close", delegate { this.Close(); });

            this.Controls.Add(grid);
            this.Controls.Add(panel);
            // Made now: Mono makes it on a combo cell's first edit and ends that edit doing so.
            this.BindingContext = new BindingContext();

            ShowRows(null, new Dictionary<string, long>());
        }

        private void AddButton(FlowLayoutPanel panel, string text, EventHandler click)
        {
            Button button = new Button();
            button.Text = text;
            button.Size = new Size(120, 26);
            button.Click += click;
            panel.Controls.Add(button);
        }

        /// <summary>
        /// One row per defined parameter: the current value from the blocks, the edit value from
        /// edits, else the current value, else the default.
        /// </summary>
        private void ShowRows(Blocks current, Dictionary<string, long> edits)
        {
            grid.Rows.Clear();
            rows.Clear();
            comparator.Reset();
            foreach (ParameterDefinition definition in definitions.ParameterDefinitionList)
            {
                Parameter currentValue = (current == null ? null : new Parameter(definition, current.GetValue(definition)));
                long edit;
                if (!edits.TryGetValue(definition.No, out edit))
                {
                    edit = (currentValue != null ? currentValue.Value : definition.DefaultData);
                }
                ParameterRow row = new ParameterRow(currentValue, new Parameter(definition, edit), grid);
                rows.Add(row);
                grid.Rows.Add(row);
            }
        }

        private void Grid_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex == 0) comparator.SelectColumn(OrderColumn.OrderNo);
            else if (e.ColumnIndex == 2) comparator.SelectColumn(OrderColumn.OrderValue);
            else return;
            grid.EndEdit();
            grid.Sort(comparator);
        }

        /// <summary>The drive password, or null when the user cancels.</summary>
        private string AskPassword()
        {
            using (PasswordWindow window = new PasswordWindow("Drive password", new string[] { "Password" }, false,
                delegate (string[] v) { return PasswordWindow.CheckPassword(v[0]); }))
            {
                return window.ShowDialog(this) == DialogResult.OK ? window.Values[0] : null;
            }
        }

        /// <summary>Shows the failed step's message; true when every step went well.</summary>
        private static bool CheckResult(CommunicationResult result)
        {
            if (result.ErrorMessageId == TextId.Unspecified) return true;
            UIHelper.MessageBox(result.ErrorMessageId);
            return false;
        }

        private void BtnRead_Click(object sender, EventArgs e)
        {
            grid.EndEdit();
            if (UIHelper.IsModified && UIHelper.MessageBox(TextId.M001Q, MessageBoxButtons.YesNo) != DialogResult.Yes) return;
            string password = AskPassword();
            if (password == null) return;

            Blocks blocks = new Blocks();
            CommunicationResult result = new Communicator(new SafetyTransferChannel(transaction))
                .Upload(blocks, password, definitions.MaxBlock, definitions);
            if (!CheckResult(result)) return;

            currentBlocks = blocks;
            ShowRows(blocks, new Dictionary<string, long>());
            UIHelper.IsModified = false;
            if (!blocks.CheckCrc32(definitions))
            {
                UIHelper.MessageBox(TextId.M011W);
            }
        }

        private void BtnWrite_Click(object sender, EventArgs e)
        {
            grid.EndEdit();
            if (rows.HasError)
            {
                UIHelper.MessageBox(TextId.M010W);
                return;
            }
            if (UIHelper.MessageBox(TextId.M012Q, MessageBoxButtons.YesNo) != DialogResult.Yes) return;
            string password = AskPassword();
            if (password == null) return;

            rows.CollectData();
            // Bytes that no parameter covers keep what was read from the drive.
            Blocks blocks = (currentBlocks != null ? currentBlocks.Clone() : Blocks.CreateEmpty(definitions));
            foreach (ParameterRow row in rows)
            {
                blocks.SetValue(row.Definition, row.EditValue.Value);
            }
            blocks.SetCrc32(definitions);

            CommunicationResult result = new Communicator(new SafetyTransferChannel(transaction))
                .Download(blocks, password, definitions);
            if (!CheckResult(result)) return;

            currentBlocks = blocks;
            ShowRows(blocks, new Dictionary<string, long>());
            UIHelper.IsModified = false;
            UIHelper.MessageBox(TextId.M009I);
        }

        private void BtnPassword_Click(object sender, EventArgs e)
        {
            string[] values;
            using (PasswordWindow window = new PasswordWindow("Change drive password",
                new string[] { "Current password", "New password", "New password (again)" }, false,
                delegate (string[] v)
                {
                    TextId id = PasswordWindow.CheckPassword(v[0]);
                    if (id == TextId.Unspecified) id = PasswordWindow.CheckPassword(v[1]);
                    if (id == TextId.Unspecified && v[1] != v[2]) id = TextId.M008W;
                    return id;
                }))
            {
                if (window.ShowDialog(this) != DialogResult.OK) return;
                values = window.Values;
            }
            if (UIHelper.MessageBox(TextId.M013Q, MessageBoxButtons.YesNo) != DialogResult.Yes) return;

            CommunicationResult result = new Communicator(new SafetyTransferChannel(transaction))
                .ChangePassword(values[0], values[1], definitions);
            if (!CheckResult(result)) return;
            UIHelper.MessageBox(TextId.M009I);
        }

        /// <summary>Reads edit values from a parameter CSV file (lines as Parameter.Stringfy writes them).</summary>
        private void BtnOpen_Click(object sender, EventArgs e)
        {
            string fileName;
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.Filter = "CSV (*.csv)|*.csv|All files (*.*)|*.*";
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                fileName = dialog.FileName;
            }

            Dictionary<string, long> edits = new Dictionary<string, long>();
            try
            {
                foreach (string line in File.ReadAllLines(fileName))
                {
                    if (line.Trim().Length == 0) continue;
                    Parameter parameter = new Parameter(definitions, line);
                    edits[parameter.Definition.No] = parameter.Value;
                }
            }
            catch (ParameterException ex)
            {
                Logger.Error(ex, "Parameter file format");
                UIHelper.MessageBox(TextId.M040W);
                return;
            }
            catch (Exception ex)
            {
                Logger.Error(ex, "Parameter file not read");
                UIHelper.MessageBox(TextId.M034E);
                return;
            }
            ShowRows(currentBlocks, edits);
            UIHelper.IsModified = true;
        }

        private void BtnSave_Click(object sender, EventArgs e)
        {
            grid.EndEdit();
            if (rows.HasError)
            {
                UIHelper.MessageBox(TextId.M010W);
                return;
            }
            string fileName;
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                dialog.Filter = "CSV (*.csv)|*.csv|All files (*.*)|*.*";
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                fileName = dialog.FileName;
            }

            rows.CollectData();
            List<string> lines = new List<string>();
            foreach (ParameterRow row in rows)
            {
                lines.Add(row.EditValue.Stringfy());
            }
            try
            {
                File.WriteAllLines(fileName, lines.ToArray());
            }
            catch (Exception ex)
            {
                Logger.Error(ex, "Parameter file not written");
                UIHelper.MessageBox(TextId.M035E);
                return;
            }
            UIHelper.IsModified = false;
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            grid.EndEdit();
            if (UIHelper.IsModified && UIHelper.MessageBox(TextId.M006Q, MessageBoxButtons.YesNo) != DialogResult.Yes)
            {
                e.Cancel = true;
                return;
            }
            base.OnFormClosing(e);
        }
    }
}
