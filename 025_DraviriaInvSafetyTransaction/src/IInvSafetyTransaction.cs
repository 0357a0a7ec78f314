using System.Runtime.InteropServices;
using Draviria.Inverter;

namespace Draviria.InvSafetyTransaction
{
    /// <summary>
    /// What the safety parameter tool asks of the drive's DTM: the channel, the 64-byte safety
    /// frames as hex text, and the drive's safety state.
    /// </summary>
    [ComVisible(false)]
    public interface IInvSafetyTransaction
    {
        /// <summary>Sends one frame as uppercase hex text and returns the 64-byte reply as hex text. False when no reply came.</summary>
        bool SafetyTransaction(string sendHexText, ref string recvHexText, int millisecondsTimeout = 6000);

        string GetDeviceName();

        bool ChannelConnect();

        bool ChannelDisconnect();

        /// <summary>1 while a connection is online, else 0.</summary>
        long GetChannelState();

        /// <summary>0: safe, 1: unsafe, 2 or 255: try later.</summary>
        int SFTCheck(byte[] lockTgt, byte[] sftflag, bool rte);

        /// <summary>0: safe, 1: unsafe, 2 or 255: try later.</summary>
        int SFTCheckMultiSJP1(string[] sLockTargetMultiArr, byte[] nSFTFlagArr, bool bRTE);

        bool IsSpecifiedType(InvType type);

        bool IsSupportSafety();
    }
}
