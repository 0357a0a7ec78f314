// DriveSim: stands in for the drive (inverter) that this machine lacks, for the communication DTMs (parts 004, 005,
// 014). Own code. Usage:
//   DriveSim.exe [--model WJ200] [--data DIR] [--tcp 127.0.0.1:5020]... [--rtu COM2] [--unit 1] [--operator COM1] [--usb USB1]
// --tcp listens for Modbus TCP (any number of addresses; the project's bus settings point there). --rtu and
// --operator make a pseudo-terminal with socat whose other end is /tmp/draviria-COMn (or the path given): Modbus RTU
// for unit --unit, and the operator link; --usb is the USB link of libhusbd.so (UsbLink). The registers are those of Data/<model>.isf beside this program (--data
// names another folder). "ready" is printed once every port is up. Lines on the standard input steer it:
//   set REG VALUE   a register (hex number as in the .isf) changed at the drive itself
//   get REG         prints the register's value and its EEPROM value
//   silent N        the next N requests get no answer
//   badcheck N      the next N answers carry a wrong CRC (RTU) or BCC (operator link)
//   run N           the drive is run at its own panel: 1 forward, 2 reverse, 0 stop
//   trip CODE       the drive trips with that factor (d081) and stops until a reset
//   quit            ends it (so does a kill; its socat ends with it)
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;

namespace DriveSim
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string dataDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data");
            string model = null, rtu = null, op = null;
            byte unit = 1;
            var tcp = new List<string>();
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i])
                {
                    case "--model": model = args[i + 1]; break;
                    case "--data": dataDir = args[i + 1]; break;
                    case "--tcp": tcp.Add(args[i + 1]); break;
                    case "--rtu": rtu = PortPath(args[i + 1]); break;
                    case "--unit": unit = byte.Parse(args[i + 1], CultureInfo.InvariantCulture); break;
                    case "--operator": op = PortPath(args[i + 1]); break;
                    case "--usb": new UsbLink(PortPath(args[i + 1]), tcp).Start(); break;
                    default: Console.Error.WriteLine("DriveSim: unknown option " + args[i]); return 2;
                }
            }
            string isf = model != null ? Path.Combine(dataDir, model + ".isf")
                : Directory.GetFiles(dataDir, "*.isf").Where(f => !Path.GetFileName(f).Contains("_")).OrderBy(f => f).First();
            var drive = new Drive(isf);
            var faults = new Faults();
            foreach (string endPoint in tcp)
            {
                int colon = endPoint.LastIndexOf(':');
                new TcpLink(new IPEndPoint(IPAddress.Parse(endPoint.Substring(0, colon)), int.Parse(endPoint.Substring(colon + 1), CultureInfo.InvariantCulture)), drive, faults);
            }
            var ptys = new List<PtyLink>();
            if (rtu != null) ptys.Add(new RtuLink(rtu, unit, drive, faults));
            if (op != null) ptys.Add(new OperatorLink(op, drive, faults));
            foreach (PtyLink link in ptys) link.Start();
            Console.WriteLine("ready " + drive.Model);
            Console.Out.Flush();

            string line;
            while ((line = Console.ReadLine()) != null)
            {
                string[] word = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (word.Length == 0) continue;
                if (word[0] == "quit") break;
                ushort value, stored;
                switch (word[0])
                {
                    case "set": drive.SetRegister(Convert.ToInt32(word[1], 16), ushort.Parse(word[2], CultureInfo.InvariantCulture)); break;
                    case "get":
                        drive.TryGetRegister(Convert.ToInt32(word[1], 16), out value);
                        drive.TryGetEeprom(Convert.ToInt32(word[1], 16), out stored);
                        Console.WriteLine(value + " " + stored);
                        break;
                    case "silent": faults.Silence(int.Parse(word[1], CultureInfo.InvariantCulture)); break;
                    case "badcheck": faults.BreakCheck(int.Parse(word[1], CultureInfo.InvariantCulture)); break;
                    case "run": drive.Run(int.Parse(word[1], CultureInfo.InvariantCulture)); break;
                    case "trip": drive.Trip(ushort.Parse(word[1], CultureInfo.InvariantCulture)); break;
                }
                Console.WriteLine("ok");
                Console.Out.Flush();
            }
            // Without a control input (started in the background) it runs until it is killed.
            if (line != null)
            {
                foreach (PtyLink link in ptys) link.Close();
                return 0;
            }
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>"COMn" names the link /tmp/draviria-COMn that the DTMs' serial ports open; a path stays as it is.</summary>
        private static string PortPath(string port)
        {
            return port.Contains("/") ? port : "/tmp/draviria-" + port.ToUpperInvariant();
        }
    }
}
