/*
 * Defines an exception type for communication errors that carries no message or data of its own.
 */
using System;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// 通信時のエラー
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class CommunicationException : System.ApplicationException
    {
        public CommunicationException()
        { 
        }
    }
}
