/*
 * A grid of user template rows that reads each row's value, current value and default value from
 * cells 3, 4 and 6 as strings. It ranks each row with a one-letter sort code built from those
 * values. Sorting, search, compare-checkbox and checkbox-click behaviour come from
 * BaseUserTempGridView, and this class only adjusts column sort modes and scrolling. Initialize
 * must run after the base grid has created at least seven columns.
 */
namespace Draviria.IntegrationUI.UserTemplate
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    public class UserTemplateGridViewNoEdit : BaseUserTempGridView
    {
        public UserTemplateGridViewNoEdit()
        {
        }

        public override void Initialize()
        {
            base.Initialize();
            // Only columns 1 and 3 can be sorted, and only through code (Programmatic), so
            // clicking any header never triggers automatic sorting.
            Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
            Columns[1].SortMode = DataGridViewColumnSortMode.Programmatic;
            Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
            Columns[3].SortMode = DataGridViewColumnSortMode.Programmatic;
            Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
            Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;
            Columns[6].SortMode = DataGridViewColumnSortMode.NotSortable;
            // The compare checkbox is hidden in this grid.
            ShowCompareCheckbox(false);
        }

        public override void SearchHandler(string sKeyword)
        {
            base.SearchHandler(sKeyword);
        }

        public override void CompareCheckedHandler(object sendor, bool checkon)
        {
            base.CompareCheckedHandler(sendor, checkon);
        }

        public override void CompareHandler(bool bIsCompare)
        {
            base.CompareHandler(bIsCompare);
            // When compare mode turns on, the grid scrolls to the first row that is still visible,
            // so the view does not stay on hidden rows.
            if(bIsCompare)
            {
                for(int iIndex = 0; iIndex < RowCount; iIndex++)
                {
                    if(Rows[iIndex].Visible == true)
                    {
                        FirstDisplayedScrollingRowIndex = iIndex;
                        break;
                    }
                }
            }
        }

        public override string GetValueOrTempValue(DataGridViewRow oRow)
        {
            // A null cell is returned as an empty string, so the comparisons in GetSortCodeMark
            // never see null.
            if(oRow.Cells[3].Value == null)
                return "";
            return oRow.Cells[3].Value.ToString();
        }

        public override string GetCurrentValue(DataGridViewRow oRow)
        {
            if(oRow.Cells[4].Value == null)
                return "";
            return oRow.Cells[4].Value.ToString();
        }

        public override string GetDefaultValue(DataGridViewRow oRow)
        {
            if(oRow.Cells[6].Value == null)
                return "";
            return oRow.Cells[6].Value.ToString();
        }

        public override string GetSortCodeMark(System.Windows.Forms.DataGridViewRow oRow)
        {
            string csSortCode = "";
            Color orBackcolor = oRow.Cells[3].Style.BackColor;
            // Error colour gives "a" and warning colour gives "b" on cell 3. Either one wins over
            // any value difference.
            if (orBackcolor.Equals(mErrorBackColor))
            {
                csSortCode = "a";
            }
            else if (orBackcolor.Equals(mWarningBackColor))
            {
                csSortCode = "b";
            }

            if (!string.IsNullOrEmpty(csSortCode))
            {
                return csSortCode;
            }

            // A row with no value in cell 3 gets "", which is never compared.
            if(oRow.Cells[3].Value == null)
                return "";
            string vsValue = GetValueOrTempValue(oRow);
            string vsCurrentValue = GetCurrentValue(oRow);
            string vsDefaultValue = GetDefaultValue(oRow);

            // For example, outside compare mode, value "10" with current "12" gives "c". In
            // compare mode with CheckedValueOrTemp and CheckedDefault set, value "10", current
            // "10" and default "5" give "d".
            if (!vsValue.Equals(vsCurrentValue) && ((m_bIsCompare && CheckedValueOrTemp && CheckedCurrentOrValue) || !m_bIsCompare))
                csSortCode = "c";
            else if (!vsValue.Equals(vsDefaultValue) && m_bIsCompare && CheckedValueOrTemp && CheckedDefault)
                csSortCode = "d";
            else if (!vsCurrentValue.Equals(vsDefaultValue) && m_bIsCompare && CheckedCurrentOrValue && CheckedDefault)
                csSortCode = "e";
            else
                csSortCode = "n";
            return csSortCode;
        }

        public override bool CheckBoxColumnClick(int iCol, int iRow)
        {
            return base.CheckBoxColumnClick(iCol, iRow);
        }
    }
}
