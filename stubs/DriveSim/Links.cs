// Stands in for the drive's communication ports: Modbus TCP on a loopback address, and Modbus RTU and the operator
// link over a pseudo-terminal that socat makes (its other end is the "COMn" the DTMs open). Own code, written from the
// frames of parts 004 (Connection.vb) and 005 (DeviceConnection, ChannelTcpImpl).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace DriveSim
{
    /// <summary>Faults the test asks for on the control input: the next replies dropped or sent with a broken check.</summary>
    public sealed class Faults
    {
        private int mSilent, mBadCheck;
        public void Silence(int count) { Interlocked.Exchange(ref mSilent, count); }
        public void BreakCheck(int count) { Interlocked.Exchange(ref mBadCheck, count); }
        /// <summary>True when this reply is to be dropped.</summary>
        public bool TakeSilent() { return Take(ref mSilent); }
        /// <summary>True when this reply is to carry a wrong CRC or BCC.</summary>
        public bool TakeBadCheck() { return Take(ref mBadCheck); }
        private static bool Take(ref int counter)
        {
            int n;
            do { n = counter; if (n <= 0) return false; } while (Interlocked.CompareExchange(ref counter, n - 1, n) != n);
            return true;
        }
    }

    /// <summary>Modbus TCP: MBAP header (transaction, protocol, length, unit) and the PDU; every unit id is answered.</summary>
    public sealed class TcpLink
    {
        private readonly TcpListener mListener;
        private readonly Drive mDrive;
        private readonly Faults mFaults;

        public TcpLink(IPEndPoint endPoint, Drive drive, Faults faults)
        {
            mDrive = drive;
            mFaults = faults;
            mListener = new TcpListener(endPoint);
            mListener.Start();
            new Thread(AcceptLoop) { IsBackground = true }.Start();
        }

        private void AcceptLoop()
        {
            while (true)
            {
                TcpClient client = mListener.AcceptTcpClient();
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        private void Serve(TcpClient client)
        {
            try
            {
                using (client)
                {
                    NetworkStream stream = client.GetStream();
                    var header = new byte[7];
                    while (ReadFully(stream, header, 7))
                    {
                        int length = (header[4] << 8) | header[5];
                        if (length < 2) break;
                        var pdu = new byte[length - 1];
                        if (!ReadFully(stream, pdu, pdu.Length)) break;
                        byte[] reply = mDrive.Answer(pdu);
                        if (mFaults.TakeSilent()) continue;
                        var frame = new byte[7 + reply.Length];
                        Array.Copy(header, frame, 4);
                        frame[4] = (byte)((reply.Length + 1) >> 8);
                        frame[5] = (byte)(reply.Length + 1);
                        frame[6] = header[6];
                        Array.Copy(reply, 0, frame, 7, reply.Length);
                        stream.Write(frame, 0, frame.Length);
                    }
                }
            }
            catch (IOException) { }
            catch (SocketException) { }
        }

        private static bool ReadFully(Stream stream, byte[] buffer, int count)
        {
            for (int got = 0; got < count; )
            {
                int n = stream.Read(buffer, got, count - got);
                if (n <= 0) return false;
                got += n;
            }
            return true;
        }
    }

    /// <summary>
    /// One end of a pseudo-terminal pair: socat links the other end to the given path (e.g. /tmp/draviria-COM1) and
    /// hands this end's bytes through its standard input and output.
    /// </summary>
    public abstract class PtyLink
    {
        private readonly Process mSocat;
        private readonly Stream mIn, mOut;
        private readonly Queue<byte> mPending = new Queue<byte>();
        protected readonly Drive mDrive;
        protected readonly Faults mFaults;

        protected PtyLink(string path, Drive drive, Faults faults)
        {
            mDrive = drive;
            mFaults = faults;
            var start = new ProcessStartInfo("socat", "pty,raw,echo=0,link=" + path + " STDIO")
            {
                UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true
            };
            mSocat = Process.Start(start);
            mIn = mSocat.StandardOutput.BaseStream;
            mOut = mSocat.StandardInput.BaseStream;
            for (int i = 0; i < 100 && !File.Exists(path); i++) Thread.Sleep(20);
        }

        public void Start()
        {
            new Thread(ReadLoop) { IsBackground = true }.Start();
            new Thread(Run) { IsBackground = true }.Start();
        }

        public void Close()
        {
            try { mOut.Close(); if (!mSocat.WaitForExit(2000)) mSocat.Kill(); } catch (Exception) { }
        }

        private void ReadLoop()
        {
            var buffer = new byte[256];
            int n;
            while ((n = mIn.Read(buffer, 0, buffer.Length)) > 0)
            {
                lock (mPending)
                {
                    for (int i = 0; i < n; i++) mPending.Enqueue(buffer[i]);
                    Monitor.PulseAll(mPending);
                }
            }
        }

        /// <summary>The next byte from the port, or -1 when none came within timeout ms.</summary>
        protected int ReadByte(int timeout)
        {
            lock (mPending)
            {
                if (mPending.Count == 0) Monitor.Wait(mPending, timeout);
                return mPending.Count == 0 ? -1 : mPending.Dequeue();
            }
        }

        protected void Write(byte[] data)
        {
            mOut.Write(data, 0, data.Length);
            mOut.Flush();
        }

        protected abstract void Run();
    }

    /// <summary>Modbus RTU: unit, PDU, CRC (low byte first). A frame ends where its CRC fits; other units get no reply.</summary>
    public sealed class RtuLink : PtyLink
    {
        private readonly byte mUnit;

        public RtuLink(string path, byte unit, Drive drive, Faults faults) : base(path, drive, faults) { mUnit = unit; }

        public static ushort Crc(byte[] data, int count)
        {
            int crc = 0xFFFF;
            for (int i = 0; i < count; i++)
            {
                crc ^= data[i];
                for (int bit = 0; bit < 8; bit++) crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xA001 : crc >> 1;
            }
            return (ushort)crc;
        }

        protected override void Run()
        {
            var frame = new List<byte>();
            int next = -1;
            while (true)
            {
                // A pause of 50 ms ends whatever was received: a frame whose CRC never fitted is dropped.
                int b = next >= 0 ? next : ReadByte(frame.Count == 0 ? 1000 : 50);
                next = -1;
                if (b < 0) { frame.Clear(); continue; }
                frame.Add((byte)b);
                byte[] f = frame.ToArray();
                if (f.Length < 4 || Crc(f, f.Length - 2) != (f[f.Length - 2] | (f[f.Length - 1] << 8))) continue;
                // A frame ends with a silence: a byte that follows at once belongs to it (a part of it had a fitting CRC).
                next = ReadByte(5);
                if (next >= 0) continue;
                frame.Clear();
                if (f[0] != mUnit) continue;
                var pdu = new byte[f.Length - 3];
                Array.Copy(f, 1, pdu, 0, pdu.Length);
                byte[] reply = mDrive.Answer(pdu);
                if (mFaults.TakeSilent()) continue;
                var answer = new byte[reply.Length + 3];
                answer[0] = mUnit;
                Array.Copy(reply, 0, answer, 1, reply.Length);
                ushort crc = Crc(answer, answer.Length - 2);
                if (mFaults.TakeBadCheck()) crc ^= 0x5A5A;
                answer[answer.Length - 2] = (byte)crc;
                answer[answer.Length - 1] = (byte)(crc >> 8);
                Write(answer);
            }
        }
    }

    /// <summary>
    /// The operator link (part 004's Connection): the host sends a header (SOH, command, text length low/high, BCC of
    /// bytes 1 to 3), the drive answers ACK (NAK for a broken header), the host sends the text (STX, payload, XOR of
    /// the payload); the drive sends its header (ACK, status 0, length, BCC), waits for the host's ACK and sends its
    /// text. Commands: READ (22h) payload register numbers, low byte first, answers their values (a payload of odd
    /// length is a byte count and the first register number, answered with that many bytes from there: 004's scan);
    /// COPY (21h) payload
    /// pairs of register number and value writes them; EEPROM request (46h) stores all registers; any other
    /// command is answered with an empty text.
    /// </summary>
    public sealed class OperatorLink : PtyLink
    {
        private const byte SOH = 0x01, STX = 0x02, ACK = 0x06, NAK = 0x15;

        public OperatorLink(string path, Drive drive, Faults faults) : base(path, drive, faults) { }

        private byte[] ReadBytes(int count, int timeout)
        {
            var data = new byte[count];
            for (int i = 0; i < count; i++)
            {
                int b = ReadByte(timeout);
                if (b < 0) return null;
                data[i] = (byte)b;
            }
            return data;
        }

        protected override void Run()
        {
            while (true)
            {
                int first = ReadByte(1000);
                if (first != SOH) continue;
                byte[] rest = ReadBytes(4, 200);
                if (rest == null) continue;
                if (mFaults.TakeSilent()) continue;
                if ((rest[0] ^ rest[1] ^ rest[2]) != rest[3]) { Write(new[] { NAK }); continue; }
                Write(new[] { ACK });
                int length = rest[1] | (rest[2] << 8);
                byte[] text = ReadBytes(length + 2, 1000);
                if (text == null) continue;
                byte bcc = 0;
                for (int i = 1; i <= length; i++) bcc ^= text[i];
                byte status = 0;
                byte[] payload = new byte[0];
                if (text[0] != STX || bcc != text[length + 1]) status = 1;
                else payload = Command(rest[0], text, length);
                byte[] header = { ACK, status, (byte)payload.Length, (byte)(payload.Length >> 8), 0 };
                header[4] = (byte)(header[1] ^ header[2] ^ header[3]);
                if (mFaults.TakeBadCheck()) header[4] ^= 0xFF;
                Write(header);
                if (ReadByte(1000) != ACK) continue;
                var answer = new byte[payload.Length + 2];
                answer[0] = STX;
                bcc = 0;
                for (int i = 0; i < payload.Length; i++) { answer[i + 1] = payload[i]; bcc ^= payload[i]; }
                answer[answer.Length - 1] = bcc;
                Write(answer);
            }
        }

        private byte[] Command(byte command, byte[] text, int length)
        {
            var reply = new List<byte>();
            switch (command)
            {
                case 0x22:
                    if (length % 2 == 1)
                    {
                        // A read by byte count (004's scan): the count, then the first register number, low byte first.
                        for (int n = 0; n < text[1] / 2; n++)
                        {
                            ushort v;
                            mDrive.TryGetRegister((text[2] | (text[3] << 8)) + n, out v);
                            reply.Add((byte)v); reply.Add((byte)(v >> 8));
                        }
                        break;
                    }
                    for (int i = 1; i + 1 <= length; i += 2)
                    {
                        ushort v;
                        mDrive.TryGetRegister(text[i] | (text[i + 1] << 8), out v);
                        reply.Add((byte)v); reply.Add((byte)(v >> 8));
                    }
                    break;
                case 0x21:
                    for (int i = 1; i + 3 <= length; i += 4)
                        mDrive.SetRegister(text[i] | (text[i + 1] << 8), (ushort)(text[i + 2] | (text[i + 3] << 8)));
                    break;
                case 0x46:
                    mDrive.Answer(new byte[] { 0x06, (Drive.EepromStoreRegister - 1) >> 8, (Drive.EepromStoreRegister - 1) & 0xFF, 0, 1 });
                    break;
            }
            return reply.ToArray();
        }
    }
}
