// Stands in for the drive's safety option ("p1-FS"), which the safety parameter tool (parts 015, 025) reaches over the
// drive's USB port. Own code, written from the frames of 015's SafetyTransferChannel and the sequence its
// Communicator runs. A frame is 64 bytes: 03h, command, 25 data bytes, their CRC-32, the data inverted, its CRC-32,
// the CRC-32 of bytes 0 to 59 (each CRC low byte first). A reply echoes the command and the first data byte; the
// uncomplete reply (15h) carries an error code in its data byte 1: 50 out of sequence (no PC access, or not signed in
// with the password), 51 busy (the first request to write the flash finds it busy). A frame whose CRCs do not fit
// gets no reply. Three blocks of 24 bytes, cleared at the start; the password starts as "pass1".
using System;
using System.Collections.Generic;
using System.Text;

namespace DriveSim
{
    public sealed class SafetyOption
    {
        public const int FrameSize = 64;
        private const byte Uncomplete = 0x15, SequenceError = 50, Busy = 51;

        /// <summary>The three parameter blocks (1 to 3) and the password, as the drive holds them.</summary>
        public readonly Dictionary<int, byte[]> Blocks = new Dictionary<int, byte[]>();
        public string Password = "pass1";
        private readonly Dictionary<int, byte[]> mWritten = new Dictionary<int, byte[]>();
        private string mNewPassword;
        private bool mAccess, mSignedIn, mFlashBusy;

        public SafetyOption()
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

        private static bool CrcFits(byte[] f, int start, int length, int at)
        {
            return BitConverter.ToUInt32(f, at) == Crc32(f, start, length);
        }

        public static byte[] Frame(byte command, byte[] data)
        {
            var f = new byte[FrameSize];
            f[0] = 0x03;
            f[1] = command;
            Array.Copy(data, 0, f, 2, 25);
            BitConverter.GetBytes(Crc32(f, 2, 25)).CopyTo(f, 27);
            for (int i = 0; i < 25; i++) f[31 + i] = (byte)~data[i];
            BitConverter.GetBytes(Crc32(f, 31, 25)).CopyTo(f, 56);
            BitConverter.GetBytes(Crc32(f, 0, 60)).CopyTo(f, 60);
            return f;
        }

        /// <summary>The password of data bytes 1 to 8 (bytes 2 and 3 come swapped; FFh ends it).</summary>
        private static string DecodePassword(byte[] d)
        {
            var p = new byte[8];
            Array.Copy(d, 1, p, 0, 8);
            byte t = p[1]; p[1] = p[2]; p[2] = t;
            int n = Array.IndexOf(p, (byte)0xFF);
            return Encoding.ASCII.GetString(p, 0, n < 0 ? 8 : n);
        }

        /// <summary>The reply frame to a request frame, or null when its CRCs do not fit.</summary>
        public byte[] Answer(byte[] f)
        {
            if (!CrcFits(f, 2, 25, 27) || !CrcFits(f, 31, 25, 56) || !CrcFits(f, 0, 60, 60)) return null;
            byte command = f[1];
            var d = new byte[25];
            Array.Copy(f, 2, d, 0, 25);
            var r = new byte[25];
            r[0] = d[0];
            bool allowed = command == 0x61 || (mAccess && (command == 0x62 || command == 0x6C || mSignedIn));
            if (!allowed) return Error(r, SequenceError);
            switch (command)
            {
                case 0x61: mAccess = true; mSignedIn = false; break;
                case 0x62:
                    mSignedIn = DecodePassword(d) == Password;
                    r[1] = r[2] = (byte)(mSignedIn ? 0x00 : 0xFF);
                    break;
                case 0x63:
                    Encoding.ASCII.GetBytes("p1-FS").CopyTo(r, 1);
                    r[6] = 0x02; r[7] = 0x01;   // safety MCU revision 01.02 (its major is the parameter version)
                    r[8] = 0x00; r[9] = 0x03;   // second MCU revision 03.00
                    break;
                case 0x65:
                    byte[] block;
                    if (!Blocks.TryGetValue(d[0] >> 4, out block)) return Error(r, SequenceError);
                    Array.Copy(block, 0, r, 1, 24);
                    break;
                case 0x66: mWritten.Clear(); break;
                case 0x67:
                    if (!Blocks.ContainsKey(d[0] >> 4)) { r[1] = r[2] = 0xFF; break; }
                    var written = new byte[24];
                    Array.Copy(d, 1, written, 0, 24);
                    mWritten[d[0] >> 4] = written;
                    break;
                case 0x69:
                case 0x6B:
                    if (mFlashBusy = !mFlashBusy) return Error(r, Busy);
                    if (command == 0x6B) Password = mNewPassword ?? Password;
                    else foreach (KeyValuePair<int, byte[]> pair in mWritten) Blocks[pair.Key] = pair.Value;
                    mWritten.Clear();
                    break;
                case 0x6A: mNewPassword = DecodePassword(d); break;
                case 0x6C: mAccess = mSignedIn = false; break;
            }
            return Frame(command, r);
        }

        private static byte[] Error(byte[] r, byte code)
        {
            r[1] = code;
            return Frame(Uncomplete, r);
        }
    }
}
