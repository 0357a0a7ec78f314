using System;

namespace Syritia.ObjectStoreUI.StructureProvider
{
	/// <summary>
	/// Args sent on node change or check change events.
	/// </summary>
	public class StructureViewEventArgs : EventArgs {
		/// <summary>
		/// Values are assigned only in the constructor and exposed without setters, so an instance
		/// never changes after creation.
		/// </summary>
		private object tagObject;
		private bool isChecked;
		private bool isSelected;

		/// <summary>
		/// Indicates that node is checked.
		/// </summary>
		public bool IsChecked {
			get { return isChecked; }
		}

		/// <summary>
		/// Indicates that node is selected.
		/// </summary>
		public bool Isselected {
			get { return isSelected; }
		}

		/// <summary>
		/// Associated object (i.e. <see cref="UIContainer"/>, <see cref="UIObject"/>).
		/// </summary>
		public object TagObject {
			get { return tagObject; }
		}

		/// <summary>
		/// Ctor.
		/// </summary>
		/// <param name="tagObject">associated object</param>
		/// <param name="isSelected">is selected node</param>
		/// <param name="isChecked">is checked node</param>
		public StructureViewEventArgs(object tagObject, bool isSelected, bool isChecked) {
			// The parameter order is selected, then checked. Callers passing them swapped would
			// compile silently, since both are bool.
			this.tagObject = tagObject;
			this.isChecked = isChecked;
			this.isSelected = isSelected;
		}

		/// <summary>
		/// Overridden ToString-method.
		/// </summary>
		/// <returns>string representing the data object</returns>
		public override string ToString() {
			// Yields text such as "Folder; Selected=True; Ckecked=False". A null tagObject formats
			// as empty text before the first semicolon.
			return String.Format("{0}; Selected={1}; Ckecked={2}", tagObject, isSelected, isChecked);
		}
	}
}
