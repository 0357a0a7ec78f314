using System;
using System.Collections.Generic;
using System.Text;
using Draviria.Inverter;
using Draviria.InvSafetyTransaction;

/// <summary>
/// Test double of the drive behind IInvSafetyTransaction: checks the CRCs of every 64-byte frame
/// with its own CRC-32 and answers as the safety controller does (blocks, password, flash).
/// </summary>
public class FakeDrive : IInvSafetyTransaction
{
    public string Password = "pass1";
    public Dictionary<int, byte[]> Blocks = new Dictionary<int, byte[]>();
    public int BadFrames;
    public List<byte> Commands = new List<byte>();
    /// <summary>Command -> uncomplete replies (error code, count) given before the normal reply.</summary>
    public Dictionary<byte, KeyValuePair<byte, int>> Uncomplete = new Dictionary<byte, KeyValuePair<byte, int>>();
    public bool CorruptReplies;

    private Dictionary<int, byte[]> written = new Dictionary<int, byte[]>();
    private string newPassword;

    public FakeDrive()
    {
        for (int i = 1; i <= 3; i++) Blocks[i] = new byte[24];
    }

    public static uint Crc32(byte[] data, int start, int length)
    {
        uint crc = 0xFFFFFFFF;
        for (int i = start; i < start + length; i++)
        {
            crc ^= data[i];
            for (int k = 0; k < 8; k++) crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xEDB88320 : crc >> 1;
        }
        return ~crc;
    }

    private static bool CrcOk(byte[] f, int start, int length, int at)
    {
        return BitConverter.ToUInt32(f, at) == Crc32(f, start, length);
    }

    private string Frame(byte cmd, byte[] data)
    {
        byte[] f = new byte[64];
        f[0] = 0x03;
        f[1] = cmd;
        Buffer.BlockCopy(data, 0, f, 2, 25);
        BitConverter.GetBytes(Crc32(f, 2, 25)).CopyTo(f, 27);
        for (int i = 0; i < 25; i++) f[31 + i] = (byte)~data[i];
        BitConverter.GetBytes(Crc32(f, 31, 25)).CopyTo(f, 56);
        BitConverter.GetBytes(Crc32(f, 0, 60)).CopyTo(f, 60);
        if (CorruptReplies) f[28] ^= 0x01;
        return BitConverter.ToString(f).Replace("-", "");
    }

    /// <summary>The password bytes 1..8 of a password frame, bytes 2 and 3 swapped back.</summary>
    private static string DecodePassword(byte[] d)
    {
        byte[] p = new byte[8];
        Buffer.BlockCopy(d, 1, p, 0, 8);
        byte t = p[1]; p[1] = p[2]; p[2] = t;
        int n = Array.IndexOf(p, (byte)0xFF);
        return Encoding.ASCII.GetString(p, 0, n < 0 ? 8 : n);
    }

    public bool SafetyTransaction(string sendHexText, ref string recvHexText, int millisecondsTimeout = 6000)
    {
        byte[] f = new byte[64];
        for (int i = 0; i < 64; i++) f[i] = Convert.ToByte(sendHexText.Substring(i * 2, 2), 16);
        if (sendHexText.Length != 128 || sendHexText != sendHexText.ToUpperInvariant()
            || !CrcOk(f, 2, 25, 27) || !CrcOk(f, 31, 25, 56) || !CrcOk(f, 0, 60, 60))
        {
            BadFrames++;
            return false;
        }
        byte cmd = f[1];
        byte[] d = new byte[25];
        Buffer.BlockCopy(f, 2, d, 0, 25);
        Commands.Add(cmd);

        byte[] r = new byte[25];
        r[0] = d[0];
        KeyValuePair<byte, int> un;
        if (Uncomplete.TryGetValue(cmd, out un) && un.Value > 0)
        {
            Uncomplete[cmd] = new KeyValuePair<byte, int>(un.Key, un.Value - 1);
            r[1] = un.Key;
            recvHexText = Frame(0x15, r);
            return true;
        }
        switch (cmd)
        {
            case 0x62:
                r[1] = r[2] = (byte)(DecodePassword(d) == Password ? 0x00 : 0xFF);
                break;
            case 0x63:
                Encoding.ASCII.GetBytes("p1-FS").CopyTo(r, 1);
                r[6] = 0x02; r[7] = 0x01;   // MCU1 revision 01.02
                r[8] = 0x00; r[9] = 0x03;   // MCU2 revision 03.00
                break;
            case 0x65:
                Buffer.BlockCopy(Blocks[d[0] >> 4], 0, r, 1, 24);
                break;
            case 0x67:
                byte[] block = new byte[24];
                Buffer.BlockCopy(d, 1, block, 0, 24);
                written[d[0] >> 4] = block;
                break;
            case 0x69:
                foreach (KeyValuePair<int, byte[]> pair in written) Blocks[pair.Key] = pair.Value;
                written.Clear();
                break;
            case 0x6A:
                newPassword = DecodePassword(d);
                break;
            case 0x6B:
                Password = newPassword;
                break;
        }
        recvHexText = Frame(cmd, r);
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
