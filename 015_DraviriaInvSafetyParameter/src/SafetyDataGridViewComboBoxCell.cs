/*
 * A combo cell for select-type parameters, built from the key/label pairs in
 * Definition.ValueSettings. If the parameter's value is not a listed key, it is added first with
 * an empty label so the cell can still hold it. HasError reports exactly that case, and Apply
 * writes the selected key back into Data.Value. OnEnter takes a snapshot of the value. OnLeave
 * compares against that snapshot and, on a change, sets UIHelper.IsModified and raises OnChanged,
 * which the owning row uses to recolour itself.
 */
using System.Windows.Forms;
using System.Collections.Generic;
using System;

namespace Draviria.InvSafetyParameter
{
	/// <summary>
	/// 安全機能パラメータのコンボボックスデータグリッドのセル
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class SafetyDataGridViewComboBoxCell : DataGridViewComboBoxCell, ISafetyDataGridCell
	{
		private Parameter _Data;
		public Parameter Data
		{
			get { return _Data; }
			set { _Data = value; }
		}
		private string	oldValue;
		
		public event EventHandler OnChanged;

		/// <returns>
		/// SafetyDataGridViewComboBoxCell
		/// </returns>
		/// <param name='data'>
		/// 安全機能パラメータ
		/// </param>
		public SafetyDataGridViewComboBoxCell(Parameter data)
		{
			List<KeyValuePair<long, string>> list = new List<KeyValuePair<long, string>>();
			
			this.Data = data;
			
			// 独自仕様の可能性があるので選択肢をチェック
			if (!data.Definition.ValueSettings.ContainsKey(data.Value))
			{
				// The empty label marks the entry as outside the settings, and GetFormattedValue
				// skips empty labels.
				list.Add(new KeyValuePair<long, string>(data.Value, ""));
			}
			foreach (long value in data.Definition.ValueSettings.Keys)
			{
				list.Add(new KeyValuePair<long, string>(value, data.Definition.ValueSettings[value]));
			}
			
			DataSource = list;
			ValueMember = "Key";
			DisplayMember = "Value";
			// data.Valueは選択肢にない場合があるので。。。
			this.Value = data.Value;
			FlatStyle = FlatStyle.Flat;
		}

		/// <returns>
		/// セルがコンボボックスの場合はtrue
		/// </returns>
		public bool IsCombo()
		{
			return true;
		}

		public void Apply()
		{
			// The cast assumes Value holds a long key; a value of another type throws an
			// InvalidCastException.
			Data.Value = (long)this.Value;
		}
		
		public bool HasError()
		{
			// This is true only for the out-of-list value added in the constructor, or for any
			// other key missing from ValueSettings.
			return (!Data.Definition.ValueSettings.ContainsKey((long)this.Value));
		}

		// Mono's combo cell neither shows DisplayMember nor parses it back, and its drop-down
		// starts on the first item: these three map key and label through the list as .NET does.
		protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle,
			System.ComponentModel.TypeConverter valueTypeConverter, System.ComponentModel.TypeConverter formattedValueTypeConverter,
			DataGridViewDataErrorContexts context)
		{
			// Equals on the boxed key matches only a long, so a boxed int 3 does not match key 3
			// and falls through to the base formatting. Entries with empty labels also fall
			// through.
			foreach (KeyValuePair<long, string> item in (DataSource as List<KeyValuePair<long, string>>) ?? new List<KeyValuePair<long, string>>())
			{
				if (item.Key.Equals(value) && item.Value != "") return item.Value;
			}
			return base.GetFormattedValue(value, rowIndex, ref cellStyle, valueTypeConverter, formattedValueTypeConverter, context);
		}

		public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle,
			System.ComponentModel.TypeConverter formattedValueTypeConverter, System.ComponentModel.TypeConverter valueTypeConverter)
		{
			foreach (KeyValuePair<long, string> item in (DataSource as List<KeyValuePair<long, string>>) ?? new List<KeyValuePair<long, string>>())
			{
				// The first pair whose label equals the shown text supplies the key; text with no
				// matching label is left to the base parse.
				if (item.Value.Equals(formattedValue)) return item.Key;
			}
			return base.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter);
		}

		public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
		{
			base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);
			ComboBox comboBox = DataGridView.EditingControl as ComboBox;
			// The editor opens on the row's stored key rather than on the first item.
			if (comboBox != null) comboBox.SelectedValue = GetValue(rowIndex);
		}

		protected override void OnEnter(int rowIndex, bool throughMouseClick)
		{
			// The value is stored as a string so that OnLeave can detect a change by plain string
			// comparison.
			this.oldValue = this.Value.ToString();
			base.OnEnter(rowIndex, throughMouseClick);

		}

		protected override void OnLeave(int rowIndex, bool throughMouseClick)
		{
			base.OnLeave(rowIndex, throughMouseClick);
			// Leaving the cell without a change raises nothing and leaves UIHelper.IsModified as
			// it was.
			if (this.oldValue != Value.ToString())
			{
				UIHelper.IsModified = true;
                if (OnChanged != null)
                {
                    OnChanged(this, EventArgs.Empty);
                }
			}
		}
		

	}
}
