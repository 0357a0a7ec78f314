/*
 * A grid row for one parameter that pairs its current value, which may be null, with the value
 * being edited. The constructor chooses a combo cell for select-type definitions and a text cell
 * otherwise. It fills seven columns: number, name, edit cell, current text, unit, default and
 * range. Each OnChanged from the edit cell reruns SetCellStyles to recolour the row.
 * EditCellOrderValue supplies a sort key that ranks errors first.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
namespace Draviria.InvSafetyParameter
{
	/// <summary>
	/// パラメータの行
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ParameterRow : DataGridViewRow
	{
		private Parameter _CurrentValue;
		/// <summary>
		/// 現在の値
		/// </summary>
		public Parameter CurrentValue
		{
			get { return _CurrentValue; }
			private set { _CurrentValue = value; }
		}
		
		private Parameter _EditValue;
		/// <summary>
		/// 編集中の値
		/// </summary>
		public Parameter EditValue
		{
			get { return _EditValue; }
			private set { _EditValue = value; }
		}
		
		private ISafetyDataGridCell _EditCell;
		/// <summary>
		/// 編集値セルの値
		/// </summary>
		public ISafetyDataGridCell EditCell
		{
			get {return _EditCell;}
			private set {_EditCell = value;}
		}
		/// <returns>
		/// セルのドキュメント
		/// </returns>
		public ParameterDefinition Definition
		{
			get
			{
				return EditValue.Definition;
			}
		}

		/// <returns>
		/// パラメータ番号
		/// </returns>
		public string No
		{
			get
			{
				return Definition.No;
			}
		}

		/// <returns>
		/// パラメータ名称
		/// </returns>
		public string Name
		{
			get
			{
				return Definition.Name;
			}
		}

		/// <returns>
		/// 単位
		/// </returns>
		public string Unit
		{
			get
			{
				return Definition.Unit;
			}
		}

		/// <returns>
		/// 範囲
		/// </returns>
		public string Range
		{
			get
			{
				if (Definition.IsSelect) {return "";}
				// For example, min text "0" and max text "100" give "0..100"; select-type
				// parameters show an empty range.
				return Definition.MinDataText + ".." + Definition.MaxDataText;
			}
		}

		/// <returns>
		/// デフォルト文字列
		/// </returns>
		public string DefaultText
		{
			get
			{
				return Definition.DefaultDataText;
			}
		}

		/// <returns>
		/// 編集値セルの値
		/// </returns>
		public string EditCellValue
		{
			get
			{
				// A combo cell holds a long key, so it goes through ToString. A text cell's Value
				// is cast directly and must therefore be a string or null.
				if (EditCell is SafetyDataGridViewComboBoxCell)
				{
					return ((SafetyDataGridViewComboBoxCell) EditCell).Value.ToString();
				}
				else
				{
					return (string) ((SafetyDataGridViewTextBoxCell) EditCell).Value;
				}
			}
		}

		/// <returns>
		/// 編集値セルの値 (ソート用 実値が大きい順に並び変わる)
		/// </returns>
		public int EditCellOrderValue
		{
			// The sort key ranks the row: 10 for an error, 5 if the value differs from the current
			// value, 1 if it differs from the default, and 0 otherwise. Combo text is parsed as a
			// raw long. Text input is parsed as a decimal and converted by Definition.UnscaleValue
			// before comparison. For example, with no error, a current value of 3 and an edited
			// value of 5, the key is 5. With a null CurrentValue, the current-value test is
			// skipped.
			get
			{
				// エラーの時
				if (EditCell.HasError())
				{
					return 10;
				}
				
				long eval = 0;
				if (EditCell.IsCombo())
				{
					eval = long.Parse(EditCellValue);
				}
				else
				{
					eval = Definition.UnscaleValue(Decimal.Parse(EditCellValue));
				}
				if (CurrentValue != null && eval != CurrentValue.Value)
				{
					// 現在値から変更あり
					return 5;
				}
			    if (eval != Definition.DefaultData)
			    {
                    // 規定値以外
                    return 1;
			    }
			    // 無設定時の規定値
			    return 0;
			}
		}

		// 背景色
		private readonly Color DefaultBackground = Color.White;
		private readonly Color NotCurrentLineBackground = Color.Pink;
		private readonly Color ModifiedCellBackground = Color.Cyan;
		private readonly Color ErrorCellBackground = Color.Orange;


		/// <returns>
		/// ParameterRow
		/// </returns>
		/// <param name='currentValue'>
		/// 現在のパラメータのインスタンス
		/// </param>
		/// <param name='editValue'>
		/// 編集するパラメータのインスタンス
		/// </param>
		/// <param name='grid'>
		/// Grid.
		/// </param>
		public ParameterRow(Parameter currentValue, Parameter editValue, DataGridView grid)
		{
			CurrentValue = currentValue;
			EditValue = editValue;
			
			if (Definition.IsSelect)
			{
				EditCell = new SafetyDataGridViewComboBoxCell(EditValue);
			}else{
				EditCell = new SafetyDataGridViewTextBoxCell(EditValue);
			}
			EditCell.OnChanged += this.EditCell_OnChanged;
			// CreateCells builds cells from the grid's columns, and the indexes 0 to 6 below
			// assume the grid has at least seven columns.
			CreateCells(grid);
			Cells[0].Value = No;
			Cells[1].Value = Name;
			// This replaces the cell CreateCells made in column 2 with the edit cell. (Mono's cell
			// indexer inserts instead of replacing, so the old cell is removed first.)
			Cells.RemoveAt(2);
			Cells.Insert(2, (DataGridViewCell)EditCell);
			// A null CurrentValue shows as an empty current column.
			Cells[3].Value = (CurrentValue == null ? "" : CurrentValue.Text);
			Cells[4].Value = Unit;
			Cells[5].Value = DefaultText;
			Cells[6].Value = Range;
			
			SetCellStyles();
			Resizable = DataGridViewTriState.False;
		}
		
		private void EditCell_OnChanged(object sender, EventArgs e)
		{
			SetCellStyles();
		}

		/// <summary>
		/// The row turns pink when a current value exists, its comparison string differs from the
		/// edit value, and the edit cell has no error; otherwise it is white. The edit cell turns
		/// orange when it is empty or in error, cyan when it differs from the default, and
		/// otherwise takes the row colour. For example, with current "1.5", edit "2.0" and default
		/// "2.0", the row and edit cell are both pink.
		/// </summary>
		private void SetCellStyles()
		{
			Color color = DefaultBackground;

			// 背景色
			this.DefaultCellStyle.BackColor = DefaultBackground;

			// 現在値が取得できた場合
			if (CurrentValue != null)
			{
				// For select-type parameters the key is compared as a string, because
				// EditCellValue returns the combo key through ToString.
				string cmp_CurrentValue = (Definition.IsSelect ? CurrentValue.Value.ToString() : CurrentValue.Text);
				if (cmp_CurrentValue != EditCellValue)
				{
					if (!EditCell.HasError())
					{
						this.DefaultCellStyle.BackColor = NotCurrentLineBackground;
						color = NotCurrentLineBackground;
					}
				}
			}


			if (EditCellValue == "")
			{
				color = ErrorCellBackground;
			}
			else if (EditCell.HasError())
			{
				color = ErrorCellBackground;
			}
			else
			{
				if (EditCell.IsCombo())
				{
					if (EditCellValue != Definition.DefaultData.ToString())
					{
						color = ModifiedCellBackground;
					}
				}
				else
				{
					if (EditCellValue != DefaultText)
					{
						color = ModifiedCellBackground;
					}

				}
			}
			((DataGridViewCell)EditCell).Style.BackColor = color;

			// Only text edit cells are right-aligned; combo cells keep their default alignment.
			if (Cells[2] is SafetyDataGridViewTextBoxCell)
			{
				Cells[2].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
			}

			// 現在値は右寄せ
			Cells[3].Style.Alignment = DataGridViewContentAlignment.MiddleRight;

			Cells[4].Style.Alignment = DataGridViewContentAlignment.MiddleCenter;

			// 規定値を右寄せへ
			Cells[5].Style.Alignment = DataGridViewContentAlignment.MiddleRight;


		}

	}
}
