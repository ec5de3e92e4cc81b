using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Trigger_Configuration_File
{
    /// <summary>
    /// A trigger configuration file: five board programs, two program segments and the recorder
    /// block, 8190 bytes, then a 2-byte CRC over them (PolyEdit's TcfWriteModule).
    /// </summary>
    internal class TCF_File
    {
        private const int crc_length = 8190;

        public tcf_structure tcf_binary;

        public List<TCF_Program> programs { get; } = new List<TCF_Program>();

        public bool is_valid { get; private set; }

        public bool is_crc_valid { get; private set; }

        public ref recorder_t recorder_info => ref tcf_binary.recorder;

        // The board count, fault times and software divisor are each program's own bytes;
        // program 0 gives them. A fault time is stored one higher, as PolyEdit reads and writes it.
        public byte boards
        {
            get { return tcf_binary.program[0].boards; }
            set { for(int n = 0; n < tcf_binary.program.Length; n++) tcf_binary.program[n].boards = value; }
        }
        public byte cminus1 => tcf_binary.program[0].cminus1;
        public byte prefault
        {
            get { return (byte)(tcf_binary.program[0].prefault - 1); }
            set { for(int n = 0; n < boards; n++) tcf_binary.program[n].prefault = (byte)(value + 1); }
        }
        public byte postfault
        {
            get { return (byte)(tcf_binary.program[0].postfault - 1); }
            set { for(int n = 0; n < boards; n++) tcf_binary.program[n].postfault = (byte)(value + 1); }
        }
        public byte minfault
        {
            get { return (byte)(tcf_binary.program[0].minfault - 1); }
            set { for(int n = 0; n < boards; n++) tcf_binary.program[n].minfault = (byte)(value + 1); }
        }
        public byte maxfault
        {
            get { return (byte)(tcf_binary.program[0].maxfault - 1); }
            set { for(int n = 0; n < boards; n++) tcf_binary.program[n].maxfault = (byte)(value + 1); }
        }

        /// <summary>
        /// Program 0's slowdown holds the divisor bit-reversed, as PolyEdit stores it; every
        /// fault program gets the same.
        /// </summary>
        public byte software_divisor
        {
            get { return ReverseBits(tcf_binary.program[0].slowdown); }
            set
            {
                for(int n = 0; n < tcf_binary.program.Length; n++)
                    if(n == 0 || tcf_binary.program[n].prog_type == ProgType.FAULT)
                        tcf_binary.program[n].slowdown = ReverseBits(value);
            }
        }

        // The 3-byte union of programs 0 to 2: program 0 holds the hardware divisor (jumper) in
        // its second byte, programs 1 and 2 the bus clock and DSP speed as a 16-bit low word and
        // a high byte.
        public byte hardware_divisor
        {
            get { return tcf_binary.program[0].union[1]; }
            set { tcf_binary.program[0].union[1] = value; }
        }
        public uint bus_clock
        {
            get { return GetSpeed(1); }
            set { SetSpeed(1, value); }
        }
        public uint dsp_speed
        {
            get { return GetSpeed(2); }
            set { SetSpeed(2, value); }
        }

        /// <summary>
        /// Samples per second, as PolyEdit takes it: the sync clock's sample rate when one is
        /// set, else bus clock / hardware divisor / software divisor, rounded; 0 while a divisor
        /// is 0.
        /// </summary>
        public int scan_rate
        {
            get
            {
                if(recorder_info.scm_sample_clock_rate != 0) return recorder_info.scm_sample_clock_rate;
                if(hardware_divisor == 0 || software_divisor == 0) return 0;
                return (int)((double)bus_clock / hardware_divisor / software_divisor + 0.5);
            }
        }

        // PolyEdit's AnaTranslate: the analog word a DCM program byte's high nibble scans.
        private static readonly byte[] ana_translate = { 2, 10, 6, 14, 4, 12, 8, 16, 1, 9, 5, 13, 3, 11, 7, 15 };

        /// <summary>
        /// A new file for a number of analogs: 16 analogs take one fault board, 32 two, 48 and 64
        /// four. Each fault board's DCM program scans its words in the order SCF_File(n) collects
        /// them, A3...An-2, D17, An-1, D18, An, the counter (19), A1, A2, as PolyEdit's
        /// UndoScanOrder reads it: one byte per analog, its high nibble the analog (AnaTranslate),
        /// its low 2 bits the digital scanned before the analog of the byte before (0 = 18,
        /// 1 = 19, 2 = 17, 3 none; byte 0's before the last analog), a low nibble of 9 ending the
        /// program. Its DPM address high byte is the board's in PolyEdit's DspAddresses.
        /// </summary>
        public TCF_File(int nAnalogs)
        {
            Load(new byte[crc_length + 2]);
            byte nBoards = (byte)(nAnalogs <= 16 ? 1 : nAnalogs <= 32 ? 2 : 4);
            int per_board = nAnalogs / nBoards;
            for(int n = 0; n < nBoards; n++)
            {
                tcf_binary.program[n].prog_type = ProgType.FAULT;
                tcf_binary.program[n].dpm_address_high = new byte[] { 0x71, 0xF1, 0x79, 0xF9 }[n];
                for(int k = 0; k < per_board; k++)
                    tcf_binary.program[n].dcm_prog[k] = (byte)(Array.IndexOf(ana_translate, (byte)((k + 2) % per_board + 1)) << 4
                        | (k == per_board - 1 ? 9 : k == per_board - 2 ? 0 : k == per_board - 3 ? 2 : 3));
            }
            // Program 0's pack factor, the third byte of its union: the editor's sample clock is its
            // scan rate, and PolyEdit divides the scan rate by this byte.
            tcf_binary.program[0].union[2] = 1;
            boards = nBoards;
            is_valid = true;
            is_crc_valid = true;
        }

        /// <summary>
        /// Reads a file. A missing or short file leaves is_valid false; one with no CRC, or a CRC
        /// that differs from the bytes, leaves is_crc_valid false.
        /// </summary>
        public TCF_File(string filename)
        {
            byte[] bytes;
            try
            {
                bytes = File.ReadAllBytes(filename);
            }
            catch(Exception)
            {
                Load(new byte[crc_length + 2]);
                return;
            }
            if(bytes.Length < crc_length)
            {
                Load(new byte[crc_length + 2]);
                return;
            }
            bool has_crc = bytes.Length >= crc_length + 2;
            Array.Resize(ref bytes, crc_length + 2);
            Load(bytes);
            is_valid = true;
            is_crc_valid = has_crc && tcf_binary.crc_sum == ComputeCRC(bytes);
        }

        /// <summary>
        /// Writes the 8190 bytes and the CRC computed over them.
        /// </summary>
        public void Save(string filename)
        {
            int nb = Marshal.SizeOf<tcf_structure>();
            byte[] bytes = new byte[nb];
            IntPtr p = Marshal.AllocHGlobal(nb);
            Marshal.StructureToPtr(tcf_binary, p, false);
            Marshal.Copy(p, bytes, 0, nb);
            Marshal.FreeHGlobal(p);
            tcf_binary.crc_sum = ComputeCRC(bytes);
            bytes[crc_length] = (byte)tcf_binary.crc_sum;
            bytes[crc_length + 1] = (byte)(tcf_binary.crc_sum >> 8);
            File.WriteAllBytes(filename, bytes);
        }

        private void Load(byte[] bytes)
        {
            IntPtr p = Marshal.AllocHGlobal(bytes.Length);
            Marshal.Copy(bytes, 0, p, bytes.Length);
            tcf_binary = Marshal.PtrToStructure<tcf_structure>(p);
            Marshal.FreeHGlobal(p);
            programs.Clear();
            for(int n = 0; n < tcf_binary.program.Length; n++)
                programs.Add(new TCF_Program(tcf_binary.program, n));
        }

        /// <summary>
        /// PolyEdit's checksum: each byte shifted in most significant bit first, with 0x1021
        /// applied when a bit leaves the top of the register.
        /// </summary>
        private static ushort ComputeCRC(byte[] bytes)
        {
            ushort crc = 0;
            for(int i = 0; i < crc_length; i++)
            {
                int data = bytes[i];
                for(int bit = 0; bit < 8; bit++)
                {
                    bool carry = (crc & 0x8000) != 0;
                    crc = (ushort)((crc << 1) | ((data & 0x80) != 0 ? 1 : 0));
                    data <<= 1;
                    if(carry) crc ^= 0x1021;
                }
            }
            return crc;
        }

        private uint GetSpeed(int n)
        {
            byte[] u = tcf_binary.program[n].union;
            return (uint)(u[2] << 16 | u[1] << 8 | u[0]);
        }

        private void SetSpeed(int n, uint value)
        {
            byte[] u = tcf_binary.program[n].union;
            u[0] = (byte)value;
            u[1] = (byte)(value >> 8);
            u[2] = (byte)(value >> 16);
        }

        private static byte ReverseBits(byte value)
        {
            int result = 0;
            for(int bit = 0; bit < 8; bit++)
                if((value & (1 << bit)) != 0) result |= 1 << (7 - bit);
            return (byte)result;
        }
    }


    /// <summary>
    /// One board's program. program is the file's own record, so what is set through it is what
    /// TCF_File.Save writes.
    /// </summary>
    internal class TCF_Program
    {
        private readonly program_t[] file_programs;

        public int index { get; }

        public ref program_t program => ref file_programs[index];

        public byte prog_type
        {
            get { return program.prog_type; }
            set { program.prog_type = value; }
        }

        public bool is_fault => prog_type == ProgType.FAULT;
        public bool is_continuous => prog_type == ProgType.CONTINUOUS;
        public bool is_pmu => prog_type == ProgType.PMU;
        public bool is_empty => prog_type == ProgType.NONE;

        /// <summary>
        /// The 16-byte DCM (UART) program of the board.
        /// </summary>
        public byte[] dcm_program => program.dcm_prog;

        public TCF_Program(program_t[] programs, int program_index)
        {
            file_programs = programs;
            index = program_index;
        }
    }


    internal static class Extenders
    {
        /// <summary>
        /// A filter word as a time constant in seconds, as PolyEdit shows it: 2^15 / rate /
        /// word; 0 for a zero word or rate.
        /// </summary>
        public static double ToTC(this short value, ushort rate)
        {
            if(value == 0 || rate == 0) return 0.0;
            return 32768.0 / rate / (ushort)value;
        }
    }
}
