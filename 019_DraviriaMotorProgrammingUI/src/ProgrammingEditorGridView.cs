/*
 * Provides a DataGridView for editing motor program rows that floats one shared ComboBox over the
 * current cell so the cell's value can be picked from a list. Init must run first: it stores the
 * offset point, tab control and combo box, and fixes grid behaviour, and until it has run
 * DisplayComboBox does nothing. Every override that changes layout (scroll, resize, column width,
 * row height, header height, current cell) calls DisplayComboBox again, which works out the cell
 * position in tab control client coordinates and shows or hides the combo box. Cells in columns 2
 * to 8 become editable on click only when they already hold text, and turn read-only again on
 * leave. The Return key is caught so it moves focus to the combo box instead of moving the current
 * cell.
 */
using Draviria.MotorProgrammingData;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Syritia.ObjectStore;

namespace Draviria.MotorProgrammingUI
{
    public class ProgrammingEditorGridView : System.Windows.Forms.DataGridView
    {
        private Point offsetP;  // the point should subtract from absolute point to get relative point
        private ComboBox comboBox;
        private TabControl tabcntrl;
        private bool editStatus;
        /// <summary>
        /// Set only once Init has assigned the combo box and tab control, so DisplayComboBox cannot
        /// reach those references before they are set.
        /// </summary>
        private bool initFlag;
        private IObjectStore mObjectStore;
        private ITransactionDomain mTransactionDomain;

        public bool EditStatus
        {
            get
            {
                return editStatus;
            }
            set
            {
                editStatus = value;
            }
        }

        // getAnyValue
        public string getValue(int ic, int ir)
        {
            // A null cell value gives "" so callers can test for emptiness with a plain string
            // compare.
            if (this[ic, ir].Value != null)
            {
                return this[ic, ir].Value.ToString();
            }
            return "";
        }

        // initialize
        public ProgrammingEditorGridView()
            : base()
        {
        }


        // Init
        // offsetP is an Offset Point to get proper in the client to display combobox
        //    MotorProgrammingForm.Location + this.dataGridView.Location 
        //          +  the offset of the upper left of the tabPage from the upper left of MotorProgrammingForm.
        //  Because there is no way to know how the MotorProgrammingForm implement tabpage function.
        public void Init(Point p, TabControl tb, ComboBox cBox, IObjectStore objstr, ITransactionDomain transactionDomain)
        {
            // The flag is cleared while the references are swapped, so a repeated Init leaves
            // DisplayComboBox inactive until every reference has been assigned.
            initFlag = false;

            offsetP = p;
            tabcntrl = tb;
            comboBox = cBox;
            mObjectStore = objstr;
            mTransactionDomain = transactionDomain;

            initFlag = true;


            // Turns off header sorting so row order stays as entered. This covers only the columns
            // that exist when Init runs.
            for (int i = 0; i < this.ColumnCount; i++)
            {
                this.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
            }
            this.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.AllowUserToAddRows = false;
            this.AllowUserToDeleteRows = false;
            this.AllowUserToResizeRows = false;
            this.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
        }

        // DisplayComboBox 
        public void DisplayComboBox()
        {
            DisplayComboBox(false);
        }

        // getEndLine
        public int getEndLine()
        {
            // Scans upward from the last row and skips column 0, so the result is one past the
            // last row that has text in column 1 or later. For example, with 10 rows where row 6
            // is the last non-empty one, it returns 7; an all-empty grid returns 0.
            int retval = 0;
            int rowindex;
            int colindex;


            for (rowindex = this.RowCount - 1; 0 <= rowindex; rowindex--)
            {
                for (colindex = 1; colindex < this.ColumnCount; colindex++)
                {
                    if (getString(this[colindex, rowindex].Value) != "")
                    {
                        retval = rowindex + 1;

                        return (retval);
                    }
                }
            }

            return (retval);
        }


        // getString
        public string getString(object obj)
        {
            if (obj == null)
            {
                return "";
            }
            return obj.ToString();
        }

