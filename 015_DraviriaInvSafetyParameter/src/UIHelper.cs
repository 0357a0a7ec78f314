using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Message boxes by TextId, the password rule and the edited flag of the parameter window.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public static class UIHelper
    {
        /// <summary>
        /// 1 to 8 letters or digits: the password frame carries 8 bytes (its 9th byte is the
        /// start flag).
        /// </summary>
        public static readonly Regex PasswordPatternRegex = new Regex("^[0-9A-Za-z]{1,8}$");

        /// <summary>Set when a parameter cell's value changes; cleared when values are read, written or saved.</summary>
        public static bool IsModified;

        public static DialogResult MessageBox(TextId id)
        {
            return MessageBox(id, MessageBoxButtons.OK);
        }

        /// <summary>The icon follows the id's last letter: Q question, W warning, E error, I information.</summary>
        public static DialogResult MessageBox(TextId id, MessageBoxButtons buttons)
        {
            MessageBoxIcon icon;
            switch (id.ToString()[id.ToString().Length - 1])
            {
                case 'Q': icon = MessageBoxIcon.Question; break;
                case 'W': icon = MessageBoxIcon.Warning; break;
                case 'E': icon = MessageBoxIcon.Error; break;
                default: icon = MessageBoxIcon.Information; break;
            }
            return System.Windows.Forms.MessageBox.Show(ResourceTextMapping.GetText(id), ResourceTextMapping.GetText(TextId.F001), buttons, icon);
        }
    }
}
