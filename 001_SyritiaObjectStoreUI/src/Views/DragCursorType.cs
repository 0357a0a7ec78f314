using System;

namespace Syritia.ObjectStoreUI.Views
{
    /// <summary>
    /// Values are 0, 1 and 2 in declaration order. Inserting a member before Down changes the
    /// number of every later member.
    /// </summary>
    [Serializable]
    internal enum AutoScrollDirection
    {
        None,
        Up,
        Down
    }

    /// <summary>
    /// Specifies what cursor shall be shown during drag'n drop.
    /// </summary>
    [Serializable]
    public enum DragCursorType
    {
        /// <summary>
        /// No custom cursor will be used.
        /// </summary>
        None,

        /// <summary>
        /// A white page will be used as cursor.
        /// </summary>
        DragIcon,

        /// <summary>
        /// A custom set cursor will be used.
        /// </summary>
        Custom
    }
}