        // display combobox
        public void DisplayComboBox(bool setMode)
        {
            if (initFlag == false)
            {
                return;
            }
            // With more than one row selected there is no single cell to overlay, so the combo box
            // is hidden.
            if (1 < this.SelectedRows.Count)
            {
                comboBox.Visible = false;
                return;
            }
            // If the grid is not created yet, has no current cell, or the combo box is missing or
            // empty, control falls through to the hide at the end.
            if ((this.Created) && (this.CurrentCell != null) && (comboBox != null) && (0 < comboBox.Items.Count))
            {
                int ColIndex = this.CurrentCell.ColumnIndex;
                int RowIndex = this.CurrentCell.RowIndex;
                Point p = new Point();

                // not show combobox when ColIndex == 0 || ColIndex == 1
                //   ColIndex == 0      is display Control Cell.
                //   ColIndex == 1      is display Comment.
                if ((ColIndex == 0) || (ColIndex == 1))
                {
                    comboBox.Visible = false;
                    return;
                }

                // hide combobox
                comboBox.Visible = false;


                // get absolute of editing cell.
                p.X = 0;   // Cell left
                // The left edge is the sum of the widths of the columns before the current one,
                // minus the horizontal scroll. For example, widths 40 and 200 with ColIndex 2 give
                // 240, and scrolled by 100 this becomes 140.
                for (int i = 0; i < ColIndex; i++)
                {
                    p.X += this.Columns[i].Width;
                }
                p.X -= this.HorizontalScrollingOffset;

                // Y starts at the grid's top. The row offset is added later, after conversion to
                // screen and then to tab control client coordinates, because the combo box is
                // placed in that client space.
                p.Y = 0;
                p = this.PointToScreen(p);

                p = tabcntrl.PointToClient(p);    // absolute -> client base

                // combobox show or hide
                if ((0 <= this.FirstDisplayedScrollingRowIndex) && (this.FirstDisplayedScrollingRowIndex <= RowIndex) && (0 <= this.FirstDisplayedScrollingColumnIndex) && (this.FirstDisplayedScrollingColumnIndex <= ColIndex))
                {
                    int offsetY = 0;
                    // Adds the heights of the visible rows above the current one to get the cell's
                    // vertical distance from the first displayed row.
                    for (int i = this.FirstDisplayedScrollingRowIndex; i < RowIndex; i++)
                    {
                        offsetY += this[ColIndex, i].Size.Height;
                    }

                    // header height + cell "+" height(include offset) + cell height < dataGridView height (show cell)
                    if (((this.ColumnHeadersHeight + offsetY + this[ColIndex, RowIndex].Size.Height) < this.Height) && ((offsetP.X + this.Left + 1) <= p.X))
                    {
                        // Requires the cell's right edge to be inside the grid's right edge, so a
                        // cell cut off at the right does not get an overlay.
                        if ((p.X + this[ColIndex, RowIndex].Size.Width) < (this.Left + this.Width))
                        {
                            // Small pixel adjustments line the combo box up over the cell border;
                            // its width is one less than the cell width.
                            comboBox.SetBounds(p.X - 2, p.Y + offsetY + 2, this[ColIndex, RowIndex].Size.Width - 1, this[ColIndex, RowIndex].Size.Height);

                            string val = this.getValue(ColIndex, RowIndex);
                            // An empty cell leaves the combo box text as it was.
                            if (val != "")
                            {
                                // ColIndex == 2  is OP clmn
                                const string EqualSign = "=";
                                // An OP column value ending in "=" has the sign removed before it
                                // is shown, so "MOV=" appears as "MOV" in the combo box.
                                if (ColIndex == 2)
                                {
                                    if (val.EndsWith(EqualSign))
                                    {
                                        comboBox.Text = val.Substring(0, val.Length - (EqualSign.Length));
                                    }
                                    else
                                    {
                                        comboBox.Text = val;
                                    }
                                }
                                else
                                {
                                    comboBox.Text = val;
                                }
                            }
                            comboBox.Visible = true;
                        }
                    }
                }
                return;
            }

            if (comboBox != null)
            {
                comboBox.Visible = false;
            }
        }

        /// <summary>
        /// The body is empty, so every diagnostic message passed here is dropped.
        /// </summary>
        public void traceLog(string msg)
        {
        }

        /*******************************/
        // event overrides
        //

