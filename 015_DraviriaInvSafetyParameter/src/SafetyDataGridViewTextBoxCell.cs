using System;
using System.Windows.Forms;

namespace Draviria.InvSafetyParameter
{
	/// <summary>
	/// 安全機能パラメータのテキストボックスデータグリッドのセル
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class SafetyDataGridViewTextBoxCell : DataGridViewTextBoxCell, ISafetyDataGridCell
	{
		private Parameter _Data;
		public Parameter Data
		{
			get { return _Data; }
			set { _Data = value; }
		}

		public event EventHandler OnChanged;

		/// <param name='data'>
		/// 安全機能パラメータ
		/// </param>
		public SafetyDataGridViewTextBoxCell(Parameter data)
		{
			this.Data = data;
			// The cell holds the display text of the value.
			this.Value = data.Text;
		}

		public bool IsCombo()
		{
			return false;
		}

		public void Apply()
		{
			Data.Value = Data.Definition.UnscaleValue(Decimal.Parse((string)this.Value));
		}

		/// <summary>
		/// True when the text is no number, has more decimals than the Scale allows, or is out of
		/// the range.
		/// </summary>
		public bool HasError()
		{
			decimal value;
			if (!Decimal.TryParse(this.Value as string, out value)) return true;
			if (Data.Definition.ScaleValue(Data.Definition.UnscaleValue(value)) != value) return true;
			return !Data.Definition.IsInRange(value);
		}

		protected override bool SetValue(int rowIndex, object value)
		{
			string oldValue = this.Value as string;
			decimal number;
			// A number of valid precision is shown in the definition's format, so that it
			// compares with the current and default texts.
			if (value is string && Decimal.TryParse((string)value, out number)
				&& Data.Definition.ScaleValue(Data.Definition.UnscaleValue(number)) == number)
			{
				value = Data.Definition.FormatValueText(number);
			}
			bool ret = base.SetValue(rowIndex, value);
			// Only edits in the grid count as changes, not the value set on construction.
			if (this.DataGridView != null && oldValue != (this.Value as string))
			{
				UIHelper.IsModified = true;
				if (OnChanged != null)
				{
					OnChanged(this, EventArgs.Empty);
				}
			}
			return ret;
		}
	}
}
