// Stands in for the drive's USB port, the device end of the USB driver library's stand-in (stubs/native/husbd.c):
// a pseudo-terminal /tmp/draviria-USBn that carries each bulk transfer as two length bytes (low first) and the bytes.
// A transfer of 64 bytes that starts with 03h is a frame of the safety option (SafetyOption); any other is a Modbus
// frame as part 005's DeviceConnection makes it for USB ([USB header] unit, PDU, CRC), which this link hands to the
// drive through the drive's own Modbus TCP port and answers with the same header. Own code.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net.Sockets;

namespace DriveSim
{
    public sealed class UsbLink : PtyLink
    {
        private readonly List<string> mTcp;
        private readonly SafetyOption mSafety = new SafetyOption();
        private TcpClient mClient;
        private ushort mTransaction;

        /// <summary>tcp: the drive's Modbus TCP addresses (filled in by the time a frame comes).</summary>
        public UsbLink(string path, List<string> tcp) : base(path, null, new Faults()) { mTcp = tcp; }

        private byte[] ReadTransfer()
        {
            int low = ReadByte(1000), high = low < 0 ? -1 : ReadByte(1000);
            if (high < 0) return null;
            var data = new byte[low | (high << 8)];
            for (int i = 0; i < data.Length; i++)
            {
                int b = ReadByte(1000);
                if (b < 0) return null;
                data[i] = (byte)b;
            }
            return data;
        }

        private void WriteTransfer(byte[] data)
        {
            var frame = new byte[data.Length + 2];
            frame[0] = (byte)data.Length;
            frame[1] = (byte)(data.Length >> 8);
            Array.Copy(data, 0, frame, 2, data.Length);
            Write(frame);
        }

        protected override void Run()
        {
            while (true)
            {
                byte[] data = ReadTransfer();
                if (data == null) continue;
                byte[] reply = data.Length == SafetyOption.FrameSize && data[0] == 0x03 ? mSafety.Answer(data) : Modbus(data);
                if (reply != null) WriteTransfer(reply);
            }
        }

        /// <summary>The reply to a Modbus frame, or null when no header length makes its CRC fit.</summary>
        private byte[] Modbus(byte[] f)
        {
            for (int h = 0; h + 4 <= f.Length; h++)
            {
                var unitPdu = new byte[f.Length - h - 2];
                Array.Copy(f, h, unitPdu, 0, unitPdu.Length);
                if (RtuLink.Crc(unitPdu, unitPdu.Length) != (f[f.Length - 2] | (f[f.Length - 1] << 8))) continue;
                var pdu = new byte[unitPdu.Length - 1];
                Array.Copy(unitPdu, 1, pdu, 0, pdu.Length);
                byte[] answer = Forward(f[h], pdu);
                if (answer == null) return null;
                var reply = new byte[h + 1 + answer.Length + 2];
                Array.Copy(f, reply, h + 1);
                Array.Copy(answer, 0, reply, h + 1, answer.Length);
                var unitAnswer = new byte[1 + answer.Length];
                Array.Copy(reply, h, unitAnswer, 0, unitAnswer.Length);
                ushort crc = RtuLink.Crc(unitAnswer, unitAnswer.Length);
                reply[reply.Length - 2] = (byte)crc;
                reply[reply.Length - 1] = (byte)(crc >> 8);
                return reply;
            }
            return null;
        }

        /// <summary>One request PDU through the drive's Modbus TCP port; its reply PDU.</summary>
        private byte[] Forward(byte unit, byte[] pdu)
        {
            try
            {
                if (mClient == null)
                {
                    string endPoint = mTcp[0];
                    int colon = endPoint.LastIndexOf(':');
                    mClient = new TcpClient(endPoint.Substring(0, colon), int.Parse(endPoint.Substring(colon + 1), CultureInfo.InvariantCulture));
                }
                NetworkStream stream = mClient.GetStream();
                mTransaction++;
                var request = new byte[7 + pdu.Length];
                request[0] = (byte)(mTransaction >> 8);
                request[1] = (byte)mTransaction;
                request[4] = (byte)((pdu.Length + 1) >> 8);
                request[5] = (byte)(pdu.Length + 1);
                request[6] = unit;
                Array.Copy(pdu, 0, request, 7, pdu.Length);
                stream.Write(request, 0, request.Length);
                var header = new byte[7];
                Read(stream, header);
                var answer = new byte[((header[4] << 8) | header[5]) - 1];
                Read(stream, answer);
                return answer;
            }
            catch (Exception ex) when (ex is IOException || ex is SocketException || ex is ArgumentOutOfRangeException)
            {
                if (mClient != null) mClient.Close();
                mClient = null;
                return null;
            }
        }

        private static void Read(Stream stream, byte[] buffer)
        {
            for (int got = 0, n; got < buffer.Length; got += n)
                if ((n = stream.Read(buffer, got, buffer.Length - got)) <= 0) throw new IOException("closed");
        }
    }
}
