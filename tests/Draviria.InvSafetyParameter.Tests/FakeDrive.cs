using System;
using System.Collections.Generic;
using Draviria.Inverter;
using Draviria.InvSafetyTransaction;

/// <summary>
/// Test double of the drive behind IInvSafetyTransaction: the stand-in drive's safety option (stubs/DriveSim) answers
/// each 64-byte frame; the test may count bad frames and commands, give uncomplete replies first, or corrupt replies.
/// </summary>
public class FakeDrive : IInvSafetyTransaction
{
    public readonly DriveSim.SafetyOption Option = new DriveSim.SafetyOption();
    public Dictionary<int, byte[]> Blocks { get { return Option.Blocks; } }
    public string Password { get { return Option.Password; } }
    public int BadFrames;
    public List<byte> Commands = new List<byte>();
    /// <summary>Command -> uncomplete replies (error code, count) given before the normal reply.</summary>
    public Dictionary<byte, KeyValuePair<byte, int>> Uncomplete = new Dictionary<byte, KeyValuePair<byte, int>>();
    public bool CorruptReplies;

    public bool SafetyTransaction(string sendHexText, ref string recvHexText, int millisecondsTimeout = 6000)
    {
        byte[] f = new byte[64];
        for (int i = 0; i < 64; i++) f[i] = Convert.ToByte(sendHexText.Substring(i * 2, 2), 16);
        KeyValuePair<byte, int> un;
        byte[] reply;
        if (Uncomplete.TryGetValue(f[1], out un) && un.Value > 0)
        {
            // Only the uncomplete reply with its error code; the drive does nothing else with the frame.
            Uncomplete[f[1]] = new KeyValuePair<byte, int>(un.Key, un.Value - 1);
            byte[] r = new byte[25];
            r[0] = f[2];
            r[1] = un.Key;
            reply = DriveSim.SafetyOption.Frame(0x15, r);
        }
        else
        {
            reply = sendHexText.Length == 128 && sendHexText == sendHexText.ToUpperInvariant() ? Option.Answer(f) : null;
        }
        if (reply == null)
        {
            BadFrames++;
            return false;
        }
        Commands.Add(f[1]);
        if (CorruptReplies) reply[28] ^= 0x01;
        recvHexText = BitConverter.ToString(reply).Replace("-", "");
        return true;
    }

    public string GetDeviceName() { return "Drive1"; }
    public bool ChannelConnect() { return true; }
    public bool ChannelDisconnect() { return true; }
    public long GetChannelState() { return 1; }
    public int SFTCheck(byte[] lockTgt, byte[] sftflag, bool rte) { return 0; }
    public int SFTCheckMultiSJP1(string[] sLockTargetMultiArr, byte[] nSFTFlagArr, bool bRTE) { return 0; }
    public bool IsSpecifiedType(InvType type) { return false; }
    public bool IsSupportSafety() { return true; }
}
