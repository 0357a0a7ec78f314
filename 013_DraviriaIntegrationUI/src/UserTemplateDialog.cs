using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Draviria.DtmCustomInterface;
using Draviria.Integration;
using Draviria.IntegrationDomain;
using Draviria.IntegrationUI.UserTemplate;
using Syritia.ObjectStore;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// A user template of a device, edited through its DTM's IUserTemplate: new (an empty template), open (a
    /// template of the project) or import (a template file). The template's parameters and values are kept by the
    /// DTM; OK saves them there, and the caller keeps name, description, model code and applied time in the project.
    /// </summary>
    public class UserTemplateDialog : Form
    {
        private IObjectStore mObjectStore;
        private IDevice mDevice;
        private IUserTemplate mUserTemplate;
        private bool mImport;
        private string mTemplateId;
        private TemplateInfo mInfo;

        private TextBox txtName = new TextBox();
        private TextBox txtDescription = new TextBox();
        private Label lblModelCode = new Label();
        private UserTemplateGridView grid = new UserTemplateGridView();
        private ComboBox valueComboBox = new ComboBox();
        private ComboBox cmbParameter = new ComboBox();
        private Button btnAdd = new Button();
        private Button btnDelete = new Button();
        private Button btnApply = new Button();
        private Button btnOK = new Button();
        private Button btnCancel = new Button();

        /// <summary>Opens the template of the project, or a new one when userTemplateData is null.</summary>
        public UserTemplateDialog(IObjectStore objectStore, IDevice device, IUserTemplateStoreData userTemplateData)
        {
            mObjectStore = objectStore;
            mDevice = device;
            mTemplateId = userTemplateData == null ? Guid.NewGuid().ToString() : userTemplateData.TemplateId;
            InitializeComponent();
        }

        /// <summary>Imports a template file that the user chooses.</summary>
        public UserTemplateDialog(IObjectStore objectStore, IDevice device)
            : this(objectStore, device, null)
        {
            mImport = true;
        }

        public string TemplateId
        {
            get { return mTemplateId; }
        }

        public string TemplateName
        {
            get { return mInfo.Name; }
            set { mInfo.Name = value; UpdateInfo(); }
        }

        public string TemplateDescription
        {
            get { return mInfo.Description; }
        }

        public string TemplateModelCode
        {
            get { return mInfo.ModelCode; }
        }

        public string TemplateAppliedTime
        {
            get { return mInfo.AppliedTime == DateTime.MinValue ? string.Empty : mInfo.AppliedTime.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture); }
        }

        public int TemplateSuffixNumber
        {
            get { return mInfo.SuffixNumber; }
            set { mInfo.SuffixNumber = value; UpdateInfo(); }
        }

        private void InitializeComponent()
        {
            Text = "User template";
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = ShowInTaskbar = false;
            ClientSize = new Size(760, 480);
            AddLabel("Name", 12, 12);
            txtName.SetBounds(110, 9, 300, 20);
            AddLabel("Description", 12, 38);
            txtDescription.SetBounds(110, 35, 630, 20);
            AddLabel("Model code", 12, 64);
            lblModelCode.SetBounds(110, 64, 300, 20);
            grid.SetBounds(12, 90, 736, 300);
            grid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            valueComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            valueComboBox.Visible = false;
            valueComboBox.SelectionChangeCommitted += delegate { WriteValue(Convert.ToString(grid.CurrentRow.Cells[(int)EnumGridCol.DataId].Value), valueComboBox.Text); };
            cmbParameter.SetBounds(12, 400, 200, 21);
            cmbParameter.DropDownStyle = ComboBoxStyle.DropDownList;
            cmbParameter.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            SetButton(btnAdd, "Add", 220, 399, delegate { AddItem(); });
            SetButton(btnDelete, "Delete", 300, 399, delegate { DeleteItems(); });
            SetButton(btnApply, "Apply to device", 380, 399, delegate { Apply(); });
            btnApply.Width = 110;
            SetButton(btnOK, "OK", 592, 443, delegate { Save(); });
            SetButton(btnCancel, "Cancel", 673, 443, null);
            btnOK.Anchor = btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCancel.DialogResult = DialogResult.Cancel;
            CancelButton = btnCancel;
            Controls.AddRange(new Control[] { valueComboBox, txtName, txtDescription, lblModelCode, grid, cmbParameter });
            grid.Initialize();
            grid.Init(Point.Empty, valueComboBox, true);
            grid.CellEndEdit += delegate(object sender, DataGridViewCellEventArgs e)
            {
                WriteValue(Convert.ToString(grid[(int)EnumGridCol.DataId, e.RowIndex].Value), Convert.ToString(grid[e.ColumnIndex, e.RowIndex].Value));
            };
            Load += UserTemplateDialog_Load;
            FormClosing += delegate(object sender, FormClosingEventArgs e)
            {
                // Closing without OK asks whether a changed template is to be saved.
                if (DialogResult != DialogResult.OK && mUserTemplate != null && mUserTemplate.IsTemplateDirty)
                {
                    DialogResult answer = MessageBox.Show(Properties.Messages.ConfirmationTemplateSave, Text, MessageBoxButtons.YesNoCancel);
                    if (answer == DialogResult.Yes)
                    {
                        Save();
                    }
                    e.Cancel = answer == DialogResult.Cancel || (answer == DialogResult.Yes && DialogResult != DialogResult.OK);
                }
            };
            FormClosed += delegate { if (mUserTemplate != null) mUserTemplate.CloseTemplate(mTemplateId); };
        }

        private void AddLabel(string text, int x, int y)
        {
            Label label = new Label();
            label.Text = text;
            label.SetBounds(x, y + 3, 95, 20);
            Controls.Add(label);
        }

        private void SetButton(Button button, string text, int x, int y, EventHandler click)
        {
            button.Text = text;
            button.SetBounds(x, y, 75, 25);
            button.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            if (click != null)
            {
                button.Click += click;
            }
            Controls.Add(button);
        }

        private void UserTemplateDialog_Load(object sender, EventArgs e)
        {
            mUserTemplate = mDevice == null ? null : mDevice.ComIDtm as IUserTemplate;
            if (mUserTemplate == null)
            {
                MessageBox.Show(Properties.Messages.FunctionCannotBeExecuted, Text);
                DialogResult = DialogResult.Cancel;
                return;
            }
            UserTmplResult result;
            if (mImport)
            {
                using (OpenFileDialog dialog = new OpenFileDialog())
                {
                    dialog.Filter = "User templates (*.ptm;*.pnt)|*.ptm;*.pnt";
                    if (dialog.ShowDialog(this) != DialogResult.OK)
                    {
                        DialogResult = DialogResult.Cancel;
                        return;
                    }
                    result = mUserTemplate.ImportTemplate(mTemplateId, dialog.FileName);
                }
            }
            else
            {
                result = mUserTemplate.OpenTemplate(mTemplateId);
            }
            if (result != UserTmplResult.OK && result != UserTmplResult.CONVERT_FAILED)
            {
                MessageBox.Show(ResultText(result), Text);
                DialogResult = DialogResult.Cancel;
                return;
            }
            if (mUserTemplate.IsTemplateConvertRequired)
            {
                if (!mUserTemplate.IsTemplateConvertible)
                {
                    MessageBox.Show(Properties.Messages.TemplateNoConvertible, Text);
                    DialogResult = DialogResult.Cancel;
                    return;
                }
                if (MessageBox.Show(Properties.Messages.TemplateConvertRequired, Text, MessageBoxButtons.OKCancel) != DialogResult.OK)
                {
                    DialogResult = DialogResult.Cancel;
                    return;
                }
                Check(mUserTemplate.ConvertTemplate());
            }
            mInfo = mUserTemplate.GetTemplateInfo(mTemplateId);
            txtName.Text = mInfo.Name;
            txtDescription.Text = mInfo.Description;
            lblModelCode.Text = mInfo.ModelCode;
            foreach (IParameter parameter in mDevice.AllParameters)
            {
                // Only writable parameters: the DTM writes a template's values back when it opens it.
                if (parameter.ValueWriteAccess)
                {
                    cmbParameter.Items.Add(parameter.Name);
                }
            }
            FillGrid();
        }

        private void FillGrid()
        {
            TemplateParameter[] items = mUserTemplate.GetTemplateItems(mTemplateId) ?? new TemplateParameter[0];
            grid.ParameterNow = items;
            grid.Rows.Clear();
            foreach (TemplateParameter item in items)
            {
                int row = grid.Rows.Add(false, item.ID, item.Name, item.TemplateValue, item.UserSettingValue, item.Unit, item.DefaultValue, item.Range);
                grid[(int)EnumGridCol.Value, row].ReadOnly = !item.WriteEnable;
                if (item.Quality != TemplateParameterValueQuality.OK && item.Quality != TemplateParameterValueQuality.Valid)
                {
                    grid[(int)EnumGridCol.Value, row].Style.BackColor = Color.Crimson;
                }
            }
        }

        private void WriteValue(string parameterId, string value)
        {
            Check(mUserTemplate.WriteTemplateValue(parameterId, value));
            BeginInvoke((MethodInvoker)FillGrid);
        }

        private void AddItem()
        {
            if (cmbParameter.SelectedItem != null)
            {
                Check(mUserTemplate.AddTemplateItem(new string[] { cmbParameter.SelectedItem.ToString() }, false));
                FillGrid();
            }
        }

        /// <summary>Deletes the checked rows and those with a selected cell (a click selects a cell, not its row).</summary>
        private void DeleteItems()
        {
            List<string> ids = new List<string>();
            foreach (DataGridViewRow row in grid.Rows)
            {
                if (true.Equals(row.Cells[(int)EnumGridCol.CheckBox].Value) || row.Cells.Cast<DataGridViewCell>().Any(cell => cell.Selected))
                {
                    ids.Add(Convert.ToString(row.Cells[(int)EnumGridCol.DataId].Value));
                }
            }
            if (ids.Count > 0)
            {
                Check(mUserTemplate.DelTemplateItem(ids.ToArray()));
                FillGrid();
            }
        }

        private void Apply()
        {
            if (MessageBox.Show(Properties.Messages.ConfirmationTemplateApply, Text, MessageBoxButtons.OKCancel) == DialogResult.OK)
            {
                UserTmplResult result = mUserTemplate.ApplyTemplate();
                Check(result);
                if (result == UserTmplResult.OK)
                {
                    MessageBox.Show(Properties.Messages.NotificationTemplateApplied, Text);
                }
                FillGrid();
            }
        }

        private void Check(UserTmplResult result)
        {
            if (result != UserTmplResult.OK)
            {
                MessageBox.Show(ResultText(result), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private static string ResultText(UserTmplResult result)
        {
            return Properties.Messages.ResourceManager.GetString("TemplateResult" + result) ?? result.ToString();
        }

        private void Save()
        {
            grid.EndEdit();
            mInfo = mUserTemplate.GetTemplateInfo(mTemplateId);
            mInfo.Name = txtName.Text;
            mInfo.Description = txtDescription.Text;
            if (mUserTemplate.SaveTemplate() != UserTmplResult.OK)
            {
                Check(UserTmplResult.INVALID_FILE);
                return;
            }
            UpdateInfo();
            DialogResult = DialogResult.OK;
        }

        /// <summary>Gives the DTM the name, description and suffix number kept in the project.</summary>
        private void UpdateInfo()
        {
            if (mUserTemplate != null)
            {
                mUserTemplate.SetTemplateInfo(mTemplateId, mInfo);
            }
        }
    }
}
