using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Draviria.DtmCustomInterface;

namespace Draviria.IntegrationUI.UserTemplate
{
    /// <summary>
    /// The grid of a user template's parameters, columns as EnumGridCol: a check box, id, name, template value,
    /// current value, unit, default and range. Search hides the rows without the keyword; compare shows only the
    /// rows whose values differ.
    /// </summary>
    public class BaseUserTempGridView : DataGridView
    {
        protected TemplateParameter[] parameters;
        protected Dictionary<string, TemplateParameter> parameterDictionary = new Dictionary<string, TemplateParameter>();
        protected Point offsetP;
        protected ComboBox comboBox;
        protected bool comboBoxVisible;
        protected Color mErrorBackColor = Color.Crimson;
        protected Color mWarningBackColor = Color.Gold;
        protected bool m_bIsCompare;

        protected bool CheckedValueOrTemp { get; set; } = true;
        protected bool CheckedCurrentOrValue { get; set; } = true;
        protected bool CheckedDefault { get; set; } = true;

        public virtual void Initialize()
        {
            Columns.Clear();
            Columns.Add(new DataGridViewCheckBoxColumn() { Name = "CheckBox", HeaderText = "", Width = 24 });
            foreach (string name in new string[] { "DataId", "DataName", "Value", "CurrentValue", "Unit", "Default", "Range", "SortingCode" })
            {
                Columns.Add(name, name);
            }
            Columns[(int)EnumGridCol.SortingCode].Visible = false;
            AllowUserToAddRows = false;
            RowHeadersVisible = false;
        }

        public void ShowCompareCheckbox(bool show)
        {
            Columns[(int)EnumGridCol.CheckBox].Visible = show;
        }

        public virtual void SearchHandler(string sKeyword)
        {
            foreach (DataGridViewRow row in Rows)
            {
                row.Visible = string.IsNullOrEmpty(sKeyword) ||
                    Convert.ToString(row.Cells[(int)EnumGridCol.DataId].Value).Contains(sKeyword) ||
                    Convert.ToString(row.Cells[(int)EnumGridCol.DataName].Value).Contains(sKeyword);
            }
        }

        public virtual void CompareCheckedHandler(object sendor, bool checkon)
        {
            CompareHandler(m_bIsCompare);
        }

        public virtual void CompareHandler(bool bIsCompare)
        {
            m_bIsCompare = bIsCompare;
            foreach (DataGridViewRow row in Rows)
            {
                string code = GetSortCodeMark(row);
                row.Cells[(int)EnumGridCol.SortingCode].Value = code;
                row.Visible = !bIsCompare || code != "n";
            }
        }

        public virtual void HeaderMouseClick(int iCol)
        {
            if (Columns[iCol].SortMode == DataGridViewColumnSortMode.Programmatic)
            {
                Sort(Columns[iCol], SortedColumn == Columns[iCol] && SortOrder == SortOrder.Ascending ?
                    System.ComponentModel.ListSortDirection.Descending : System.ComponentModel.ListSortDirection.Ascending);
            }
        }

        public virtual string GetValueOrTempValue(DataGridViewRow oRow)
        {
            return Convert.ToString(oRow.Cells[(int)EnumGridCol.Value].Value);
        }

        public virtual string GetCurrentValue(DataGridViewRow oRow)
        {
            return Convert.ToString(oRow.Cells[(int)EnumGridCol.CurrentValue].Value);
        }

        public virtual string GetDefaultValue(DataGridViewRow oRow)
        {
            return Convert.ToString(oRow.Cells[(int)EnumGridCol.Default].Value);
        }

        public virtual string GetSortCodeMark(DataGridViewRow oRow)
        {
            return GetValueOrTempValue(oRow) == GetCurrentValue(oRow) ? "n" : "c";
        }

        /// <summary>True when the click was on the check box column; it toggles the row's box.</summary>
        public virtual bool CheckBoxColumnClick(int iCol, int iRow)
        {
            if (iCol != (int)EnumGridCol.CheckBox || iRow < 0)
            {
                return false;
            }
            DataGridViewCell cell = this[iCol, iRow];
            cell.Value = !(cell.Value is bool && (bool)cell.Value);
            return true;
        }

        protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnColumnHeaderMouseClick(e);
            HeaderMouseClick(e.ColumnIndex);
        }
    }
}
