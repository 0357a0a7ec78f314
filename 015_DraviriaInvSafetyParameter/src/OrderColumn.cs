using System.Windows.Forms;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Order column
    /// </summary>
    public enum OrderColumn
    {
        /// <summary>
        /// Explicit values fix each member's number whatever the declaration order.
        /// </summary>
        OrderNo = 0,
        OrderValue = 1
    }
}