        protected override void OnPaint(PaintEventArgs e)
        {
            try
            {
                // Redraws the visible combo box on each grid repaint so the grid's own painting
                // does not cover it.
                if ((comboBox != null) && (comboBox.Visible == true))
                {
                    comboBox.Refresh();
                }
            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnPaint(e);
        }

        // column width
        protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e)
        {
            try
            {
                // The exception is caught here so the base handler below still runs when
                // repositioning fails; the other overrides follow the same pattern.
                DisplayComboBox();
            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnColumnWidthChanged(e);
        }
        protected override void OnCurrentCellChanged(EventArgs e)
        {
            try
            {
                DisplayComboBox(true);
            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnCurrentCellChanged(e);
        }
        protected override void OnCellLeave(DataGridViewCellEventArgs e)
        {
            try
            {
                // op param cell
                if ((2 <= e.ColumnIndex) && (e.ColumnIndex <= 8))
                {
                    this[e.ColumnIndex, e.RowIndex].ReadOnly = true;
                }

            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnCellLeave(e);
        }
        protected override void OnCellContentClick(DataGridViewCellEventArgs e)
        {
            try
            {
                // Header clicks report negative indices; they are only passed to traceLog, which
                // does nothing with them.
                if ((0 <= e.RowIndex) && (0 <= e.ColumnIndex))
                {
                    // A read-only cell in columns 2 to 8 is unlocked only if it already holds
                    // text. Empty cells in this range stay read-only.
                    if ((this[e.ColumnIndex, e.RowIndex].ReadOnly == true) && (2 <= e.ColumnIndex) && (e.ColumnIndex <= 8))
                    {
                        if ((this[e.ColumnIndex, e.RowIndex].Value != null) && !(this[e.ColumnIndex, e.RowIndex].Value.ToString().Equals("")))
                        {
                            this[e.ColumnIndex, e.RowIndex].ReadOnly = false;
                            this[e.ColumnIndex, e.RowIndex].DataGridView.Focus();
                        }
                    }
                    else if ((e.ColumnIndex == 1) || (e.ColumnIndex == 9))
                    {
                        this[e.ColumnIndex, e.RowIndex].ReadOnly = false;
                        this[e.ColumnIndex, e.RowIndex].DataGridView.Focus();
                    }
                }
                else
                {
                    traceLog("OnCellContentClick e.RowIndex:" + e.RowIndex + " e.ColumnIndex:" + e.ColumnIndex);
                }

            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnCellContentClick(e);
        }
        protected override void OnRowHeightChanged(DataGridViewRowEventArgs e)
        {
            try
            {
                DisplayComboBox();
            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnRowHeightChanged(e);
        }
        protected override void OnScroll(ScrollEventArgs e)
        {
            try
            {
                DisplayComboBox();
            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnScroll(e);
        }
        protected override void OnColumnHeadersHeightChanged(EventArgs e)
        {
            try
            {
                DisplayComboBox();
            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnColumnHeadersHeightChanged(e);
        }
        protected override void OnCellValidating(DataGridViewCellValidatingEventArgs e)
        {
            base.OnCellValidating(e);
        }
        protected override void OnResize(EventArgs e)
        {
            try
            {
                DisplayComboBox();
            }
            catch (Exception ex)
            {
                traceLog(ex.Message + "\n" + ex.StackTrace);
            }
            base.OnResize(e);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.ResumeLayout(false);
        }

        protected override bool ProcessDialogKey(Keys keyData)
        {
            // Masking with KeyCode drops modifier bits, so Shift+Return or Ctrl+Return also match
            // Return.
            Keys key = (keyData & Keys.KeyCode);
            switch (key)
            {
                case Keys.Return:
                    if (comboBox.Visible)
                    {
                        comboBox.Select();
                    }
                    // Returning true consumes Return even when the combo box is hidden, so the key
                    // never reaches the base handling.
                    return true;
                  
            }
            return base.ProcessDialogKey(keyData);
        }
        protected override bool ProcessDataGridViewKey(KeyEventArgs e)
        {
            // Handles Return on the grid's own key path as well. Otherwise the base grid would
            // move the current cell down a row.
            switch (e.KeyCode)
            {
                case Keys.Return:
                    if (comboBox.Visible)
                    {
                        comboBox.Select();
                    }
                    return true;  // didn`t change the cell.
            }
            return base.ProcessDataGridViewKey(e);
        }
    }
}
