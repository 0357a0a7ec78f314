/*
 * Shows template parameters as grid rows and floats an external ComboBox over column 3 of the
 * current row when that row's parameter offers a list of selectable values. Rows are matched to
 * parameters by the ID in column 1, looked up in a dictionary that is rebuilt whenever
 * ParameterNow is set. Init must supply the combo box, the offset and the editable flag, and
 * ParameterNow must be set before DisplayComboBox can place the box. Scrolling, resizing, cell
 * changes, search, compare and header clicks each call DisplayComboBox again so the box follows
 * the cell or is hidden. GetSortCodeMark ranks rows by highlight color and value differences, and
 * the Enter key either focuses the combo box or starts editing column 3.
 */
using Draviria.DtmCustomInterface;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Draviria.IntegrationUI.UserTemplate
{
	public class UserTemplateGridView : BaseUserTempGridView
	{
		/// <summary>
		/// ParameterNow
		/// </summary>
		public TemplateParameter[] ParameterNow
		{
			get
			{
				return this.parameters;
			}
			set
			{
				// A null array leaves an empty dictionary, and two parameters with the same ID
				// make Dictionary.Add throw ArgumentException.
				this.parameters = value;
				this.parameterDictionary = new Dictionary<string, TemplateParameter>();
				for (int i = 0; value != null && i < value.Length; i++)
				{
					this.parameterDictionary.Add(value[i].ID, value[i]);
				}
			}
		}
		/// <summary>
		/// UserTemplateGridView
		/// </summary>
		public UserTemplateGridView()
		{
		}
		/// <summary>
		/// Init
		/// </summary>
		/// <param name="p">offset</param>
		/// <param name="cBox">combobox</param>
		/// <param name="editable">comboBoxVisible</param>
		public void Init(Point p, ComboBox cBox, bool editable)
		{
			// The offset widens the bounds checks in DisplayComboBox, and a false editable flag
			// keeps the combo box hidden on every row.
			this.offsetP = p;
			this.comboBox = cBox;
			this.comboBoxVisible = editable;
		}
		/// <summary>
		/// DisplayComboBox
		/// </summary>
		public void DisplayComboBox()
		{
			// Repositions the box without reloading its items or text.
			this.DisplayComboBox(false);
		}
		/// <summary>
		/// DisplayComboBox
		/// </summary>
		/// <param name="setMode">setMode</param>
		public void DisplayComboBox(bool setMode)
		{
			if (base.Created && base.CurrentCell != null && this.comboBox != null)
			{
				int columnIndex = base.CurrentCell.ColumnIndex;
				int rowIndex = base.CurrentCell.RowIndex;
				// Column 1 holds the parameter ID, and a row with no known ID returns here without
				// changing the box's visibility.
				if (string.IsNullOrEmpty(this.CurrentRow.Cells[1].Value as string) || !this.parameterDictionary.ContainsKey(this.CurrentRow.Cells[1].Value as string))
				{
					return;
				}
				TemplateParameter templateParameter = this.parameterDictionary[this.CurrentRow.Cells[1].Value as string];
				Point location;
				// Parameters with Error quality never get the box, even when the grid is editable.
				if (this.comboBoxVisible && templateParameter.Quality != TemplateParameterValueQuality.Error)
				{
					if (base.CurrentCell.ReadOnly)
					{
						this.comboBox.Visible = false;
						return;
					}
					// The box is shown only when the parameter has a current template value and at
					// least one selectable item.
					if (templateParameter.TemplateValue != null && templateParameter.SelectableItems != null && 0 < templateParameter.SelectableItems.Length)
					{
						// Only OnCurrentCellChanged passes true, so the item list and text are
						// reloaded once per cell change and not on every scroll or resize.
						if (setMode)
						{
							this.comboBox.Items.Clear();
							for (int i = 0; i < templateParameter.SelectableItems.Length; i++)
							{
								this.comboBox.Items.Add(templateParameter.SelectableItems[i]);
							}
							if (templateParameter.TemplateValue != null)
							{
								this.comboBox.Text = templateParameter.TemplateValue;
							}
							else if (0 < this.comboBox.Items.Count)
							{
								this.comboBox.Text = this.comboBox.Items[0].ToString();
							}
							else
							{
								this.comboBox.Text = "";
							}
						}
						location = default(Point);
						// Column 3's left edge is the summed widths of columns 0 to 2 minus the
						// horizontal scroll. With widths 40, 120 and 80 and a scroll of 30, X is
						// 210 in grid coordinates. The point is then mapped through the screen
						// into the parent's coordinates, because the box is positioned within the
						// parent.
						location.X = base.Columns[0].Width + base.Columns[1].Width + base.Columns[2].Width - base.HorizontalScrollingOffset;
						location.Y = base.ColumnHeadersHeight;
						location = base.PointToScreen(location);
						location = base.Parent.PointToClient(location);
						// The top of the first displayed row, plus one pixel.
						int num = location.Y + 1;
						// A current cell above the first displayed row or left of the first
						// displayed column is scrolled out of view, so the box is hidden.
						if (base.FirstDisplayedScrollingRowIndex <= rowIndex && base.FirstDisplayedScrollingColumnIndex <= columnIndex)
						{
							// Adds the heights of visible rows between the first displayed row and
							// the current row. With a 25-pixel header and two 22-pixel rows above,
							// num becomes 26 + 44 = 70.
							for (int j = base.FirstDisplayedScrollingRowIndex; j < rowIndex; j++)
							{
								if (base.Rows[j].Visible)
								{
									num += base[columnIndex, j].Size.Height;
								}
							}
							// Hides the box when the cell's bottom edge reaches the grid's bottom
							// plus the vertical offset and a 22-pixel margin.
							if (num + base[columnIndex, rowIndex].Size.Height >= this.offsetP.Y + base.Top + base.Height + 6 + 16)
							{
								this.comboBox.Visible = false;
								return;
							}
							// Shows the box only when it starts right of the left bound and column
							// 3's right edge fits inside the grid's width.
							if (this.offsetP.X + base.Left + 1 <= location.X && location.X + base[3, rowIndex].Size.Width < base.Left + base.Width)
							{
								this.comboBox.Left = location.X + 1;
								this.comboBox.Width = base[3, rowIndex].Size.Width;
								this.comboBox.Top = num;
								this.comboBox.Height = base[columnIndex, rowIndex].Size.Height;
								this.comboBox.Visible = true;
								return;
							}
							this.comboBox.Visible = false;
							return;
						}
						else
						{
							this.comboBox.Visible = false;
						}
						return;
					}
					else
					{
						// A parameter without selectable items or a template value gets an
						// emptied, hidden box.
						this.comboBox.Items.Clear();
						if (this.comboBox != null)
						{
							this.comboBox.Visible = false;
							return;
						}
						return;
					}
				}
				else
				{
					this.comboBox.Visible = false;
					return;
				}
			}
			else if (this.comboBox != null)
			{
				this.comboBox.Visible = false;
			}
		}
		/// <summary>
		/// Initialize
		/// </summary>
		public override void Initialize()
		{
			// Only columns 1 and 3 allow programmatic sorting, and the comparison checkbox is
			// hidden.
			base.Initialize();
			base.Columns[0].SortMode = DataGridViewColumnSortMode.NotSortable;
			base.Columns[1].SortMode = DataGridViewColumnSortMode.Programmatic;
			base.Columns[2].SortMode = DataGridViewColumnSortMode.NotSortable;
			base.Columns[3].SortMode = DataGridViewColumnSortMode.Programmatic;
			base.Columns[4].SortMode = DataGridViewColumnSortMode.NotSortable;
			base.Columns[5].SortMode = DataGridViewColumnSortMode.NotSortable;
			base.Columns[6].SortMode = DataGridViewColumnSortMode.NotSortable;
			base.ShowCompareCheckbox(false);
		}
		/// <summary>
		/// SearchHandler
		/// </summary>
		/// <param name="sKeyword">sKeyword</param>
		public override void SearchHandler(string sKeyword)
		{
			base.SearchHandler(sKeyword);
			// No current cell is left after the search, so the box has no row to follow.
			if (base.CurrentCell == null)
			{
				this.comboBox.Visible = false;
				return;
			}
			this.DisplayComboBox();
		}
		/// <summary>
		/// CompareCheckedHandler
		/// </summary>
		/// <param name="sendor">sendor</param>
		/// <param name="checkon">checkon</param>
		public override void CompareCheckedHandler(object sendor, bool checkon)
		{
			base.CompareCheckedHandler(sendor, checkon);
			this.DisplayComboBox();
		}
		/// <summary>
		/// CompareHandler
		/// </summary>
		/// <param name="bIsCompare">bIsCompare</param>
		public override void CompareHandler(bool bIsCompare)
		{
			base.CompareHandler(bIsCompare);
			if (bIsCompare)
			{
				// In compare mode the grid scrolls to the first visible row.
				for (int i = 0; i < base.RowCount; i++)
				{
					if (base.Rows[i].Visible)
					{
						base.FirstDisplayedScrollingRowIndex = i;
						break;
					}
				}
			}
			this.DisplayComboBox();
		}
		/// <summary>
		/// HeaderMouseClick
		/// </summary>
		/// <param name="iCol">iCol</param>
		public override void HeaderMouseClick(int iCol)
		{
			base.HeaderMouseClick(iCol);
			this.DisplayComboBox();
		}
		/// <summary>
		/// GetValueOrTempValue
		/// </summary>
		/// <param name="oRow">oRow</param>
		/// <returns>string</returns>
		public override string GetValueOrTempValue(DataGridViewRow oRow)
		{
			// Column 3 is the value or temporary value, column 4 the current value and column 6
			// the default. A null cell reads as an empty string, so the comparisons in
			// GetSortCodeMark never see null.
			if (oRow.Cells[3].Value == null)
			{
				return "";
			}
			return oRow.Cells[3].Value.ToString();
		}
		/// <summary>
		/// GetCurrentValue
		/// </summary>
		/// <param name="oRow">oRow</param>
		/// <returns>string</returns>
		public override string GetCurrentValue(DataGridViewRow oRow)
		{
			if (oRow.Cells[4].Value == null)
			{
				return "";
			}
			return oRow.Cells[4].Value.ToString();
		}
		/// <summary>
		/// GetDefaultValue
		/// </summary>
		/// <param name="oRow">oRow</param>
		/// <returns>string</returns>
		public override string GetDefaultValue(DataGridViewRow oRow)
		{
			if (oRow.Cells[6].Value == null)
			{
				return "";
			}
			return oRow.Cells[6].Value.ToString();
		}
		/// <summary>
		/// GetSortCodeMark
		/// </summary>
		/// <param name="oRow">oRow</param>
		/// <returns>string</returns>
		public override string GetSortCodeMark(DataGridViewRow oRow)
		{
			// Returns a one-letter mark: a for error color, b for warning color, c, d or e for
			// value differences, n for none. An uncolored row with a null column 3 returns an
			// empty string.
			string text = "";
			Color backColor = oRow.Cells[3].Style.BackColor;
			if (backColor.Equals(mErrorBackColor))
			{
				text = "a";
			}
			else if (backColor.Equals(mWarningBackColor))
			{
				text = "b";
			}
			if (!string.IsNullOrEmpty(text))
			{
				return text;
			}
			if (oRow.Cells[3].Value == null)
			{
				return "";
			}
			string valueOrTempValue = this.GetValueOrTempValue(oRow);
			string currentValue = this.GetCurrentValue(oRow);
			string defaultValue = this.GetDefaultValue(oRow);
			// Outside compare mode a value that differs from the current value always marks c. In
			// compare mode both value checkboxes must be checked. For example, value 5 and current
			// 5 are not c, and since d and e need compare mode, the row gets n outside it.
			if (!valueOrTempValue.Equals(currentValue) && ((m_bIsCompare && this.CheckedValueOrTemp && this.CheckedCurrentOrValue) || !m_bIsCompare))
			{
				text = "c";
				return text;
			}
			// The d and e marks are given only in compare mode, with the default checkbox and the
			// matching value checkbox checked.
			if (!valueOrTempValue.Equals(defaultValue) && m_bIsCompare && this.CheckedValueOrTemp && this.CheckedDefault)
			{
				text = "d";
			}
			else if (!currentValue.Equals(defaultValue) && m_bIsCompare && this.CheckedCurrentOrValue && this.CheckedDefault)
			{
				text = "e";
			}
			else
			{
				text = "n";
			}
			return text;
		}
		/// <summary>
		/// CheckBoxColumnClick
		/// </summary>
		/// <param name="iCol">col</param>
		/// <param name="iRow">row</param>
		/// <returns>is checkbox column</returns>
		public override bool CheckBoxColumnClick(int iCol, int iRow)
		{
			return base.CheckBoxColumnClick(iCol, iRow);
		}
		/// <summary>
		/// OnPaint
		/// </summary>
		/// <param name="e">PaintEventArgs</param>
		protected override void OnPaint(PaintEventArgs e)
		{
			// Redrawing the box before the grid paints keeps the overlay visible above the cells.
			if (this.comboBox != null && this.comboBox.Visible)
			{
				this.comboBox.Refresh();
			}
			base.OnPaint(e);
		}
		/// <summary>
		/// OnColumnWidthChanged
		/// </summary>
		/// <param name="e">DataGridViewColumnEventArgs</param>
		protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e)
		{
			this.DisplayComboBox();
			base.OnColumnWidthChanged(e);
		}
		/// <summary>
		/// OnCurrentCellChanged
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected override void OnCurrentCellChanged(EventArgs e)
		{
			// Passing true makes a newly selected row load its own choices into the box.
			this.DisplayComboBox(true);
			base.OnCurrentCellChanged(e);
		}
		/// <summary>
		/// OnRowHeightChanged
		/// </summary>
		/// <param name="e">DataGridViewRowEventArgs</param>
		protected override void OnRowHeightChanged(DataGridViewRowEventArgs e)
		{
			this.DisplayComboBox();
			base.OnRowHeightChanged(e);
		}
		/// <summary>
		/// OnScroll
		/// </summary>
		/// <param name="e">ScrollEventArgs</param>
		protected override void OnScroll(ScrollEventArgs e)
		{
			this.DisplayComboBox();
			base.OnScroll(e);
		}
		/// <summary>
		/// OnColumnHeadersHeightChanged
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected override void OnColumnHeadersHeightChanged(EventArgs e)
		{
			this.DisplayComboBox();
			base.OnColumnHeadersHeightChanged(e);
		}
		/// <summary>
		/// OnCellMouseClick
		/// </summary>
		/// <param name="e">DataGridViewCellMouseEventArgs</param>
		protected override void OnCellMouseClick(DataGridViewCellMouseEventArgs e)
		{
			// A right-click on a cell that is not selected replaces the selection with that cell
			// alone. A click inside an existing selection leaves it intact.
			if (e.Button == MouseButtons.Right && e.ColumnIndex >= 0 && e.RowIndex >= 0)
			{
				DataGridViewCell dataGridViewCell = base[e.ColumnIndex, e.RowIndex];
				if (!dataGridViewCell.Selected)
				{
					base.ClearSelection();
					dataGridViewCell.Selected = true;
				}
			}
			base.OnCellMouseClick(e);
		}
		/// <summary>
		/// ProcessDialogKey
		/// </summary>
		/// <param name="keyData">keyData</param>
		/// <returns>bool</returns>
		protected override bool ProcessDialogKey(Keys keyData)
		{
			// Enter focuses the visible box. Otherwise it starts editing column 3 of the current
			// row if that cell is editable, or validates the form and passes Enter to the base
			// while an edit is open. Any other Enter is consumed by returning true.
			Keys keys = keyData & Keys.KeyCode;
			if (keys != Keys.Return)
			{
				return base.ProcessDialogKey(keyData);
			}
			if (this.comboBox.Visible)
			{
				this.comboBox.Select();
			}
			else if (base.CurrentCellAddress.Y >= 0 && !base[3, base.CurrentCellAddress.Y].ReadOnly)
			{
				if (base.EditingControl == null)
				{
					base.CurrentCell = base[3, base.CurrentCellAddress.Y];
					base.CurrentCell.Selected = true;
					base.BeginEdit(true);
				}
				else
				{
					Form form = base.FindForm();
					if (form != null)
					{
						form.Validate();
						return base.ProcessDialogKey(keyData);
					}
				}
			}
			return true;
		}
		/// <summary>
		/// ProcessDataGridViewKey
		/// </summary>
		/// <param name="e">KeyEventArgs</param>
		/// <returns>bool</returns>
		protected override bool ProcessDataGridViewKey(KeyEventArgs e)
		{
			// Gives Enter the same behavior when it arrives through the grid's own key handling.
			if (e.KeyCode != Keys.Return)
			{
				return base.ProcessDataGridViewKey(e);
			}
			if (this.comboBox.Visible)
			{
				this.comboBox.Select();
			}
			else if (base.CurrentCellAddress.Y >= 0 && !base[3, base.CurrentCellAddress.Y].ReadOnly)
			{
				if (base.EditingControl == null)
				{
					base.CurrentCell = base[3, base.CurrentCellAddress.Y];
					base.CurrentCell.Selected = true;
					base.BeginEdit(true);
				}
				else
				{
					Form form = base.FindForm();
					if (form != null)
					{
						form.Validate();
						return base.ProcessDataGridViewKey(e);
					}
				}
			}
			return true;
		}
		/// <summary>
		/// Added to the parent-coordinate limits when deciding whether the box fits.
		/// </summary>
		private Point offsetP;
		/// <summary>
		/// The external box placed over column 3. It is supplied by Init and not created here.
		/// </summary>
		private ComboBox comboBox;
		private bool comboBoxVisible;
		private TemplateParameter[] parameters;
		/// <summary>
		/// Maps a parameter ID to its parameter. Rebuilt in the ParameterNow setter.
		/// </summary>
		private IDictionary<string, TemplateParameter> parameterDictionary;
	}
}
