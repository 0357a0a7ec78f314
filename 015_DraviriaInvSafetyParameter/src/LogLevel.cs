/*
 * Log severity levels declared in order from FATAL as 0 through DEBUG as 4.
 */
using System.Resources;
using System.Windows.Forms;

namespace Draviria.InvSafetyParameter
{
    public enum LogLevel
    {
        FATAL,
        ERROR,
        WARNING,
        INFO,
        DEBUG
    };
}
