/*
 * Message identifiers. Unspecified is -1, M001Q is 0, and every later member takes the next value
 * in declaration order, so inserting a member shifts the values of all members after it.
 */
using System.Windows.Forms;
using System.Resources;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Message ID
    /// </summary>
    public enum TextId
    {
        Unspecified = -1,
        M001Q = 0,
        M002W,
        M003W,
        M004W,
        M005W,
        M006Q,
        M007Q,
        M008W,
        M009I,
        M010W,
        M011W,
        M012Q,
        M013Q,
        M014E,
        M015E,
        M016E,
        M017E,
        M018E,
        M019E,
        M020E,
        M021E,
        M022E,
        M023E,
        M024E,
        M025E,
        M026E,
        M027E,
        M028E,
        M029E,
        M030E,
        M031E,
        M032E,
        M033E,
        M034E,
        M035E,
        M0036E,
        M0037E,
        M0038E,
        M039E,
        M040W,
        M041W,
        /// <summary>
        /// Takes the next value in sequence, 41, not 99; the digits in a member's name do not set
        /// its value.
        /// </summary>
        M099E,
        G010,
        G011,
        G012,
        G013,
        G014,
        G015,
        G016,
        G017,
        G020,
        G021,
        G022,
        G023,
        G024,
        G025,
        G031,
        G041,
        G050,
        G051,
        G052,
        G053,
        G054,
        G055,
        F001,
    }
}
