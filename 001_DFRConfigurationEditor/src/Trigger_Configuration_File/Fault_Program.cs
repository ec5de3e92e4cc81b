/*
 * Turns a fault program's xseg word array into an editable model of its dispatch list and data
 * blocks, and lays it out again. The constructor takes the scan start from gseg word 4, walks to
 * the end of scan entry, and follows its pointer to the list head. It then reads each dispatch
 * entry in list order and copies that entry's data block. The trigger accessors read and write
 * block words by dispatch list index, converting to and from user units with the scan rate and a
 * channel calibration. Edits stay in entries, head and freq_data until CompileXSEG rewrites the
 * xseg and gseg, whereas the fault processor properties write dseg directly.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Trigger_Configuration_File
{
    /// <summary>
    /// Decodes a fault program's xseg into its dispatch list and trigger data blocks, gives each
    /// trigger setting in user units (volts, amps, ms, s, %, Hz), and lays the xseg out again.
    /// The words mean what PolyEdit makes of them: thresholds are scaled to the channel's
    /// secondary calibration, times are counts of the scan rate.
    /// </summary>
    class Fault_Program
    {
        /// <summary>
        /// The constructor and CompileXSEG work on this program's xseg and gseg, and the dseg
        /// properties work on its dseg.
        /// </summary>
        public TCF_Program tcf_prog;

        /// <summary>
        /// Scans per second, used by every ms, s, Hz and rate of change conversion; only
        /// CountExtract and FromSlowCount check it for zero.
        /// </summary>
        private readonly double scan_rate;

        /// <summary>
        /// One entry per scanned word, in list order from the list head; the end of scan entry
        /// is the last. The ndx of the accessors is the place in this list, a channel's
        /// dispatch_list_index (PolyEdit's trigger line of the channel).
        /// </summary>
        private List<Entry> entries = new List<Entry>();

        /// <summary>
        /// The six-word entry at the list head carries the frequency trigger (action 64013 on,
        /// 64181 off) and points at the 12-word freq_data record.
        /// </summary>
        private Entry head = new Entry { action = 64181 };
        /// <summary>
        /// Words as this class uses them: 0 is the source's fault code less 3 (volts1) or less 4
        /// (volts3); 1 points into the source block; 2 is the dead band; 3 and 4 the reclose hold
        /// off; 9 the deviation level; 10 and 11 the delay. The other words are copied in and
        /// written back unchanged.
        /// </summary>
        private ushort[] freq_data = new ushort[12];
        /// <summary>
        /// The entry whose volts block the frequency trigger reads, and the word offset within that
        /// block. Both are found on load from freq_data[1], can be reset by CompileXSEG, and are
        /// written back as data_ptr plus the offset.
        /// </summary>
        private Entry freq_source;
        private int freq_offset;

        // entry the DSP starts its scan with (gseg.disp_start)
        private Entry start;

        public int index => tcf_prog.index;

        // action code -> (dispatch entry words, data block words)
        private static readonly Dictionary<int, int[]> sizes = new Dictionary<int, int[]>
        {
            { 0, new[] { 2, 0 } },      // end of scan
            { 188, new[] { 2, 0 } },    // dispatch
            { 297, new[] { 6, 8 } },    // digital
            { 181, new[] { 6, 0 } },    // off, save all
            { 347, new[] { 6, 6 } },    // amps1
            { 87, new[] { 6, 19 } },    // volts1
            { 496, new[] { 2, 0 } },    // line
            { 504, new[] { 6, 18 } },   // amps3
            { 500, new[] { 6, 31 } },   // volts3
            { 362, new[] { 6, 10 } },   // dc volts
            { 329, new[] { 6, 5 } },    // xdigital
            { 68, new[] { 6, 2 } },     // zdigital
            { 272, new[] { 2, 0 } },    // off, lose
            { 203, new[] { 6, 13 } },   // volts1x
            { 508, new[] { 6, 25 } },   // volts3x
        };

        /// <summary>
        /// One dispatch entry as it sits in the xseg, plus its own copy of its data block and, for
        /// a line entry, the entry whose block it reads.
        /// </summary>
        private class Entry
        {
            /// <summary>
            /// 1536 plus the xseg word index of the entry's data block. For the end of scan entry
            /// it is instead the address of the list's last word.
            /// </summary>
            public ushort data_ptr;
            /// <summary>
            /// 64000 plus the code used as the key of sizes.
            /// </summary>
            public ushort action;
            public ushort blockX;
            public ushort blockY;
            public ushort oplim0;
            public ushort oplim;
            /// <summary>
            /// Sized from sizes by code; empty for codes that have no block.
            /// </summary>
            public ushort[] block = new ushort[0];
            public Entry phase_c;       // LINE: the entry whose three phase block it reads
            /// <summary>
            /// Word offset of the line's phase inside phase_c's block: 5 for phase A, 3 for B and 1
            /// for C, as SetPhaseC sets it.
            /// </summary>
            public int phase_offset;
            public int code => action - 64000;
            /// <summary>
            /// Codes not in sizes take two words, so a walk over an unknown action still moves on.
            /// </summary>
            public int words => sizes.TryGetValue(code, out int[] s) ? s[0] : 2;
        }

        /// <summary>
        /// Leaves an empty model, with no entries and the head off, when the xseg is missing or
        /// shorter than 512 words, or when any pointer falls outside it; each pointer is
        /// range-checked before it is followed.
        /// </summary>
        public Fault_Program(TCF_Program tcf_program, double scan_rate)
        {
            tcf_prog = tcf_program;
            this.scan_rate = scan_rate;

            ushort[] x = tcf_prog.program.xseg;
            ushort[] g = Words(tcf_prog.program.gseg);
            if (x == null || x.Length < 512) return;

            // Walk from the scan start to the end of scan entry; its data word points at the
            // last word of the list, which holds the address of the list head.
            int first = g[4] - 1536;
            // first is the xseg word index of the scan start: an address of 1636 gives word 100.
            // It must leave room for the action word at first + 1.
            if (first < 0 || first > 510) return;
            int n = first;
            // Steps entry by entry, by the size of each action, until the action word is 64000.
            // This walk only reads; the entries themselves are built from the list head below.
            while (n < 511 && x[n + 1] != 64000)
                n += new Entry { action = x[n + 1] }.words;
            if (n >= 511) return;
            // The end of scan entry's data word is the address of the list's last word, and that
            // word holds the address of the list head.
            int restart = x[n] - 1536;
            if (restart < 0 || restart > 511) return;
            int list = x[restart] - 1536;
            // 505 leaves room for the six-word head within the 512 words.
            if (list < 0 || list > 505) return;

            head = ReadEntry(x, list, 6);
            // The head's data pointer is the address of freq_data. The 12 words are copied only
            // when they lie wholly inside the xseg; otherwise freq_data stays zero.
            int fd = head.data_ptr - 1536;
            if (fd >= 0 && fd + 12 <= 512)
                Array.Copy(x, fd, freq_data, 0, 12);

            // Entries are read from just past the head, in list order. start is set only if the
            // walk above ended its way through one of these entries.
            n = list + 6;
            while (n < 511)
            {
                Entry e = ReadEntry(x, n, 0);
                if (n == first) start = e;
                e.block = new ushort[BlockWords(e.code)];
                int b = e.data_ptr - 1536;
                // A block that would reach outside the xseg stays zeroed at its proper length, so
                // the accessors still find every word of its type.
                if (e.block.Length > 0 && b >= 0 && b + e.block.Length <= 512)
                    Array.Copy(x, b, e.block, 0, e.block.Length);
                entries.Add(e);
                n += e.words;
                // Stops after the end of scan, so that entry is last. If the walk reaches word 511
                // without one, entries has none at the end, and CompileXSEG appends it.
                if (e.action == 64000) break;
            }

            // Line entries read a phase of another entry's three phase block; the frequency
            // trigger reads a value in a volts block.
            foreach (Entry e in entries)
            {
                if (e.code == 496)
                {
                    foreach (Entry c in entries)
                    {
                        // The line entry's pointer must lie past the start of another entry's
                        // block and inside it. A pointer 5 words into a block gives phase_offset 5
                        // (phase A). When several blocks contain it, the last one in list order
                        // wins.
                        if (c.block.Length > 0 && e.data_ptr > c.data_ptr && e.data_ptr < c.data_ptr + c.block.Length)
                        {
                            e.phase_c = c;
                            e.phase_offset = e.data_ptr - c.data_ptr;
                        }
                    }
                }
                // d is the distance from this entry's block start to the word freq_data[1] points
                // at. A volts1 or volts1x block is accepted at offset 1, and a volts3 or volts3x
                // block at 1, 3, 5 or 13; the last entry that fits wins.
                int d = freq_data[1] - e.data_ptr;
                if (((e.code == 87 || e.code == 203) && d == 1)
                    || ((e.code == 500 || e.code == 508) && (d == 1 || d == 3 || d == 5 || d == 13)))
                {
                    freq_source = e;
                    freq_offset = d;
                }
            }
        }

        // words: 6 for the list head, else by the action
        private static Entry ReadEntry(ushort[] x, int n, int words)
        {
            Entry e = new Entry { data_ptr = x[n], action = x[n + 1] };
            // Reads the four extra words only for the six-word head or an action whose size is 6,
            // and only when they lie inside the 512 words.
            if ((words == 6 || e.words == 6) && n + 5 < 512)
            {
                e.blockX = x[n + 2];
                e.blockY = x[n + 3];
                e.oplim0 = x[n + 4];
                e.oplim = x[n + 5];
            }
            return e;
        }

        private static int BlockWords(int code) => sizes.TryGetValue(code, out int[] s) ? s[1] : 0;

        // entries other than the end of scan
        private int Lines => (entries.Count > 0 && entries[entries.Count - 1].action == 64000) ? entries.Count - 1 : entries.Count;

        /// <summary>
        /// The entry at a dispatch list index; the list grows with off entries before the end
        /// of scan to reach it.
        /// </summary>
        private Entry Row(int ndx)
        {
            // Inserts off, lose entries just before the end of scan, so every existing line keeps
            // its index. With 5 lines and ndx 7, three are added, at 5, 6 and 7. They have no
            // block, so block writes to them are dropped.
            while (Lines <= ndx)
                entries.Insert(Lines, new Entry { action = 64000 + 272 });
            return entries[ndx];
        }

        /// <summary>
        /// Unlike Row, this never grows the list; an index out of range gives null, which the
        /// getters turn into 0 or 272.
        /// </summary>
        private Entry Find(int ndx) => (ndx >= 0 && ndx < entries.Count) ? entries[ndx] : null;

        private ushort Word(int ndx, int word)
        {
            Entry e = Find(ndx);
            // A word past the block, or on a missing entry, reads as 0.
            return (e != null && word < e.block.Length) ? e.block[word] : (ushort)0;
        }

        private void SetWord(int ndx, int word, int value)
        {
            Entry e = Row(ndx);
            // Writes only inside the block, cut to 16 bits. A word past the block of the entry's
            // current type is dropped, though Row may already have grown the list.
            if (word < e.block.Length) e.block[word] = unchecked((ushort)value);
        }

        /// <summary>
        /// Lays out the xseg as PolyEdit's RedoDspStruct does: the data blocks from word 0, the
        /// freq_data record, the list head, the dispatch entries in list order with the end of
        /// scan last, and a last word holding the list head's address. The frequency trigger
        /// reads the volts of the entry at freq_index (-1 keeps its source).
        /// </summary>
        public void CompileXSEG(int freq_index)
        {
            // A volts1 or volts1x index becomes the frequency source at offset 1, with
            // freq_data[0] set to its fault code less 3. A volts3 or volts3x index becomes the
            // source at offset 13, less 4. Any other index keeps the earlier source.
            Entry f = Find(freq_index);
            if (f != null && (f.code == 87 || f.code == 203))
            {
                freq_source = f;
                freq_offset = 1;
                freq_data[0] = (ushort)(f.block[0] - 3);
            }
            else if (f != null && (f.code == 500 || f.code == 508))
            {
                freq_source = f;
                freq_offset = 13;
                freq_data[0] = (ushort)(f.block[0] - 4);
            }

            // Appends an end of scan entry when the last entry is not one, so the list written
            // below always ends with it.
            if (Lines == entries.Count) entries.Add(new Entry { action = 64000 });

            ushort[] x = tcf_prog.program.xseg;
            // The xseg is cleared first, so words that no entry uses any more come back as 0.
            Array.Clear(x, 0, x.Length);
            int n = 0;
            foreach (Entry e in entries)
            {
                // off entries point at the next block, as PolyEdit writes them
                if (e.code == 181 || e.code == 272) e.data_ptr = (ushort)(1536 + n);
                // An entry with no block keeps its data pointer, except the off entries set just
                // above.
                if (e.block.Length == 0) continue;
                // Blocks are placed from word 0 in list order, so each one's data_ptr is 1536 plus
                // the running total of the block words before it.
                if (n + e.block.Length > 512) throw new Exception("Fault_Program.CompileXSEG() XSEG overrun");
                e.data_ptr = (ushort)(1536 + n);
                Array.Copy(e.block, 0, x, n, e.block.Length);
                n += e.block.Length;
            }
            // As PolyEdit's RedoDspStruct: only an AMPS3, VOLTS3 or VOLTS3X block gives a line
            // entry its phase A or B; a line entry none takes is written as 0xFAF0.
            foreach (Entry e in entries)
            {
                if (e.code != 496) continue;
                Entry c = e.phase_c;
                if (c != null && (c.code == 504 || c.code == 500 || c.code == 508) && (e.phase_offset == 5 || e.phase_offset == 3) && entries.Contains(c))
                    e.data_ptr = (ushort)(c.data_ptr + e.phase_offset);
                else
                    e.action = 0xFAF0;
            }
            // The pointer is refreshed from the source's new block address; a source dropped from
            // the list, or too short for the offset, leaves freq_data[1] as it was.
            if (freq_source != null && entries.Contains(freq_source) && freq_source.block.Length > freq_offset)
                freq_data[1] = (ushort)(freq_source.data_ptr + freq_offset);

            // freq_data follows the blocks, and the head follows freq_data. For example, with 100
            // block words, freq_data is at 100-111 and the head at 112-117, and the entries start
            // at 118. If the entries take 40 words, last is 158, and word 158 gets 1536 + 112.
            int list = n + 12;
            int last = list + 6;
            foreach (Entry e in entries) last += e.words;
            if (last > 511) throw new Exception("Fault_Program.CompileXSEG() XSEG overrun");

            // The head points at freq_data, wherever the blocks left it.
            head.data_ptr = (ushort)(1536 + n);
            Array.Copy(freq_data, 0, x, n, 12);
            n = list;
            WriteEntry(x, n, head, 6);
            n += 6;

            ushort[] g = Words(tcf_prog.program.gseg);
            // When the old scan start entry is gone, the scan starts at the first entry.
            if (start == null || !entries.Contains(start)) start = entries[0];
            // Both digital result pointers start at 0x61 and change only when a digital or
            // xdigital entry of that parity is written; if there are several, the last one in list
            // order wins.
            g[6] = 0x61;
            g[8] = 0x61;
            foreach (Entry e in entries)
            {
                // Taken as the entries are written, so gseg word 4 follows the start entry to its
                // new place.
                if (e == start) g[4] = (ushort)(1536 + n);
                if (e.action == 64000) e.data_ptr = (ushort)(1536 + last);
                WriteEntry(x, n, e, e.words);
                n += e.words;
                // digital results: odd channels in gseg word 6, even ones in word 8
                if (e.code == 297 || e.code == 329)
                {
                    // The place field from the block's fault code picks the word: channel 1 has
                    // place 0, which is even, and goes to word 6, while channel 2 has place 1 and
                    // goes to word 8. data_ptr + 2 is the block's old-state word.
                    if ((((e.block[0] >> 3) & 15) & 1) == 0) g[6] = (ushort)(e.data_ptr + 2);
                    else g[8] = (ushort)(e.data_ptr + 2);
                }
            }
            // The last word holds the list head's address, closing the chain the constructor
            // follows.
            x[last] = (ushort)(1536 + list);
            // gseg is a struct, so the edited words go back as a new value assigned to the
            // program.
            tcf_prog.program.gseg = FromWords<gseg_t>(g);
        }

        private static void WriteEntry(ushort[] x, int n, Entry e, int words)
        {
            x[n] = e.data_ptr;
            x[n + 1] = e.action;
            if (words < 6) return;
            x[n + 2] = e.blockX;
            x[n + 3] = e.blockY;
            x[n + 4] = e.oplim0;
            x[n + 5] = e.oplim;
        }

        #region gseg words

        /// <summary>
        /// Marshals the struct to unmanaged memory and reads it back as 16-bit words; a trailing
        /// odd byte is dropped, and the memory is freed even when marshalling throws.
        /// </summary>
        private static ushort[] Words<T>(T value)
        {
            int nb = Marshal.SizeOf<T>();
            IntPtr p = Marshal.AllocHGlobal(nb);
            short[] s = new short[nb / 2];
            try
            {
                Marshal.StructureToPtr(value, p, false);
                Marshal.Copy(p, s, 0, s.Length);
            }
            finally
            {
                Marshal.FreeHGlobal(p);
            }
            return Array.ConvertAll(s, w => unchecked((ushort)w));
        }

        /// <summary>
        /// The reverse of Words: the array must hold at least SizeOf / 2 words, and only that many
        /// are copied in.
        /// </summary>
        private static T FromWords<T>(ushort[] words)
        {
            int nb = Marshal.SizeOf<T>();
            IntPtr p = Marshal.AllocHGlobal(nb);
            try
            {
                Marshal.Copy(Array.ConvertAll(words, w => unchecked((short)w)), 0, p, nb / 2);
                return Marshal.PtrToStructure<T>(p);
            }
            finally
            {
                Marshal.FreeHGlobal(p);
            }
        }

        #endregion

        #region conversions

        /// <summary>
        /// 2^15, the full scale of the fixed-point fractions in the block and dseg words.
        /// </summary>
        private const double f32k = 32768.0;

        // ms -> counts of the scan rate, rounded, capped at 65535
        private ushort CountMake(double ms)
        {
            // At 1000 scans per second, 12.4 ms gives 12.4 counts, rounded to 12; longer times
            // stop at 65535.
            double t = ms * scan_rate / 1000.0;
            if (t > ushort.MaxValue) t = ushort.MaxValue;
            return (ushort)Math.Round(t);
        }

        private double CountExtract(ushort count) => scan_rate == 0 ? 0 : count / scan_rate * 1000.0;

        // ms -> counts of counter scans
        private ushort IntoSlowCount(double ms, ushort counter)
        {
            // counter × rate × ms / 1000: with counter 4 at 1000 scans per second, 10 ms gives 40.
            double t = counter * scan_rate * ms / 1000.0;
            if (t > ushort.MaxValue) t = ushort.MaxValue;
            return (ushort)Math.Round(t);
        }

        private double FromSlowCount(int count, ushort counter) => counter * scan_rate == 0 ? 0 : count / (counter * scan_rate) * 1000.0;

        // seconds <-> f32 / rate / seconds
        private ushort MakeTimeConstant(double seconds)
        {
            if (seconds == 0) return 0;
            // At 1000 scans per second, 0.5 s gives 65.536, rounded to 66. UndoTimeConstant turns
            // 66 back into 0.4965 s, so values snap to the nearest representable constant.
            double t = f32k / scan_rate / seconds;
            if (t > ushort.MaxValue) t = ushort.MaxValue;
            return (ushort)Math.Round(t);
        }

        private double UndoTimeConstant(short binary) => binary == 0 ? 0 : f32k / scan_rate / binary;

        // square law volts or amps: eu = sqrt(count / f32k) * 5 / calib
        private static double Hex2Eunits(ushort hex, double calib) => hex == 0 ? 0 : Math.Sqrt(hex / f32k) * (5.0 / calib);

        /// <summary>
        /// With calib 0.05, full scale is 5 / 0.05 = 100. Then 50 gives 0.5, squared to 0.25, times
        /// 32768, which is 8192; Hex2Eunits reads 8192 back as sqrt(0.25) × 100 = 50.
        /// </summary>
        private static ushort Eunits2Hex(double eu, double calib)
        {
            if (eu == 0) return 0;
            double t = eu / 5.0 * calib;
            t = t * t * f32k;
            // Capped at 32767, so the largest level stored lies just under 5 / calib.
            return t > 32767 ? (ushort)32767 : (ushort)Math.Round(t);
        }

        /// <summary>
        /// Snaps a value to the nearest one its word can hold, so the getters show what will be
        /// stored.
        /// </summary>
        private static double RoundTrip(double eu, double calib) => Hex2Eunits(Eunits2Hex(eu, calib), calib);

        // over triggers are stored as sqrt(over² - under²)
        private static double OverFromWords(ushort hi, ushort lo, double calib)
        {
            // With under 60 and over 100 (calib 0.05), the stored word holds sqrt(100² − 60²) =
            // 80. Reading back gives sqrt(80² + 60²) = 100.
            double h = Hex2Eunits(hi, calib), l = Hex2Eunits(lo, calib);
            return RoundTrip(Math.Sqrt(h * h + l * l), calib);
        }

        private static ushort OverToWord(ushort hi, ushort lo, double calib)
        {
            // An over level at or below the under level stores 0.
            if (hi < lo) hi = lo;
            if (hi == 0) return 0;
            double h = Hex2Eunits(hi, calib), l = Hex2Eunits(lo, calib);
            return Eunits2Hex(Math.Sqrt(h * h - l * l), calib);
        }

        // floating level: bits 4-14 the scaled square, bits 0-3 sixteen minus the scale exponent
        private static double FunnyFloat2Trigger(ushort funny, double calib)
        {
            // Example: word 0x51EA has field 0x51E0 (20960) and low nibble 10, so the shift is 6;
            // sqrt(20960 / 32768 / 64) × 100 ≈ 9.997 at calib 0.05.
            int field = funny & 0x7FF0;
            if (field == 0) return 0;
            int shift = 16 - (funny & 15);
            return Math.Sqrt(field / f32k / Math.Pow(2, shift)) * (5.0 / calib);
        }

        private static ushort Trigger2FunnyFloat(double value, double calib)
        {
            // Zero, or anything below 1E-7 in size, stores 0; a value above full scale stores
            // 0x7FFF.
            if (Math.Abs(value) < 1E-7) return 0;
            double max = 5.0 / calib;
            if (Math.Abs(value) > max) return 0x7FFF;
            double mant = 0;
            int x = 16;
            // Tries exponents from 16 downward and takes the first one at which the value still
            // fits under full scale divided by sqrt(2^x); this keeps the most mantissa bits for
            // small levels.
            while (x > 0)
            {
                if (Math.Sqrt(0.99951171875 / Math.Pow(2, x)) * max >= value)
                {
                    mant = (value / max) * (value / max) * f32k * Math.Pow(2, x);
                    break;
                }
                x--;
            }
            // Example at calib 0.05: a value of 10 first fits at x = 6, giving mant 0.01 × 32768 ×
            // 64 = 20971.52. Its top 11 bits are 20960, and 16 − 6 = 10 goes in the nibble, giving
            // 0x51EA.
            return (ushort)(((int)Math.Floor(mant) & 0x7FF0) | ((16 - x) & 15));
        }

        // rate of change band: fraction per cycle <-> count per scan
        private double Hex2DvBand(ushort hex, double line_frequency)
        {
            if (line_frequency == 0) return 0;
            // n is scans per cycle: 960 scans per second at 60 Hz gives 16. The word, read as
            // signed, is the fraction lost per scan, and its n / 2 power gives the band.
            double n = scan_rate / line_frequency;
            return 1 - Math.Pow(1 - (short)hex / f32k, n / 2);
        }

        private ushort DvBand2Hex(double band, double line_frequency)
        {
            // A zero line frequency, or a band of 1 or more, stores 0.
            if (line_frequency == 0 || band >= 1) return 0;
            double n = scan_rate / line_frequency;
            // With n = 16, a 10% band gives 1 − 0.9^(1/8) ≈ 0.01308, times 32768 ≈ 429.
            return (ushort)Math.Round((1.0 - Math.Pow(1.0 - band, 2.0 / n)) * f32k);
        }

        // dc volts: linear, eu = counts * 10 / (65536 * calib)
        private static double Counts2Value(int counts, double calib) => counts * 10.0 / (65536.0 * calib);

        /// <summary>
        /// With calib 0.05, full scale is 100: 50 gives 50 × 65536 × 0.05 / 10 = 16384, and −100
        /// gives −32768.
        /// </summary>
        private static short Value2Counts(double value, double calib)
        {
            double max = 5.0 / calib;
            if (value < -max) value = -max;
            else if (value > max) value = max;
            if (value == 0) return 0;
            value = value * 65536.0 * calib / 10.0;
            if (value > 32767) return 32767;
            if (value < -32768) return 2048;
            // Fractional counts are cut toward zero on both signs.
            return (short)(value < 0 ? Math.Ceiling(value) : Math.Floor(value));
        }

        /// <summary>
        /// The fault code a block starts with: the channel's place on its board, with the analog
        /// or digital marker.
        /// </summary>
        private static ushort FltCode(int channel_id, bool analog) =>
            (ushort)(0xC000 | (((channel_id - 1) & 15) << 3) | (analog ? 0x87 : 0x40));

        #endregion

        #region dispatch entries

        /// <summary>
        /// An index past the list reads as 272, the type Row fills new lines with.
        /// </summary>
        public int GetTriggerType(int ndx) => Find(ndx)?.code ?? 272;

        /// <summary>
        /// A changed type gets a new, zeroed data block of its size; the block's fault code is
        /// set from the channel id.
        /// </summary>
        public void SetTriggerType(int ndx, int type, int channel_id)
        {
            // Changing the type gives a new zeroed block and drops any line link, so the old
            // trigger settings are lost. The fault code is rewritten even when the type is
            // unchanged.
            Entry e = Row(ndx);
            if (e.code != type)
            {
                e.action = (ushort)(64000 + type);
                e.block = new ushort[BlockWords(type)];
                e.phase_c = null;
            }
            // Digital types 297, 329 and 68 get the digital marker and every other type the analog
            // one. For example, channel id 34 has place (33 & 15) = 1, so its analog code is
            // 0xC000 | 8 | 0x87 = 0xC08F.
            if (e.block.Length > 0)
                e.block[0] = FltCode(channel_id, !(type == 297 || type == 329 || type == 68));
        }

        public double GetOperationLimiter(int ndx) => CountExtract(Find(ndx)?.oplim0 ?? 0);

        /// <summary>
        /// True when the count hit CountMake's 65535 cap, meaning the limit asked for was at least
        /// what the word holds.
        /// </summary>
        public bool GetOperationLimiterMaximized(int ndx) => Find(ndx)?.oplim0 == ushort.MaxValue;

        public void SetOperationLimiter(int ndx, double ms)
        {
            Entry e = Row(ndx);
            // Both limiter words get the same count.
            e.oplim0 = CountMake(ms);
            e.oplim = e.oplim0;
        }

        /// <summary>
        /// A line trigger reads its own phase (1 A, 2 B, 3 C) of the phase C channel's three
        /// phase block.
        /// </summary>
        public void SetPhaseC(int ndx, int phase, int phase_c_ndx)
        {
            // Grows the list to the larger index first, so that both rows exist before references
            // to them are taken.
            Row(Math.Max(ndx, phase_c_ndx));
            Entry e = Row(ndx);
            e.phase_c = phase_c_ndx < 0 ? null : Row(phase_c_ndx);
            e.phase_offset = phase == 1 ? 5 : phase == 2 ? 3 : 1;
        }

        #endregion

        #region fault processor (dseg)

        /// <summary>
        /// A ref to the program's own dseg, so every setter below changes the program directly,
        /// with no need for CompileXSEG.
        /// </summary>
        private ref dseg_t dseg => ref tcf_prog.program.dseg;

        public short adc_offset
        {
            // The word is shown as signed: 0xFFFF reads as −1.
            get => unchecked((short)dseg.BIAS);
            set => dseg.BIAS = unchecked((ushort)value);
        }

        public short v_up
        {
            get => unchecked((short)dseg.VUP);
            set => dseg.VUP = unchecked((ushort)value);
        }

        public short v_down
        {
            get => unchecked((short)dseg.VDN);
            set => dseg.VDN = unchecked((ushort)value);
        }

        public ushort frequency_left_shift
        {
            get => dseg.Fshift;
            set => dseg.Fshift = value;
        }

        /// <summary>
        /// Cosine limit in percent; the word holds the square of the fraction times f32k.
        /// </summary>
        public double cos_limit
        {
            get => Math.Sqrt(dseg.COSLIM / f32k) * 100.0;
            // 90% stores 0.81 × 32768 = 26542.08, floored to 26542, and reads back as about
            // 89.99999.
            set => dseg.COSLIM = (ushort)Math.Floor((float)value / 100.0 * ((float)value / 100.0) * f32k);
        }

        /// <summary>
        /// Frequency smoothing time constant in seconds.
        /// </summary>
        public double frequency_smoothing
        {
            // Ffact 66 at 1000 scans per second reads as 0.496 s; zero reads as 0.
            get => dseg.Ffact == 0 ? 0 : Math.Round(f32k / scan_rate / dseg.Ffact, 3);
            set => dseg.Ffact = MakeTimeConstant(value);
        }

        /// <summary>
        /// Freq1 is the high word and Freq2 the low word, taken as a signed int, so a word with its
        /// top bit set reads as negative, which base_frequency shows as 0.
        /// </summary>
        private int FreqWord => (dseg.Freq1 << 16) | dseg.Freq2;

        /// <summary>
        /// Base frequency in Hz; the two words hold tan(2π f / rate) × 2^32.
        /// </summary>
        public double base_frequency
        {
            get
            {
                int lng = FreqWord;
                if (lng <= 0) return 0;
                // At 960 scans per second, a word of about 1,779,033,704 (tan(π/8) × 2^32) reads
                // as 60 Hz.
                return Math.Round(Math.Atan(lng / 4294967296.0) * scan_rate / (2 * Math.PI), 7);
            }
            set
            {
                // Zero is ignored, leaving the stored frequency as it was.
                if (value == 0) return;
                uint wrk;
                // Above the frequency whose word would pass int.MaxValue, about 70.8 Hz at 960
                // scans per second, the word is held at int.MaxValue.
                if (value <= Math.Atan(int.MaxValue / 4294967296.0) * scan_rate / (2 * Math.PI))
                    wrk = (uint)Math.Floor(Math.Round(Math.Tan(value * 2 * Math.PI / scan_rate), 15) * 4294967296.0 + 0.5);
                else
                    wrk = int.MaxValue;
                dseg.Freq1 = (ushort)(wrk >> 16);
                dseg.Freq2 = (ushort)wrk;
            }
        }

        /// <summary>
        /// Q of the band pass filter: the determinant of its four coefficient words.
        /// </summary>
        public double bandpass_q
        {
            get
            {
                double crr = unchecked((short)dseg.Crr) / f32k, cri = unchecked((short)dseg.Cri) / f32k;
                double cir = unchecked((short)dseg.Cir) / f32k, cii = unchecked((short)dseg.Cii) / f32k;
                // Each coefficient is a signed fraction of 32768, and the result is rounded to 3
                // places.
                return Math.Round(crr * cii - cri * cir, 3);
            }
            set
            {
                // Ignored unless strictly between 0 and 1. The coefficients are built from the
                // current base_frequency, so base_frequency should be set first; a later change to
                // it leaves these words as they were.
                if (!(value > 0 && value < 1)) return;
                // PolyEdit's Bp works at the line frequency; the program's own is its base
                // frequency, 60 Hz when there is none
                double fpsf = base_frequency > 0 ? base_frequency : 60.0;
                double del2 = value;
                // The angle the line turns in one scan: at 960 scans per second and 60 Hz, 2π /
                // 16.
                double del = 2 * Math.PI / (scan_rate / fpsf);
                double sind = Math.Sin(del), cosd = Math.Cos(del);
                double alfa = -Math.Sqrt((1 - del2) * (1 - del2) + 4 * del2 * sind * sind);
                double beta = 1.0 + sind;
                double cinum = 2 * cosd * beta;
                double ciden = (1 - del2) * (1 - del2) + 4 * del2 * sind * sind + alfa * sind * (1 + del2);
                double[] xh = new double[6];
                xh[0] = cosd * cosd * (1 + del2 - alfa) / cinum;
                xh[1] = cosd * beta * (1 - del2 - alfa) / cinum;
                xh[2] = -cosd * beta * (1 - del2 + alfa) / cinum;
                xh[3] = beta * beta * (1 + del2 + alfa) / cinum;
                xh[4] = Math.Sqrt(ciden / beta);
                xh[5] = xh[4] * beta / cosd;
                // Each coefficient is stored as a fraction of 32768 in a 16-bit word, with
                // negatives in two's complement.
                dseg.Crr = unchecked((ushort)(int)Math.Floor(f32k * xh[0] + 0.5));
                dseg.Cri = unchecked((ushort)(int)Math.Round(-f32k * xh[1]));
                dseg.Crd = unchecked((ushort)(int)Math.Floor(f32k * xh[4] + 0.5));
                dseg.Cir = unchecked((ushort)(int)Math.Round(f32k * xh[2]));
                dseg.Cii = unchecked((ushort)(int)Math.Floor(f32k * xh[3] + 0.5));
                dseg.Cid = unchecked((ushort)(int)Math.Floor(f32k * xh[5]));
            }
        }

        #endregion

        #region frequency trigger (list head and freq_data)

        /// <summary>
        /// Any head action other than 64013, including a type other than 13 set through
        /// SetFreqTrigger_Type, reads as disabled.
        /// </summary>
        public bool frequency_trigger_enabled => head.action == 64013;

        /// <summary>
        /// The place on its board (0-15) of the analog whose volts the frequency trigger reads, as
        /// the fault code of its entry's block gives it; -1 when it is off or reads none.
        /// </summary>
        public int GetFreqTrigger_DispatchListIndex() => (head.action == 64181 || freq_source == null) ? -1 : (freq_source.block[0] >> 3) & 15;

        public void SetFreqTrigger_Type(byte type, int channel_id)
        {
            head.action = (ushort)(64000 + type);
            // Any type but 181 (off) sets freq_data[0] to the source analog's fault code less 3,
            // as CompileXSEG does for a volts1 source; a later CompileXSEG with a volts3 index
            // makes it less 4.
            if (type != 181) freq_data[0] = (ushort)(FltCode(channel_id, true) - 3);
        }

        public double GetFreqTrigger_OperationLimit() => CountExtract(head.oplim0);

        public void SetFreqTrigger_OperationLimit(double ms)
        {
            // Both head limiter words get the same count.
            head.oplim0 = CountMake(ms);
            head.oplim = head.oplim0;
        }

        public double GetFreqTrigger_RecloseHoldOff() => CountExtract(freq_data[3]);

        public void SetFreqTrigger_RecloseHoldOff(double ms)
        {
            freq_data[3] = CountMake(ms);
            // Words 3 and 4 hold the same count.
            freq_data[4] = freq_data[3];
        }

        /// <summary>
        /// Uses the same square-law scale as the volts levels, so the dead band depends on the
        /// source channel's calibration.
        /// </summary>
        public double GetFreqTrigger_DeadBandLimit(double calib) => Hex2Eunits(freq_data[2], calib);

        public void SetFreqTrigger_DeadBandLimit(double volts, double calib) => freq_data[2] = Eunits2Hex(volts, calib);

        public double GetFreqTrigger_Delay() => CountExtract(freq_data[10]);

        public void SetFreqTrigger_Delay(double ms)
        {
            freq_data[10] = CountMake(ms);
            // Words 10 and 11 hold the same count.
            freq_data[11] = freq_data[10];
        }

        /// <summary>
        /// Frequency deviation in Hz below the base frequency; the level word holds the tangent
        /// difference scaled by 2^(shift + 1) × 2^32, as a mantissa with a 4-bit shift count.
        /// </summary>
        public double GetFreqTrigger_Deviation()
        {
            // A base frequency word of 0 means no deviation can be derived, so it reads as 0.
            int fcnst = FreqWord;
            if (fcnst == 0) return 0;
            ushort lim = freq_data[9];
            double freqlim = Math.Atan(fcnst / 4294967296.0) * scan_rate / (2 * Math.PI);
            // The level's mantissa is its top 12 bits, shifted left by its low nibble to recover
            // the scaled tangent difference.
            int slope = (lim & 0xFFF0) << (lim & 0xF);
            // Removes the 2^(frequency_left_shift + 1) factor, rounding to the nearest whole step.
            slope = (int)Math.Round(slope / (double)(1 << (frequency_left_shift + 1)));
            slope = fcnst - slope;
            // The deviation is the base frequency less the frequency whose tangent word is the
            // base word less that difference.
            return freqlim - Math.Atan(slope / 4294967296.0) * scan_rate / (2 * Math.PI);
        }

        public void SetFreqTrigger_Deviation(double hz)
        {
            // With no base frequency the level is cleared, since the difference has no reference.
            int fcnst = FreqWord;
            if (fcnst == 0)
            {
                freq_data[9] = 0;
                return;
            }
            double f1 = Math.Atan(fcnst / 4294967296.0) * scan_rate / (2 * Math.PI);
            double f2 = f1 - hz;
            // The tangent difference between the base and base − hz, scaled like the base
            // frequency word and then by 2^(frequency_left_shift + 1).
            double t = Math.Tan(f1 * 2 * Math.PI / scan_rate) - Math.Tan(f2 * 2 * Math.PI / scan_rate);
            t *= 1 << (frequency_left_shift + 1);
            t *= 4294967296.0;
            long lng = (long)Math.Round(Math.Min(Math.Max(t, int.MinValue), int.MaxValue));
            int shift = 0;
            // Halves until the value fits in 32768, counting the halvings: 200000 becomes 100000,
            // 50000, then 25000, so shift is 3. The word is (25000 & 0xFFF0) | 3, and it reads
            // back as 24992 << 3 = 199936.
            while (lng > f32k)
            {
                lng >>= 1;
                shift++;
            }
            freq_data[9] = (ushort)((lng & 0xFFF0) | (uint)(shift & 0xF));
        }

        #endregion

        #region digital triggers

        // digital block: fault code, normals, old state, to abnormal, any change, while abnormal, timer
        private string Bit(int ndx, int word, ushort mask) =>
            (word < BlockLength(ndx) && (Word(ndx, word) & mask) != 0) ? "ON" : "OFF";

        /// <summary>
        /// The getters test the block length themselves, so a bit past the block reads OFF.
        /// </summary>
        private int BlockLength(int ndx) => Find(ndx)?.block.Length ?? 0;

        /// <summary>
        /// Reads the word, then sets or clears just the masked bits, leaving the group's other
        /// inputs as they were.
        /// </summary>
        private void SetBit(int ndx, int word, ushort mask, bool on) =>
            SetWord(ndx, word, on ? (Word(ndx, word) | mask) : (Word(ndx, word) & ~mask));

        /// <summary>
        /// mask selects the input's bit in the group words; several set bits give ON if any one of
        /// them is on.
        /// </summary>
        public string GetDigital_ToAbnormal(int ndx, ushort mask) => Bit(ndx, 3, mask);
        public string GetDigital_AnyChange(int ndx, ushort mask) => Bit(ndx, 4, mask);
        public string GetDigital_WhileAbnormal(int ndx, ushort mask) => Bit(ndx, 5, mask);

        /// <summary>
        /// Word 1 holds the normal-state bits, one per input.
        /// </summary>
        public void SetDigital_Normal(int ndx, ushort mask, bool normal) => SetBit(ndx, 1, mask, normal);
        public void SetDigital_ToAbnormal(int ndx, ushort mask, bool on) => SetBit(ndx, 3, mask, on);
        public void SetDigital_AnyChange(int ndx, ushort mask, bool on) => SetBit(ndx, 4, mask, on);
        public void SetDigital_WhileAbnormal(int ndx, ushort mask, bool on) => SetBit(ndx, 5, mask, on);

        public double GetDigital_WhileAbnormalTimer(int ndx) => CountExtract(Word(ndx, 6));

        public void SetDigital_WhileAbnormalTimer(int ndx, double ms)
        {
            // Words 6 and 7 hold the same count.
            SetWord(ndx, 6, CountMake(ms));
            SetWord(ndx, 7, CountMake(ms));
        }

        #endregion

        #region single phase amps (one_phase_t 0-2, highi 3-5)

        /// <summary>
        /// Word 3 is the first word after one_phase_t's three, in the floating level form.
        /// </summary>
        public double GetAmps1_OverTrigger(int ndx, double calib) => FunnyFloat2Trigger(Word(ndx, 3), calib);
        public void SetAmps1_OverTrigger(int ndx, double calib, double amps) => SetWord(ndx, 3, Trigger2FunnyFloat(amps, calib));
        public double GetAmps1_OverTriggerDelay(int ndx) => CountExtract(Word(ndx, 4));
        public void SetAmps1_OverTriggerDelay(int ndx, double ms) => SetCount(ndx, 4, ms);

        /// <summary>
        /// Writes the same count to a delay word and the word after it, as every delay here is kept
        /// twice.
        /// </summary>
        private void SetCount(int ndx, int word, double ms)
        {
            SetWord(ndx, word, CountMake(ms));
            SetWord(ndx, word + 1, CountMake(ms));
        }

        #endregion

        #region three phase amps (three_phase_t 0-14: zero_seq 7-9, neg_seq 10-12; highi 15-17)

        /// <summary>
        /// The zero and negative sequence levels sit at 7 and 10, each followed by its two delay
        /// words.
        /// </summary>
        public double GetAmps3_ZeroSeqOverTrigger(int ndx, double calib) => FunnyFloat2Trigger(Word(ndx, 7), calib);
        public void SetAmps3_ZeroSeqOverTrigger(int ndx, double calib, double amps) => SetWord(ndx, 7, Trigger2FunnyFloat(amps, calib));
        public double GetAmps3_ZeroSeqOverTriggerDelay(int ndx) => CountExtract(Word(ndx, 8));
        public void SetAmps3_ZeroSeqOverTriggerDelay(int ndx, double ms) => SetCount(ndx, 8, ms);
        public double GetAmps3_NegSeqOverTrigger(int ndx, double calib) => FunnyFloat2Trigger(Word(ndx, 10), calib);
        public void SetAmps3_NegSeqOverTrigger(int ndx, double calib, double amps) => SetWord(ndx, 10, Trigger2FunnyFloat(amps, calib));
        public double GetAmps3_NegSeqOverTriggerDelay(int ndx) => CountExtract(Word(ndx, 11));
        public void SetAmps3_NegSeqOverTriggerDelay(int ndx, double ms) => SetCount(ndx, 11, ms);
        /// <summary>
        /// The positive sequence level is word 15, the first word past three_phase_t, with its
        /// delay at 16-17.
        /// </summary>
        public double GetAmps3_PosSeqOverTrigger(int ndx, double calib) => FunnyFloat2Trigger(Word(ndx, 15), calib);
        public void SetAmps3_PosSeqOverTrigger(int ndx, double calib, double amps) => SetWord(ndx, 15, Trigger2FunnyFloat(amps, calib));
        public double GetAmps3_PosSeqOverTriggerDelay(int ndx) => CountExtract(Word(ndx, 16));
        public void SetAmps3_PosSeqOverTriggerDelay(int ndx, double ms) => SetCount(ndx, 16, ms);

        #endregion

        #region volts (volts_t / voltsx_t from word v of the block)

        // volts_t: dv_factor 0, deadvolts 1, accumulators 2-5, dv_band 6, Vact 7-8,
        // dv_count 9-11 (base with hysteresis, count, hysteresis), low_volt 12, low_count 13-14, hi_volt 15
        // voltsx_t: dv_factor 0, deadvolts 1, accumulators 2-3, Vact 4-5, low_volt 6, low_count 7-8, hi_volt 9

        private double SmoothingTC(int ndx, int w) => UndoTimeConstant(unchecked((short)Word(ndx, w)));
        /// <summary>
        /// Anything below 1E-7 in size stores 0, which reads back as 0 rather than an infinite
        /// time.
        /// </summary>
        private void SetSmoothingTC(int ndx, int w, double s) => SetWord(ndx, w, Math.Abs(s) < 1E-7 ? 0 : MakeTimeConstant(s));
        /// <summary>
        /// Levels at word w use the square-law scale; the calibration comes from the caller.
        /// </summary>
        private double Volts(int ndx, int w, double calib) => Hex2Eunits(Word(ndx, w), calib);
        private void SetVolts(int ndx, int w, double calib, double v) => SetWord(ndx, w, Eunits2Hex(v, calib));
        /// <summary>
        /// Shown as a percentage: a word of 429 at 16 scans per cycle reads as about 10%.
        /// </summary>
        private double RateOfChange(int ndx, int w, double line_frequency) => 100.0 * Hex2DvBand(Word(ndx, w), line_frequency);
        private void SetRateOfChange(int ndx, int w, double line_frequency, double pct) => SetWord(ndx, w, DvBand2Hex(pct / 100.0, line_frequency));

        // dv_count base = rate of change delay counted in v_down scans, plus the hysteresis counted in v_up scans
        private double RateOfChangeDelay(int ndx, int w) => FromSlowCount(Word(ndx, w) - Word(ndx, w + 2), (ushort)v_down);
        /// <summary>
        /// The hysteresis is kept in its own word at w + 2 and counted in v_up scans.
        /// </summary>
        private double Hysteresis(int ndx, int w) => FromSlowCount(Word(ndx, w + 2), (ushort)v_up);

        private void SetRateOfChangeDelay(int ndx, int w, double ms)
        {
            int hyst = Word(ndx, w + 2);
            // Example: v_down 4 at 1000 scans per second, 10 ms gives a base of 40; with
            // hysteresis 8, words w and w + 1 become 48.
            int bse = IntoSlowCount(ms, (ushort)v_down);
            // The sum must fit in a word, so the base gives way to the hysteresis already stored.
            if (bse + hyst > 65535) bse = 65535 - hyst;
            SetWord(ndx, w, bse + hyst);
            SetWord(ndx, w + 1, bse + hyst);
        }

        private void SetHysteresis(int ndx, int w, double ms)
        {
            // The delay part stored now is kept; a hysteresis larger than word w clamps it to 0.
            int bse = Math.Max(0, Word(ndx, w) - Word(ndx, w + 2));
            int hyst = IntoSlowCount(ms, (ushort)v_up);
            // Here the hysteresis gives way instead, so the delay already set is kept.
            if (bse + hyst > 65535) hyst = 65535 - bse;
            SetWord(ndx, w, bse + hyst);
            SetWord(ndx, w + 1, bse + hyst);
            SetWord(ndx, w + 2, hyst);
        }

        /// <summary>
        /// Reads the over level as sqrt(hi² + lo²), so it depends on the under level's word as
        /// well.
        /// </summary>
        private double OverTrigger(int ndx, int hi, int lo, double calib) => OverFromWords(Word(ndx, hi), Word(ndx, lo), calib);

        /// <summary>
        /// Stores the over level relative to the current under level, so the under level should be
        /// set first or through SetUnderTrigger.
        /// </summary>
        private void SetOverTrigger(int ndx, int hi, int lo, double calib, double v) =>
            SetWord(ndx, hi, OverToWord(Eunits2Hex(v, calib), Word(ndx, lo), calib));

        // a new under trigger keeps the over trigger
        private void SetUnderTrigger(int ndx, int hi, int lo, double calib, double v)
        {
            // The over level in volts is read before the under word changes, so it can be stored
            // again against the new under level.
            double over = OverTrigger(ndx, hi, lo, calib);
            SetWord(ndx, lo, Eunits2Hex(v, calib));
            // If the new under level is at or above the old over level, the over word becomes 0
            // and the over level then reads equal to the under level.
            SetWord(ndx, hi, OverToWord(Eunits2Hex(over, calib), Word(ndx, lo), calib));
        }

        // VOLTS1: one_phase_t 0-2, volts_t from 3
        public double GetVolts1_VoltageSmoothingTimeConstant(int ndx) => SmoothingTC(ndx, 3);
        public void SetVolts1_VoltageSmoothingTimeConstant(int ndx, double s) => SetSmoothingTC(ndx, 3, s);
        public double GetVolts1_DeadBandUpperLimit(int ndx, double calib) => Volts(ndx, 4, calib);
        public void SetVolts1_DeadBandUpperLimit(int ndx, double calib, double v) => SetVolts(ndx, 4, calib, v);
        /// <summary>
        /// volts_t starts at word 3, so dv_band is word 9, the reclose hold off 10-11, and dv_count
        /// 12-14.
        /// </summary>
        public double GetVolts1_RateOfChangeTrigger(int ndx, double line_frequency) => RateOfChange(ndx, 9, line_frequency);
        public void SetVolts1_RateOfChangeTrigger(int ndx, double line_frequency, double pct) => SetRateOfChange(ndx, 9, line_frequency, pct);
        public double GetVolts1_RecloseHoldOff(int ndx) => CountExtract(Word(ndx, 10));
        public void SetVolts1_RecloseHoldOff(int ndx, double ms) => SetCount(ndx, 10, ms);
        public double GetVolts1_RateOfChangeTriggerDelay(int ndx) => RateOfChangeDelay(ndx, 12);
        public void SetVolts1_RateOfChangeTriggerDelay(int ndx, double ms) => SetRateOfChangeDelay(ndx, 12, ms);
        public double GetVolts1_Hysteresis(int ndx) => Hysteresis(ndx, 12);
        public void SetVolts1_Hysteresis(int ndx, double ms) => SetHysteresis(ndx, 12, ms);
        public double GetVolts1_UnderTrigger(int ndx, double calib) => Volts(ndx, 15, calib);
        /// <summary>
        /// low_volt is word 15 and hi_volt word 18, each offset 12 and 15 into volts_t.
        /// </summary>
        public void SetVolts1_UnderTrigger(int ndx, double calib, double v) => SetUnderTrigger(ndx, 18, 15, calib, v);
        public double GetVolts1_UnderTriggerDelay(int ndx) => CountExtract(Word(ndx, 16));
        public void SetVolts1_UnderTriggerDelay(int ndx, double ms) => SetCount(ndx, 16, ms);
        public double GetVolts1_OverTrigger(int ndx, double calib) => OverTrigger(ndx, 18, 15, calib);
        public void SetVolts1_OverTrigger(int ndx, double calib, double v) => SetOverTrigger(ndx, 18, 15, calib, v);

        // VOLTS1X: one_phase_t 0-2, voltsx_t from 3
        public double GetVolts1X_VoltageSmoothingTimeConstant(int ndx) => SmoothingTC(ndx, 3);
        public void SetVolts1X_VoltageSmoothingTimeConstant(int ndx, double s) => SetSmoothingTC(ndx, 3, s);
        public double GetVolts1X_DeadBandUpperLimit(int ndx, double calib) => Volts(ndx, 4, calib);
        public void SetVolts1X_DeadBandUpperLimit(int ndx, double calib, double v) => SetVolts(ndx, 4, calib, v);
        public double GetVolts1X_RecloseHoldOff(int ndx) => CountExtract(Word(ndx, 7));
        public void SetVolts1X_RecloseHoldOff(int ndx, double ms) => SetCount(ndx, 7, ms);
        public double GetVolts1X_UnderTrigger(int ndx, double calib) => Volts(ndx, 9, calib);
        /// <summary>
        /// In voltsx_t, low_volt is word 9 (3 + 6) and hi_volt is word 12 (3 + 9).
        /// </summary>
        public void SetVolts1X_UnderTrigger(int ndx, double calib, double v) => SetUnderTrigger(ndx, 12, 9, calib, v);
        public double GetVolts1X_UnderTriggerDelay(int ndx) => CountExtract(Word(ndx, 10));
        public void SetVolts1X_UnderTriggerDelay(int ndx, double ms) => SetCount(ndx, 10, ms);
        public double GetVolts1X_OverTrigger(int ndx, double calib) => OverTrigger(ndx, 12, 9, calib);
        public void SetVolts1X_OverTrigger(int ndx, double calib, double v) => SetOverTrigger(ndx, 12, 9, calib, v);

        // VOLTS3: three_phase_t 0-14, volts_t from 15
        public double GetVolts3_ZeroSeqOverTrigger(int ndx, double calib) => FunnyFloat2Trigger(Word(ndx, 7), calib);
        public void SetVolts3_ZeroSeqOverTrigger(int ndx, double calib, double v) => SetWord(ndx, 7, Trigger2FunnyFloat(v, calib));
        public double GetVolts3_ZeroSeqOverTriggerDelay(int ndx) => CountExtract(Word(ndx, 8));
        public void SetVolts3_ZeroSeqOverTriggerDelay(int ndx, double ms) => SetCount(ndx, 8, ms);
        public double GetVolts3_NegSeqOverTrigger(int ndx, double calib) => FunnyFloat2Trigger(Word(ndx, 10), calib);
        public void SetVolts3_NegSeqOverTrigger(int ndx, double calib, double v) => SetWord(ndx, 10, Trigger2FunnyFloat(v, calib));
        public double GetVolts3_NegSeqOverTriggerDelay(int ndx) => CountExtract(Word(ndx, 11));
        public void SetVolts3_NegSeqOverTriggerDelay(int ndx, double ms) => SetCount(ndx, 11, ms);
        public double GetVolts3_VoltageSmoothingTimeConstant(int ndx) => SmoothingTC(ndx, 15);
        public void SetVolts3_VoltageSmoothingTimeConstant(int ndx, double s) => SetSmoothingTC(ndx, 15, s);
        public double GetVolts3_DeadBandUpperLimit(int ndx, double calib) => Volts(ndx, 16, calib);
        public void SetVolts3_DeadBandUpperLimit(int ndx, double calib, double v) => SetVolts(ndx, 16, calib, v);
        /// <summary>
        /// volts_t starts at word 15, so dv_band is word 21 and dv_count is 24-26.
        /// </summary>
        public double GetVolts3_RateOfChangeTrigger(int ndx, double line_frequency) => RateOfChange(ndx, 21, line_frequency);
        public void SetVolts3_RateOfChangeTrigger(int ndx, double line_frequency, double pct) => SetRateOfChange(ndx, 21, line_frequency, pct);
        public double GetVolts3_RecloseHoldOff(int ndx) => CountExtract(Word(ndx, 22));
        public void SetVolts3_RecloseHoldOff(int ndx, double ms) => SetCount(ndx, 22, ms);
        public double GetVolts3_RateOfChangeTriggerDelay(int ndx) => RateOfChangeDelay(ndx, 24);
        public void SetVolts3_RateOfChangeTriggerDelay(int ndx, double ms) => SetRateOfChangeDelay(ndx, 24, ms);
        public double GetVolts3_Hysteresis(int ndx) => Hysteresis(ndx, 24);
        public void SetVolts3_Hysteresis(int ndx, double ms) => SetHysteresis(ndx, 24, ms);
        public double GetVolts3_PosSeqUnderTrigger(int ndx, double calib) => Volts(ndx, 27, calib);
        /// <summary>
        /// Positive sequence under at 27 and over at 30, offsets 12 and 15 into volts_t.
        /// </summary>
        public void SetVolts3_PosSeqUnderTrigger(int ndx, double calib, double v) => SetUnderTrigger(ndx, 30, 27, calib, v);
        public double GetVolts3_PosSeqUnderTriggerDelay(int ndx) => CountExtract(Word(ndx, 28));
        public void SetVolts3_PosSeqUnderTriggerDelay(int ndx, double ms) => SetCount(ndx, 28, ms);
        public double GetVolts3_PosSeqOverTrigger(int ndx, double calib) => OverTrigger(ndx, 30, 27, calib);
        public void SetVolts3_PosSeqOverTrigger(int ndx, double calib, double v) => SetOverTrigger(ndx, 30, 27, calib, v);

        // VOLTS3X: three_phase_t 0-14, voltsx_t from 15
        public double GetVolts3X_ZeroSeqOverTrigger(int ndx, double calib) => FunnyFloat2Trigger(Word(ndx, 7), calib);
        public void SetVolts3X_ZeroSeqOverTrigger(int ndx, double calib, double v) => SetWord(ndx, 7, Trigger2FunnyFloat(v, calib));
        public double GetVolts3X_ZeroSeqOverTriggerDelay(int ndx) => CountExtract(Word(ndx, 8));
        public void SetVolts3X_ZeroSeqOverTriggerDelay(int ndx, double ms) => SetCount(ndx, 8, ms);
        public double GetVolts3X_NegSeqOverTrigger(int ndx, double calib) => FunnyFloat2Trigger(Word(ndx, 10), calib);
        public void SetVolts3X_NegSeqOverTrigger(int ndx, double calib, double v) => SetWord(ndx, 10, Trigger2FunnyFloat(v, calib));
        public double GetVolts3X_NegSeqOverTriggerDelay(int ndx) => CountExtract(Word(ndx, 11));
        public void SetVolts3X_NegSeqOverTriggerDelay(int ndx, double ms) => SetCount(ndx, 11, ms);
        public double GetVolts3X_VoltageSmoothingTimeConstant(int ndx) => SmoothingTC(ndx, 15);
        public void SetVolts3X_VoltageSmoothingTimeConstant(int ndx, double s) => SetSmoothingTC(ndx, 15, s);
        public double GetVolts3X_DeadBandUpperLimit(int ndx, double calib) => Volts(ndx, 16, calib);
        public void SetVolts3X_DeadBandUpperLimit(int ndx, double calib, double v) => SetVolts(ndx, 16, calib, v);
        public double GetVolts3X_RecloseHoldOff(int ndx) => CountExtract(Word(ndx, 19));
        public void SetVolts3X_RecloseHoldOff(int ndx, double ms) => SetCount(ndx, 19, ms);
        public double GetVolts3X_PosSeqUnderTrigger(int ndx, double calib) => Volts(ndx, 21, calib);
        /// <summary>
        /// voltsx_t starts at 15, so low_volt is 21 and hi_volt 24.
        /// </summary>
        public void SetVolts3X_PosSeqUnderTrigger(int ndx, double calib, double v) => SetUnderTrigger(ndx, 24, 21, calib, v);
        public double GetVolts3X_PosSeqUnderTriggerDelay(int ndx) => CountExtract(Word(ndx, 22));
        public void SetVolts3X_PosSeqUnderTriggerDelay(int ndx, double ms) => SetCount(ndx, 22, ms);
        public double GetVolts3X_PosSeqOverTrigger(int ndx, double calib) => OverTrigger(ndx, 24, 21, calib);
        public void SetVolts3X_PosSeqOverTrigger(int ndx, double calib, double v) => SetOverTrigger(ndx, 24, 21, calib, v);

        // VOLTS DC: flt_code 0, DCfct 1, value 2-3, DClow 4-6, DChigh 7-9 (above DClow)
        public double GetVoltsDC_VoltageSmoothingTimeConstant(int ndx) => SmoothingTC(ndx, 1);
        public void SetVoltsDC_VoltageSmoothingTimeConstant(int ndx, double s) => SetSmoothingTC(ndx, 1, s);
        public double GetVoltsDC_UnderTrigger(int ndx, double calib) => Counts2Value(unchecked((short)Word(ndx, 4)), calib);
        /// <summary>
        /// The over level is the under counts plus the offset in word 7: 3276 + 13108 = 16384
        /// counts, which is 50 V at calib 0.05.
        /// </summary>
        public double GetVoltsDC_OverTrigger(int ndx, double calib) => Counts2Value(unchecked((short)Word(ndx, 7) + (short)Word(ndx, 4)), calib);
        public double GetVoltsDC_UnderTriggerDelay(int ndx) => CountExtract(Word(ndx, 5));
        public void SetVoltsDC_UnderTriggerDelay(int ndx, double ms) => SetCount(ndx, 5, ms);
        public double GetVoltsDC_OverTriggerDelay(int ndx) => CountExtract(Word(ndx, 8));
        public void SetVoltsDC_OverTriggerDelay(int ndx, double ms) => SetCount(ndx, 8, ms);

        // the over level is kept as an offset above the under level, at most 32767
        public void SetVoltsDC_UnderTrigger(int ndx, double calib, double v)
        {
            // The over level is kept in counts while the under level changes, and word 7 is
            // rewritten as the new offset.
            int over = unchecked((short)Word(ndx, 7) + (short)Word(ndx, 4));
            int under = Value2Counts(v, calib);
            // With over 16384 and a new under of −20000, the offset would be 36384, so under is
            // raised to 16384 − 32767 = −16383.
            if (over - under > 32767) under = over - 32767;
            SetWord(ndx, 4, under);
            SetWord(ndx, 7, over - under);
        }

        public void SetVoltsDC_OverTrigger(int ndx, double calib, double v)
        {
            int under = unchecked((short)Word(ndx, 4));
            // Only word 7 changes; the under level is kept, and the over level is capped at under
            // + 32767.
            int over = Value2Counts(v, calib);
            if (over - under > 32767) over = under + 32767;
            SetWord(ndx, 7, over - under);
        }

        #endregion
    }
}
