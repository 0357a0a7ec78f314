using System;
using System.Windows.Forms;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Generic interface for SafetyDataGridCell.
    /// </summary>
    public interface ISafetyDataGridCell
    {
        /// <summary>
        /// Parameter managed by this entry.
        /// </summary>
        Parameter Data { get; }

        /// <summary>
        /// Returns true if this cell is combo box.
        /// </summary>
        /// <returns></returns>
        bool IsCombo();

        /// <summary>
        /// Apply text to data.
        /// </summary>
        void Apply();

        /// <summary>
        /// Returns true if the contents of this cell is invalid.
        /// </summary>
        /// <returns></returns>
        bool HasError();

        /// <summary>
        /// Event handler that will be invoked when the value of cell is changed.
        /// </summary>
        event EventHandler OnChanged;
    }
}
