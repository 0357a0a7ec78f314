// Stands in for the drive (inverter) itself: its holding registers and coils as the device definition (.isf) of its
// model lays them out, EEPROM, run state, auto-tuning, drive program and trace data. Own code, written from the request
// frames the communication DTMs (parts 004, 005, 014) send. Registers are kept by the 1-based number the .isf and the
// DTMs' XML frames use; a Modbus PDU carries that number less one.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace DriveSim
{
    public sealed class Drive
    {
        /// <summary>The register that stores all registers into EEPROM when 1 is written to it (014's Eeprom command).</summary>
        public const int EepromStoreRegister = 2304;
        /// <summary>Coils: 1 run, 2 reverse, 4 trip reset, which stops the drive (014's DrivingRun and Reset commands).</summary>
        public const int RunCoil = 1, ReverseCoil = 2, ResetCoil = 4;

        private readonly object mLock = new object();
        private readonly Dictionary<int, ushort> mRegisters = new Dictionary<int, ushort>();
        private Dictionary<int, ushort> mEeprom;
        private readonly bool[] mCoils = new bool[65537];
        private readonly List<byte> mProgram = new List<byte>();
        private byte[] mProgramEeprom = new byte[0];
        private int mUploadFrame;
        private byte[] mPassword = new byte[0];
        /// <summary>The trace: when its last sample was taken and how many bytes it has given since its start.</summary>
        private DateTime mTraceTaken;
        private int mTraceGiven;
        /// <summary>The samples of a single trace taken while nothing read it, kept in the drive's memory until they are read.</summary>
        private readonly List<byte> mTraceMemory = new List<byte>();
        /// <summary>The drive's trace memory in bytes (Size_TraceBuff of Data/Trace/&lt;model&gt;_TraceConfig.ini).</summary>
        private const int TraceMemory = 4096;
        /// <summary>Sampling cycles in ms by the value of the cycle register Ud-04.</summary>
        private static readonly int[] TraceCycles = { 1, 1, 2, 5, 10, 50, 100 };
        /// <summary>Register sizes in bytes, by register.</summary>
        private readonly Dictionary<int, int> mSizes = new Dictionary<int, int>();
        private System.Threading.Timer mTuning;
        /// <summary>Register of each parameter identifier of the .isf (d001, d003, F001, d081 ...).</summary>
        private readonly Dictionary<string, int> mIds = new Dictionary<string, int>();

        public string Model { get; private set; }

        /// <summary>Loads the registers of a model from its device definition: each parameter at its default value.</summary>
        public Drive(string isfPath)
        {
            Model = Path.GetFileNameWithoutExtension(isfPath);
            bool littleEndian = false;
            Dictionary<string, string> section = null;
            foreach (string raw in File.ReadAllLines(isfPath, Encoding.Unicode))
            {
                string line = raw.Trim();
                if (line.StartsWith("[", StringComparison.Ordinal))
                {
                    AddParameter(section, littleEndian);
                    section = line == "[parameter]" ? new Dictionary<string, string>() : null;
                    continue;
                }
                int eq = line.IndexOf('=');
                if (eq < 0 || line.StartsWith("!", StringComparison.Ordinal)) continue;
                string key = line.Substring(0, eq).Trim(), value = line.Substring(eq + 1).Trim();
                if (section != null) { if (!section.ContainsKey(key)) section[key] = value; }
                else if (key == "EndianFlag") littleEndian = value.Equals("True", StringComparison.OrdinalIgnoreCase);
            }
            AddParameter(section, littleEndian);
            mEeprom = new Dictionary<int, ushort>(mRegisters);
        }

        private void AddParameter(Dictionary<string, string> p, bool littleEndian)
        {
            string address, text;
            if (p == null) return;
            if (!p.TryGetValue("RegisterNo", out address) && !p.TryGetValue("Address", out address)) return;
            int reg = Convert.ToInt32(address.TrimStart('$'), 16);
            if (p.TryGetValue("Identifier", out text)) mIds[text] = reg;
            int size = p.TryGetValue("Size", out text) ? int.Parse(text, CultureInfo.InvariantCulture) : 2;
            mSizes[reg] = size;
            int decimals = p.TryGetValue("DecimalPlaces", out text) ? int.Parse(text, CultureInfo.InvariantCulture) : 0;
            double value = p.TryGetValue("DefaultValue", out text) ? double.Parse(text, CultureInfo.InvariantCulture) : 0;
            long raw = (long)Math.Round(value * Math.Pow(10, decimals));
            int words = Math.Max(1, size / 2);
            for (int i = 0; i < words; i++)
            {
                int shift = 16 * (littleEndian ? i : words - 1 - i);
                if (!mRegisters.ContainsKey(reg + i)) mRegisters[reg + i] = (ushort)(raw >> shift);
            }
        }

        /// <summary>Sets a register as the drive itself would (a value changed at the drive's own panel).</summary>
        public void SetRegister(int register, ushort value)
        {
            lock (mLock) { mRegisters[register] = value; UpdateRunStatus(); }
        }

        /// <summary>A trip with its factor code (shown by d081): the drive stops until a reset.</summary>
        public void Trip(ushort code)
        {
            lock (mLock)
            {
                int d081;
                if (mIds.TryGetValue("d081", out d081)) mRegisters[d081] = code;
                mCoils[RunCoil] = false;
                UpdateRunStatus();
            }
        }

        /// <summary>Runs (1 forward, 2 reverse) or stops (0) the drive as its own panel does.</summary>
        public void Run(int direction)
        {
            lock (mLock)
            {
                mCoils[RunCoil] = direction != 0;
                mCoils[ReverseCoil] = direction == 2;
                UpdateRunStatus();
            }
        }

        /// <summary>The monitors follow the run coils: d003 (0 stop, 1 forward, 2 reverse), d001 the set frequency F001 while running.</summary>
        private void UpdateRunStatus()
        {
            int d003, d001, f001;
            bool run = mCoils[RunCoil];
            if (mIds.TryGetValue("d003", out d003)) mRegisters[d003] = (ushort)(run ? (mCoils[ReverseCoil] ? 2 : 1) : 0);
            if (mIds.TryGetValue("d001", out d001) && mIds.TryGetValue("F001", out f001))
                for (int i = 0; i < 2; i++) mRegisters[d001 + i] = run && mRegisters.ContainsKey(f001 + i) ? mRegisters[f001 + i] : (ushort)0;
        }

        public bool TryGetRegister(int register, out ushort value)
        {
            lock (mLock) return mRegisters.TryGetValue(register, out value);
        }

        /// <summary>Answers one Modbus request PDU (function code first) with the reply PDU.</summary>
        public byte[] Answer(byte[] pdu)
        {
            lock (mLock)
            {
                try { return AnswerLocked(pdu); }
                catch (IndexOutOfRangeException) { return Exception(pdu[0], 3); }
            }
        }

        private static byte[] Exception(byte function, byte code) { return new byte[] { (byte)(function | 0x80), code }; }

        private static int Word(byte[] b, int i) { return (b[i] << 8) | b[i + 1]; }

        private byte[] AnswerLocked(byte[] q)
        {
            var r = new List<byte> { q[0] };
            TakeUnreadTrace();
            switch (q[0])
            {
                case 0x01: // read coils
                {
                    int start = Word(q, 1) + 1, count = Word(q, 3);
                    if (count < 1 || start + count > mCoils.Length) return Exception(q[0], 2);
                    var bits = new byte[(count + 7) / 8];
                    for (int i = 0; i < count; i++) if (mCoils[start + i]) bits[i / 8] |= (byte)(1 << (i % 8));
                    r.Add((byte)bits.Length); r.AddRange(bits);
                    return r.ToArray();
                }
                case 0x03: // read holding registers: only registers the model has
                {
                    int start = Word(q, 1) + 1, count = Word(q, 3);
                    if (count < 1 || count > 125) return Exception(q[0], 3);
                    r.Add((byte)(count * 2));
                    for (int i = 0; i < count; i++)
                    {
                        ushort v;
                        if (!mRegisters.TryGetValue(start + i, out v)) return Exception(q[0], 2);
                        r.Add((byte)(v >> 8)); r.Add((byte)v);
                    }
                    return r.ToArray();
                }
                case 0x05: // write single coil
                    WriteCoil(Word(q, 1) + 1, Word(q, 3) == 0xFF00);
                    return q;
                case 0x06: // write single register
                {
                    int reg = Word(q, 1) + 1;
                    if (!WriteRegister(reg, (ushort)Word(q, 3))) return Exception(q[0], 2);
                    return q;
                }
                case 0x08: // diagnostics: the query comes back
                    return q;
                case 0x0F: // write multiple coils
                {
                    int start = Word(q, 1) + 1, count = Word(q, 3);
                    for (int i = 0; i < count; i++) WriteCoil(start + i, (q[6 + i / 8] & (1 << (i % 8))) != 0);
                    return new byte[] { q[0], q[1], q[2], q[3], q[4] };
                }
                case 0x10: // write multiple registers
                {
                    int start = Word(q, 1) + 1, count = Word(q, 3);
                    for (int i = 0; i < count; i++)
                        if (!mRegisters.ContainsKey(start + i)) return Exception(q[0], 2);
                    for (int i = 0; i < count; i++) WriteRegister(start + i, (ushort)Word(q, 6 + 2 * i));
                    return new byte[] { q[0], q[1], q[2], q[3], q[4] };
                }
                case 0x2B: // read device identification (basic: vendor, product code, revision)
                {
                    string[] objects = { "Draviria", Model, "1.0" };
                    r.AddRange(new byte[] { 0x0E, q[2], 0x01, 0x00, 0x00, (byte)objects.Length });
                    for (int i = 0; i < objects.Length; i++)
                    {
                        byte[] text = Encoding.ASCII.GetBytes(objects[i]);
                        r.Add((byte)i); r.Add((byte)text.Length); r.AddRange(text);
                    }
                    return r.ToArray();
                }
                case 0x64: // drive program download ready: a new program follows
                    mProgram.Clear();
                    r.Add(0);
                    return r.ToArray();
                case 0x41: // one frame of drive program
                    for (int i = 1; i < q.Length; i++) mProgram.Add(q[i]);
                    r.Add(0);
                    return r.ToArray();
                case 0x42: // upload ready: the number of 8-byte frames, low byte first
                {
                    mUploadFrame = 0;
                    int frames = (mProgram.Count + 7) / 8;
                    r.Add(0); r.AddRange(BitConverter.GetBytes(frames));
                    return r.ToArray();
                }
                case 0x43: // the next 8 bytes of program
                    r.Add(0);
                    for (int i = 0; i < 8; i++)
                    {
                        int at = mUploadFrame * 8 + i;
                        r.Add(at < mProgram.Count ? mProgram[at] : (byte)0);
                    }
                    mUploadFrame++;
                    return r.ToArray();
                case 0x46: // program EEPROM: 0 load, 1 save, 2 clear
                    switch (Word(q, 1))
                    {
                        case 0: mProgram.Clear(); mProgram.AddRange(mProgramEeprom); break;
                        case 1: mProgramEeprom = mProgram.ToArray(); break;
                        default: mProgramEeprom = new byte[0]; break;
                    }
                    r.Add(0);
                    return r.ToArray();
                case 0x67: // program password: 0 query, 1 set, 2 release; the state (1 = set) comes back
                {
                    var password = new byte[q[2]];
                    Array.Copy(q, 3, password, 0, password.Length);
                    if (q[1] == 1) mPassword = password;
                    else if (q[1] == 2)
                    {
                        if (!Equal(password, mPassword)) return Exception(q[0], 4);
                        mPassword = new byte[0];
                    }
                    r.Add(0); r.Add((byte)(mPassword.Length > 0 ? 1 : 0)); r.Add(0);
                    return r.ToArray();
                }
                case 0x69: // trace data: length, reserve, flags (bit 0: the trace memory is full), then the samples taken since the last read
                {
                    bool full;
                    List<byte> data = TraceSamples(out full);
                    r.Add((byte)(data.Count + 2)); r.Add(0); r.Add((byte)(full ? 1 : 0)); r.AddRange(data);
                    return r.ToArray();
                }
                case 0x6A: // delete trace data read
                    r.Add(0);
                    return r.ToArray();
                default:
                    return Exception(q[0], 1);
            }
        }

        /// <summary>
        /// The samples due since the last read while the trace runs (bit 0 of Ud-02 set), one every cycle of Ud-04, at
        /// most 240 bytes. The trace memory is full after TraceMemory bytes: a single trace (Ud-03 0) then stops (Ud-02
        /// goes to 0), the others go on. What the memory holds (a stopped trace's, or one taken before the first read) is
        /// given first; a stopped trace's read is full when its memory is empty after it.
        /// </summary>
        private List<byte> TraceSamples(out bool full)
        {
            var data = new List<byte>();
            TimeSpan every;
            List<byte> sample = TraceSample(out every);
            full = false;
            if (sample.Count == 0) return data;
            bool running = (mRegisters[mIds["Ud-02"]] & 1) != 0;
            if (!running || mTraceMemory.Count > 0)
            {
                int count = Math.Min(mTraceMemory.Count, 240 - 240 % sample.Count);
                data.AddRange(mTraceMemory.GetRange(0, count));
                mTraceMemory.RemoveRange(0, count);
                mTraceGiven += count;
                full = !running && mTraceMemory.Count == 0;
                return data;
            }
            if (DateTime.Now - mTraceTaken > TimeSpan.FromSeconds(1)) mTraceTaken = DateTime.Now - every;
            int memory = TraceMemory - TraceMemory % sample.Count;
            while (mTraceTaken + every <= DateTime.Now && data.Count + sample.Count <= 240 && !full)
            {
                data.AddRange(sample);
                mTraceTaken += every;
                mTraceGiven += sample.Count;
                full = mTraceGiven >= memory;
            }
            if (full)
            {
                mTraceGiven = 0;
                if (mRegisters[mIds["Ud-03"]] == 0) mRegisters[mIds["Ud-02"]] = 0;
            }
            return data;
        }

        /// <summary>
        /// One sample of the trace (none while Ud-01 is 0) and its cycle: for each channel n, the register its source Ud-1n
        /// names, in its size, high byte first.
        /// </summary>
        private List<byte> TraceSample(out TimeSpan every)
        {
            var sample = new List<byte>();
            int enable, start, mode, cycle, source;
            every = TimeSpan.Zero;
            if (!mIds.TryGetValue("Ud-01", out enable) || !mIds.TryGetValue("Ud-02", out start) || !mIds.TryGetValue("Ud-03", out mode)
                || !mIds.TryGetValue("Ud-04", out cycle) || mRegisters[enable] == 0) return sample;
            for (int ch = 0; mIds.TryGetValue("Ud-1" + ch, out source); ch++)
            {
                int reg = mRegisters[source], size;
                if (!mSizes.TryGetValue(reg, out size)) size = 2;
                for (int i = 0; i < Math.Max(1, size / 2); i++)
                {
                    ushort v;
                    mRegisters.TryGetValue(reg + i, out v);
                    sample.Add((byte)(v >> 8)); sample.Add((byte)v);
                }
            }
            every = TimeSpan.FromMilliseconds(TraceCycles[Math.Min(mRegisters[cycle], (ushort)(TraceCycles.Length - 1))]);
            return sample;
        }

        /// <summary>
        /// A single trace that nothing has read yet (014's second Start only polls Ud-02) takes its samples into its memory
        /// at each request: one for every cycle of Ud-04 since the last, with the values of now. It ends, Ud-02 going to 0,
        /// when TraceMemory is full; the memory keeps them until they are read (014's Read data) or a trace starts.
        /// </summary>
        private void TakeUnreadTrace()
        {
            TimeSpan every;
            List<byte> sample = TraceSample(out every);
            if (sample.Count == 0 || (mRegisters[mIds["Ud-02"]] & 1) == 0 || mTraceGiven > 0 || mRegisters[mIds["Ud-03"]] != 0) return;
            int memory = TraceMemory - TraceMemory % sample.Count;
            for (; mTraceTaken + every <= DateTime.Now && mTraceMemory.Count < memory; mTraceTaken += every) mTraceMemory.AddRange(sample);
            if (mTraceMemory.Count >= memory) mRegisters[mIds["Ud-02"]] = 0;
        }

        private static bool Equal(byte[] a, byte[] b)
        {
            if (a.Length != b.Length) return false;
            for (int i = 0; i < a.Length; i++) if (a[i] != b[i]) return false;
            return true;
        }

        private void WriteCoil(int coil, bool on)
        {
            int d081;
            if (coil == ResetCoil)
            {
                if (on) { mCoils[RunCoil] = false; if (mIds.TryGetValue("d081", out d081)) mRegisters[d081] = 0; }
            }
            else mCoils[coil] = on;
            if (coil == RunCoil && on) StartTuning();
            UpdateRunStatus();
        }

        /// <summary>
        /// A run while H001 (auto-tuning, 1 stationary, 2 rotating) is set measures the motor: J002 reads 1 meanwhile;
        /// three seconds later the measured constants H030-H034 take the values of the standard ones H020-H024, H001
        /// and J002 go back to 0 and the drive stops (014's auto-tuning wizard waits for H001 to read 0).
        /// </summary>
        private void StartTuning()
        {
            int h001, j002;
            if (!mIds.TryGetValue("H001", out h001) || mRegisters[h001] == 0 || !mIds.TryGetValue("J002", out j002)) return;
            mRegisters[j002] = 1;
            mTuning = new System.Threading.Timer(state =>
            {
                lock (mLock)
                {
                    int standard, measured;
                    for (int i = 0; i < 5; i++)
                        if (mIds.TryGetValue("H02" + i, out standard) && mIds.TryGetValue("H03" + i, out measured)) mRegisters[measured] = mRegisters[standard];
                    mRegisters[h001] = 0;
                    mRegisters[j002] = 0;
                    mCoils[RunCoil] = false;
                    UpdateRunStatus();
                }
            }, null, 3000, System.Threading.Timeout.Infinite);
        }

        private bool WriteRegister(int reg, ushort value)
        {
            if (reg == EepromStoreRegister)
            {
                if (value == 1) mEeprom = new Dictionary<int, ushort>(mRegisters);
                return true;
            }
            if (!mRegisters.ContainsKey(reg)) return false;
            int start;
            if (mIds.TryGetValue("Ud-02", out start) && reg == start) { mTraceGiven = 0; mTraceTaken = DateTime.Now; mTraceMemory.Clear(); }
            mRegisters[reg] = value;
            UpdateRunStatus();
            return true;
        }

        /// <summary>The value a register will have after a power cycle (its EEPROM copy).</summary>
        public bool TryGetEeprom(int register, out ushort value)
        {
            lock (mLock) return mEeprom.TryGetValue(register, out value);
        }
    }
}
