/*
 * Orders ParameterRow objects either by number or by edit-cell order value. It remembers the
 * column and direction chosen through repeated SelectColumn calls, which a sort uses through
 * Compare.
 */
namespace Draviria.InvSafetyParameter
{
	using System;
	using System.Collections;

	/// <summary>
	/// Summary description for RowComparator.
	/// </summary>
	public class RowComparator : IComparer
	{
		private OrderColumn orderColumn = OrderColumn.OrderNo;
		private bool orderAscending = true;

		/// <summary>
		/// Selecting the current column again flips the direction; a newly chosen column starts
		/// ascending for OrderNo and descending for OrderValue.
		/// </summary>
		public void SelectColumn(OrderColumn column)
		{
			if (orderColumn == column)
			{
				orderAscending = !orderAscending;
			}
			else
			{
				orderColumn = column;
				if (orderColumn == OrderColumn.OrderNo)
				{
					orderAscending = true;
				}
				else
				{
					orderAscending = false;
				}
			}
		}

		public int Compare(object a, object b)
		{
			int result = 0;
			ParameterRow rowA = (ParameterRow)a;
			ParameterRow rowB = (ParameterRow)b;
			switch (orderColumn)
			{
				case OrderColumn.OrderNo:
					result = rowA.No.CompareTo(rowB.No);
					break;
				case OrderColumn.OrderValue:
					int va = rowA.EditCellOrderValue;
					int vb = rowB.EditCellOrderValue;
					if (va == vb)
					{
						// Equal values fall back to reversed number order, so after the descending
						// flip that OrderValue starts with, tied rows appear in ascending number.
						result = -(rowA.No.CompareTo(rowB.No));
					}
					else if (va < vb)
					{
						result = -1;
					}
					else
					{
						result = 1;
					}
					break;
				default:
					// Any column other than the two handled above throws.
					throw new ApplicationException("Unexpected order");
			}

			if (!orderAscending)
			{
				result = -result;
			}

			return result;
		}

		public void Reset()
		{
			orderColumn = OrderColumn.OrderNo;
			orderAscending = true;
		}
	}
}
