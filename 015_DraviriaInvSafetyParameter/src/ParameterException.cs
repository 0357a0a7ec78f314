/*
 * Exception type derived from ApplicationException, built from a message alone or from a message
 * plus the exception it wraps.
 */
using System;

using System.Runtime.InteropServices;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Hides this type from COM clients.
    /// </summary>
    [ComVisible(false)]
    public class ParameterException : ApplicationException
    {
        public ParameterException(string text)
            : base(text)
        {
        }

        public ParameterException(string text, Exception ex)
            : base(text, ex)
        {
        }

        
    }

}
