/*
 * Round-trip tests for the SCF, TCF and CCF file classes. Helpers build byte images field by
 * field, and each test writes them to its own temporary folder, loads them and checks the decoded
 * values against what was written. The tests then save again and compare bytes, change fields and
 * reload to confirm each change persists. The generated default layouts are checked for their
 * channels and programs, and the TCF scan programs are checked against the SCF dispatch order with
 * a local scan decoder. Validity and CRC flags are checked on missing, truncated and corrupted
 * files.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System_Configuration_File;
using Trigger_Configuration_File;
using Xunit;

namespace DFR_Configuration_Editor.Tests
{
    /// <summary>
    /// The SCF, TCF and CCF file classes, on files written byte by byte in the layouts PolyEdit
    /// reads (ScfReaderModule.vb, TCFReaderModule.vb, TcfWriteModule.vb).
    /// </summary>
    public class FileClassTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for every Fact and calls Dispose after it, so each test
        /// writes into its own GUID-named folder and runs cannot collide.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "dfr-files-" + Guid.NewGuid().ToString("N"));

        public FileClassTests() { Directory.CreateDirectory(dir); }
        /// <summary>
        /// The recursive delete removes every file the test wrote.
        /// </summary>
        public void Dispose() { Directory.Delete(dir, true); }

        private string PathOf(string name) => Path.Combine(dir, name);

        /// <summary>
        /// Writes s as n ASCII bytes padded with NULs on the right, the layout of the fixed-width
        /// name fields; s is expected to fit in n characters.
        /// </summary>
        private static void Text(BinaryWriter w, string s, int n) => w.Write(Encoding.ASCII.GetBytes(s.PadRight(n, '\0')));

        // An SCF with one analog (id 1) and one digital group (id 0x11) holding two inputs.
        private static byte[] MakeScf()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter w = new BinaryWriter(ms);
            // There are 128 channel records of 66 bytes each (2+1+1+9+1+4+2+2+4+10+30). Slot 0 is
            // the analog and slot 1 the digital group; unused slots carry id 65535 with zeroed
            // fields.
            for (int i = 0; i < 128; i++)
            {
                bool analog = i == 0, group = i == 1;
                w.Write((ushort)(analog ? 1 : group ? 0x11 : 65535));
                w.Write((byte)(analog ? 1 : 0));                  // flags
                w.Write((byte)(analog ? 0x15 : group ? 0x10 : 0));  // group 1, phase-to-neutral, phase A
                Text(w, analog ? "VA" : group ? "BRK" : "", 9);
                w.Write((byte)(analog ? 2 : 0));                  // IV pair
                w.Write(analog ? 0.04f : 0f);                     // secondary calibration
                // The high byte is the decimal shift and the low byte the secondary turns, so with
                // 1200 primary turns the ratio reads back as "1200:5".
                w.Write((ushort)(analog ? 0x0105 : 0));           // 5 secondary turns, decimal shift 1
                w.Write((ushort)(analog ? 1200 : 0));             // primary turns
                w.Write(analog ? 0.0002f : 0f);
                Text(w, analog ? "kV" : "", 10);
                Text(w, analog ? "Bus A" : group ? "Breakers" : "", 30);
            }
            // This collection header reads back as channel_count, output_rate, line_frequency and
            // input_rate, in that order.
            w.Write((ushort)2); w.Write((ushort)960); w.Write((ushort)60); w.Write((ushort)5760);
            // In the collection order table, position 0 holds group 0x11 and position 1 analog 1,
            // so the program's dispatch list comes out as 0x11 then 1.
            for (int i = 0; i < 128; i++) w.Write((ushort)(i == 0 ? 0x11 : i == 1 ? 1 : 65535));
            // Twelve graph blocks, each a two-word header (trace count, magnification) and 80
            // traces of 11 bytes; only graph 0's first trace is used, on channel 1, and unused
            // traces hold channel 0xFFFF.
            for (int g = 0; g < 12; g++)
            {
                w.Write((ushort)(g == 0 ? 1 : 0)); w.Write((ushort)(g == 0 ? 2 : 0));
                for (int t = 0; t < 80; t++)
                {
                    bool used = g == 0 && t == 0;
                    w.Write((byte)(used ? 3 : 0)); w.Write((ushort)(used ? 1 : 0xFFFF));
                    w.Write(used ? 1.5f : 0f); w.Write(used ? 2.0f : 0f);
                }
            }
            // the 33-byte block: IRIG-B offset 4, mask 8, polarity 0 (inverted), timestamp
            // 0x12345678, 2 digitals, print magnification 3
            w.Write((ushort)4); w.Write((ushort)8); w.Write((byte)0); w.Write((ushort)0); w.Write((byte)0); w.Write((byte)0);
            // The timestamp is stored as two words, low word 0x5678 here and high word 0x1234 in
            // the next row, and reads back as 0x12345678.
            w.Write((ushort)0x5678); w.Write((byte)0); w.Write((byte)0); w.Write((byte)0); w.Write((byte)0);
            // Digitals count 2, then the timestamp's high word, then print magnification 3.
            w.Write((ushort)2); w.Write((ushort)0x1234); w.Write((ushort)3); w.Write((ushort)0); w.Write((ushort)0);
            // The 7 in this row reads back as configuration_info.options.
            w.Write((byte)1); w.Write((byte)2); w.Write((ushort)7); w.Write((ushort)0); w.Write((ushort)0);
            // Two 50-byte digital input records in group 0x11, with masks running down from the
            // top bit: 0x8000 for the first input and 0x4000 for the second.
            for (int d = 0; d < 2; d++)
            {
                w.Write((ushort)0x11); w.Write((ushort)(0x8000 >> d)); w.Write((ushort)1); w.Write((ushort)1); w.Write((ushort)0);
                Text(w, "Brk" + (d + 1), 10); Text(w, "Breaker " + (d + 1), 30);
            }
            // A trailing word after the last digital record; the byte-for-byte save comparison
            // passes only if the reader keeps it and writes it back.
            w.Write(0x0BADBEEF);
            return ms.ToArray();
        }

        [Fact]
        public void ScfIsReadSavedUnchangedAndWritesWhatIsSet()
        {
            File.WriteAllBytes(PathOf("a.scf"), MakeScf());
            SCF_File scf = new SCF_File(PathOf("a.scf"));
            Assert.True(scf.is_valid);
            SCF_ChannelDefinition va = scf.GetSignalByChannelNumber(1);
            // All of the analog's decoded fields are compared in one array: 0x0105 with 1200 gives
            // "1200:5" and shift 1, and the byte 0x15 gives phase 'A', signal type 4 and group 1.
            Assert.Equal(new object[] { "Bus A", "VA", "kV", "1200:5", (byte)1, 0.04f, 2, 'A', 4, 1 },
                new object[] { va.identifier, va.graph_label, va.graph_units, va.ctpt_ratio, va.decimal_shift, va.secondary_calibration, va.iv_pair, va.phase_char, va.signal_type, va.group_number });
            // The analog sits at table position 1 and is found at collection order index 2.
            Assert.Same(va, scf.GetSignalByCollectionOrderIndex(2));
            // The same instance is also reached by signal type, IV pair and phase, and by signal
            // type, group and phase.
            Assert.Same(va, scf.GetSignalByIVPairAndPhase(4, 2, 'A'));
            Assert.Same(va, scf.GetSignalByGroupAndPhase(4, 1, 'A'));
            Assert.Single(scf.analog_signals);
            Assert.Equal(0x11, scf.digital_groups.Single().channel_id);
            // the program's dispatch lines follow the collection order
            Assert.Equal(new[] { 0x11, 1 }, scf.GetSignalListForProgram(0, true).Select(s => (int)s.channel_id));
            Assert.Equal(new[] { 0, 1 }, scf.GetSignalListForProgram(0, true).Select(s => s.dispatch_list_index));
            Assert.Equal(new[] { 2, 960, 60, 5760 }, new[] { scf.collection_info.channel_count, scf.collection_info.output_rate, scf.collection_info.line_frequency, scf.collection_info.input_rate }.Select(x => (int)x));
            Assert.Equal(0x12345678u, scf.configuration_info.timestamp);
            Assert.True(scf.configuration_info.irigb_inverted);
            Assert.Equal(new[] { 4, 8, 2, 3, 7 }, new[] { scf.configuration_info.irigb_offset, scf.configuration_info.irigb_mask, scf.configuration_info.digitals_count, scf.configuration_info.print_magnification, scf.configuration_info.options }.Select(x => (int)x));
            Assert.Equal(new object[] { 1, 2, (ushort)1, (byte)3, 1.5f, 2.0f }, new object[] { (int)scf.graphs[0].trace_count, (int)scf.graphs[0].magnification, scf.graphs[0].traces[0].channel_id, scf.graphs[0].traces[0].color, scf.graphs[0].traces[0].height, scf.graphs[0].traces[0].scale });
            // Lookup by group id and mask: 0x4000 selects the second record, which reports channel
            // number 2.
            Assert.Equal("Breaker 2", scf.GetDiscreteDigitalInput(0x11, 0x4000).identifier);
            Assert.Equal(2, scf.GetDiscreteDigitalInput(0x11, 0x4000).channel_number);
            Assert.Equal("1 : On", scf.GetDiscreteDigitalInput(1).normal_state_string);
            Assert.Equal(2, scf.GetDiscreteDigitalInputs(0x11).Count);

            // Saving an unmodified file must reproduce the generated image exactly, padding and
            // unused slots included.
            scf.Save(PathOf("b.scf"));
            Assert.Equal(MakeScf(), File.ReadAllBytes(PathOf("b.scf")));

            // what is set through the wrappers, or straight into scf_binary, is what is saved
            scf.collection_info.output_rate = 1920;
            // A value set through the collection_info wrapper and one set directly in scf_binary
            // both have to reach the saved bytes.
            scf.scf_binary.collection_info.line_frequency = 50;
            scf.configuration_info.timestamp = 7;
            va.identifier = "Bus B";
            scf.digital_inputs[1].identifier = "Tripped";
            scf.Save(PathOf("c.scf"));
            // The reload goes through the stream constructor; digital input 2 is the record
            // renamed through the zero-based digital_inputs[1].
            SCF_File again = new SCF_File(new MemoryStream(File.ReadAllBytes(PathOf("c.scf"))));
            Assert.Equal(new object[] { (ushort)1920, (ushort)50, 7u, "Bus B", "Tripped" },
                new object[] { again.collection_info.output_rate, again.collection_info.line_frequency, again.configuration_info.timestamp, again.GetSignalByChannelID(1).identifier, again.GetDiscreteDigitalInput(2).identifier });
        }

        [Fact]
        public void NewScfAndTcfHoldTheDefaultLayoutAndReadBack()
        {
            // The argument is the number of analogs: 32 gives 32 analog signals here and two
            // boards in the TCF.
            SCF_File scf = new SCF_File(32);
            TCF_File tcf = new TCF_File(32);
            Assert.Equal(2, tcf.boards);
            Assert.True(tcf.programs[0].is_fault && tcf.programs[1].is_fault && tcf.programs[2].is_empty);
            Assert.Equal(32, scf.analog_signals.Count);
            // Each board gets two digital groups of 16 inputs, 0x11/0x12 on board 0 and 0x31/0x32
            // on board 1, making 64 inputs.
            Assert.Equal(new[] { 0x11, 0x12, 0x31, 0x32 }, scf.digital_groups.Select(g => (int)g.channel_id));
            Assert.Equal(64, scf.digital_inputs.Count);
            // 38 is the 32 analogs and 4 groups plus 2 further entries.
            Assert.Equal(38, scf.collection_info.channel_count);
            // channel 17 is board 1's first analog; each board collects from its third analog on,
            // so that with analog 2 at scan position 1 (+2) the list runs from analog 1 to the counter
            Assert.Equal(0x21, scf.GetSignalByChannelNumber(17).channel_id);
            Assert.Equal(36, scf.GetSignalByChannelNumber(17).collection_order_index);
            List<SCF_ChannelDefinition> board1 = scf.GetSignalListForProgram(1, true);
            // Board 1's list begins with its third analog, 0x23, and slot 18 holds its second,
            // 0x22.
            Assert.Equal(new[] { 0x23, 0x22 }, new[] { board1[0].channel_id, board1[18].channel_id }.Select(id => (int)id));
            // Input 17 is the first of the second group, so its mask starts again at 0x8000.
            Assert.Equal(0x8000, scf.GetDiscreteDigitalInput(17).input_mask);

            scf.Save(PathOf("n.scf"));
            tcf.Save(PathOf("n.tcf"));
            SCF_File scf2 = new SCF_File(PathOf("n.scf"));
            TCF_File tcf2 = new TCF_File(PathOf("n.tcf"));
            Assert.True(scf2.is_valid && tcf2.is_valid && tcf2.is_crc_valid);
            // The generated layouts are compared after save and reload by identifier and
            // collection order, not byte for byte.
            Assert.Equal(scf.signals.Select(s => s.identifier + s.collection_order_index), scf2.signals.Select(s => s.identifier + s.collection_order_index));
            Assert.Equal(scf.digital_inputs.Select(d => d.graph_label + d.input_mask), scf2.digital_inputs.Select(d => d.graph_label + d.input_mask));
            Assert.Equal(2, tcf2.boards);
        }

        /// <summary>
        /// PolyEdit's UndoScanOrder on a DCM program: byte e scans the analog its high nibble
        /// names (AnaTranslate) after the digital that byte e + 1's low 2 bits name (DigTranslate;
        /// byte 0's before the last analog); a low nibble of 9 ends the program. Its words
        /// (WordsScanned of them), turned to start after word 19, are the board's dispatch entries.
        /// </summary>
        private static List<int> ScanOrder(byte[] dcm)
        {
            // ana maps a high nibble to an analog word from 1 to 16; dig maps the low 2 bits to
            // digital word 18, 19 or 17, and the value 3 maps to 0, meaning no digital.
            int[] ana = { 2, 10, 6, 14, 4, 12, 8, 16, 1, 9, 5, 13, 3, 11, 7, 15 }, dig = { 18, 19, 17, 0 };
            int bottom = 0;
            // bottom ends one past the first byte whose low nibble is 9, and it stops at 16 bytes
            // at most; a terminator at byte 14, for example, gives bottom 15 and 15 passes.
            while (bottom < 16 && (dcm[bottom++] & 15) != 9) { }
            List<int> scan = new List<int>();
            for (int e = 0; e < bottom; e++)
            {
                // The last byte takes its digital from byte 0, wrapping around; a 0 from dig adds
                // no word.
                int digital = dig[dcm[e + 1 == bottom ? 0 : e + 1] & 3];
                if (digital > 0) scan.Add(digital);
                scan.Add(ana[dcm[e] >> 4]);
            }
            // If 19 is absent, IndexOf returns -1, start becomes 0 and the list comes back
            // unrotated.
            int start = scan.IndexOf(19) + 1;
            return scan.Skip(start).Concat(scan.Take(start)).ToList();
        }

        [Fact]
        public void NewTcfScansEachBoardSoThatEachEntryIsTheWordOfTheChannelNewScfDispatchesThere()
        {
            SCF_File scf = new SCF_File(48);
            // The TCF is saved and reloaded, so the scan check runs on the bytes the file holds.
            new TCF_File(48).Save(PathOf("n.tcf"));
            TCF_File tcf = new TCF_File(PathOf("n.tcf"));
            for (int b = 0; b < 4; b++)
            {
                List<SCF_ChannelDefinition> lines = scf.GetSignalListForProgram(b, true);
                List<int> scan = ScanOrder(tcf.programs[b].dcm_program);
                Assert.Equal(15, scan.Count);
                // channel_id & 31 folds each board's ids onto the scan words: analogs 1 to 16 and
                // groups 17 and 18 (0x31 & 31 = 17). Each dispatch slot must therefore hold its
                // own signal's word.
                Assert.Equal(lines.Select(s => s.channel_id & 31), lines.Select(s => scan[s.dispatch_list_index]));
            }
            // PolyEdit finds program 0's DPM address among its DSP addresses, and divides the scan
            // rate by its pack factor
            Assert.Equal(0x71, tcf.programs[0].program.dpm_address_high);
            Assert.Equal(1, tcf.programs[0].program.union[2]);
        }

        [Fact]
        public void CcfBuiltAsTheExportsDoReadsBackIntoItsCalculationLists()
        {
            SCF_File scf = new SCF_File(16);
            SCF_ChannelDefinition a = scf.GetSignalByCollectionOrderIndex(1);
            SCF_ChannelDefinition group = scf.digital_groups[0];
            // The last two arguments read back as input_rate 960 and output_rate 60; Clear empties
            // the calculation lists before any are added.
            CCF_File ccf = new CCF_File(16, 64, 2, 960, 60);
            ccf.Clear();
            ccf.AddKeyParameter(0, 255, 16, "key word", "");
            SCF_ChannelDefinition phasor = new SCF_ChannelDefinition(a) { identifier = "R-Bus" };
            // Ids 0x01xx, 0x03xx, 0x04xx and 0x05xx come back in phasor_list, frequency_list,
            // dc_list and event_list respectively.
            phasor.calc_and_ivpair += 64;
            ccf.AddCalculation(1, 0x0101, phasor);
            phasor.identifier = "I-Bus";
            // The renamed definition is added under 0x0181, with bit 128 set; it is found by that
            // id but is left out of phasor_list, which holds only R-Bus.
            ccf.AddCalculation(2, 0x0101 | 128, phasor);
            SCF_ChannelDefinition frequency = new SCF_ChannelDefinition(a);
            frequency.calc_and_ivpair += 0x80;
            ccf.AddCalculation(3, 0x0301, frequency);
            ccf.AddCalculation(4, 0x0401, new SCF_ChannelDefinition(a));
            // The event id's low byte is the group's collection order index.
            ushort event_id = (ushort)(0x0500 | group.collection_order_index);
            ccf.AddCalculation(5, event_id, new SCF_ChannelDefinition(group) { identifier = "E-Breakers" });
            // The group's discrete inputs are attached under the event id; on reading they are
            // listed under both event_id and event_id | 128, so input 1 appears twice.
            ccf.AddDiscreteDigitals(event_id, scf.GetDiscreteDigitalInputs(group.channel_id));
            ccf.Save(PathOf("a.ccf"));

            CCF_File read = new CCF_File(PathOf("a.ccf"));
            Assert.True(read.is_valid);
            Assert.Equal(5, read.configuration_info.scf_type);
            Assert.Equal(new object[] { (ushort)960, (ushort)60 }, new object[] { read.collection_info.input_rate, read.collection_info.output_rate });
            Assert.Equal(new[] { "R-Bus" }, read.phasor_list.Select(s => s.identifier));
            Assert.Equal(new[] { 0x0301 }, read.frequency_list.Select(s => (int)s.channel_id));
            Assert.Equal(new[] { 0x0401 }, read.dc_list.Select(s => (int)s.channel_id));
            Assert.Equal(new[] { "E-Breakers" }, read.event_list.Select(s => s.identifier));
            Assert.Equal("I-Bus", read.GetSignalByChannelID(0x0181).identifier);
            // dmaOrder turns the CCF signal at index 1 back into the SCF collection order index it
            // was copied from.
            Assert.Same(a, scf.GetSignalByCollectionOrderIndex(read.GetSignalByCollectionOrderIndex(1).dmaOrder()));
            Assert.Equal(new[] { "Digital Input 1", "Digital Input 1" }, read.digital_inputs.Where(d => d.input_mask == 0x8000).Select(d => d.identifier));
            Assert.Equal(new[] { event_id, (ushort)(event_id | 128) }, read.digital_inputs.Select(d => d.channel_id).Distinct());
        }

        [Fact]
        public void TcfCrcIsCrc16XmodemOfItsBytes()
        {
            // The CRC shifts the bytes in, so zeros then "123456789" and two zero bytes give
            // CRC-16/XMODEM of "123456789": its published check value, 0x31C3.
            byte[] b = new byte[8192];
            // Bytes 8179 to 8187 are the last data before zeros at 8188 and 8189; the CRC is
            // stored low byte first in 8190 and 8191.
            Encoding.ASCII.GetBytes("123456789").CopyTo(b, 8179);
            b[8190] = 0xC3; b[8191] = 0x31;
            File.WriteAllBytes(PathOf("check.tcf"), b);
            Assert.True(new TCF_File(PathOf("check.tcf")).is_crc_valid);
        }

        // A TCF with fault programs 0 and 1, a continuous program 2, and a filled recorder block.
        private static byte[] MakeTcf()
        {
            // An 8192-byte image with program blocks 1152 bytes apart from offset 0, the recorder
            // block at 8064, and the CRC in the last two bytes.
            byte[] b = new byte[8192];
            // The stored fault counts are one above the values read: 3, 4, 5 and 6 read as 2, 3, 4
            // and 5.
            new byte[] { 3, 4, 5, 6, 3, 7 }.CopyTo(b, 0);       // pre, post, min, max fault (plus 1), boards, cminus1
            b[24] = 0x20;                                         // slowdown: 4 bit-reversed
            b[25] = 1; b[1152 + 25] = 1; b[2 * 1152 + 25] = 5;     // program types
            b[30] = 100;                                          // hardware divisor
            // Three bytes low byte first: 0xB71B00 is 12,000,000, and the DSP speed below,
            // 0xF42400, is 16,000,000.
            new byte[] { 0x00, 0x1B, 0xB7 }.CopyTo(b, 1152 + 29); // bus clock 12,000,000
            new byte[] { 0x00, 0x24, 0xF4 }.CopyTo(b, 2304 + 29); // DSP speed 16,000,000
            BinaryWriter w = new BinaryWriter(new MemoryStream(b));
            // 7808 + 256 = 8064; the block written here runs 126 bytes and ends at 8190, where the
            // CRC starts.
            w.Seek(7808 + 256, SeekOrigin.Begin);
            // Timestamp, sample clock rate (scan_rate reports this while it is nonzero), cable
            // delay, glitch filter and a signed IRIG-B out shift.
            w.Write(0x5F5E1000u); w.Write((ushort)5760); w.Write((ushort)12); w.Write((ushort)80); w.Write(-200);
            w.Write(new byte[10]);
            w.Write((byte)0x03);        // IRIG-B and mass storage alarms inhibited
            w.Write((byte)0x22);        // dial out until Master1 is reached, fast IRIG-B
            w.Write((byte)0x3C);        // COM1 9600, COM2 38400
            // A pad byte, then memory limit 40 and overwrite mask 770.
            w.Write((byte)0); w.Write((ushort)40); w.Write((ushort)770);
            Text(w, "SUBSTATION 1", 32); Text(w, "R1", 4); Text(w, "ATDT5/ATZ\r", 50);
            w.Write((byte)(0x20 | 0x18 | 0x04));  // US Robotics on COM3 at 57600
            w.Write((byte)0); w.Write((short)0);
            // IRIG-B offset 6 and mask 4, then a signed word in bytes 8188 and 8189, the two bytes
            // the CRC is xored with.
            w.Write((byte)6); w.Write((byte)4); w.Write((short)-3840);
            b[8190] = 0x6B; b[8191] = 0x58;      // CRC: XMODEM's of bytes 0-8187, xor bytes 8188-8189
            return b;
        }

        [Fact]
        public void TcfIsReadSavedUnchangedAndWritesWhatIsSet()
        {
            File.WriteAllBytes(PathOf("a.tcf"), MakeTcf());
            TCF_File tcf = new TCF_File(PathOf("a.tcf"));
            Assert.True(tcf.is_valid && tcf.is_crc_valid);
            // The bit-reversed slowdown 0x20 (00100000) reads as software_divisor 4 (00000100).
            Assert.Equal(new[] { 3, 2, 3, 4, 5, 7, 4, 100 }, new[] { tcf.boards, tcf.prefault, tcf.postfault, tcf.minfault, tcf.maxfault, tcf.cminus1, tcf.software_divisor, tcf.hardware_divisor }.Select(x => (int)x));
            Assert.Equal(new[] { 12000000u, 16000000u }, new[] { tcf.bus_clock, tcf.dsp_speed });
            Assert.Equal(5760, tcf.scan_rate);                  // the sync clock's rate
            Assert.Equal(new[] { true, true, false, false }, new[] { tcf.programs[0].is_fault, tcf.programs[1].is_fault, tcf.programs[2].is_fault, tcf.programs[3].is_fault });
            Assert.True(tcf.programs[2].is_continuous && tcf.programs[3].is_empty && !tcf.programs[2].is_pmu);
            ref recorder_t r = ref tcf.recorder_info;
            Assert.Equal(new object[] { 0x5F5E1000u, "SUBSTATION 1", "R1", "ATDT5/ATZ\r", (ushort)5760, (ushort)12, (ushort)80, -200, (ushort)40, (ushort)770, (byte)6, (byte)4 },
                new object[] { r.timestamp, r.station_name, r.record_label, r.dial_string, r.scm_sample_clock_rate, r.scm_cable_delay, r.scm_glitch_filter, r.scm_irigb_out_shift, r.memory_limit, r.overwrite_mask, r.irigb_offset, r.irigb_mask });
            Assert.Equal(new object[] { 9600, 38400, "US Robotics Compatible", "Recorder COM3 (Internal)", 57600, "Master1 is reached" },
                new object[] { r.com1_port_speed, r.com2_port_speed, r.modem_type, r.modem_port, r.modem_port_speed, r.dial_out_until });
            Assert.Equal(new[] { false, true, true, false }, new[] { r.irigb_inverted, r.irigb_alarm_inhibit, r.mass_storage_alarm_inhibit, r.scm_odd_parity });

            tcf.Save(PathOf("b.tcf"));
            Assert.Equal(MakeTcf(), File.ReadAllBytes(PathOf("b.tcf")));

            // With the sample clock rate at zero, scan_rate falls back to bus clock / hardware
            // divisor / software divisor.
            tcf.recorder_info.scm_sample_clock_rate = 0;
            Assert.Equal(30000, tcf.scan_rate);                 // 12,000,000 / 100 / 4 on the bus
            tcf.recorder_info.SetDialOutUntil(0x30);
            // Only COM2 changes, yet COM1 still has to read 9600 after the reload, so the shared
            // speed byte must be updated rather than rebuilt.
            tcf.recorder_info.com2_port_speed = 115200;
            tcf.recorder_info.irigb_inverted = true;
            tcf.recorder_info.station_name = "NORTH";
            // 8 is 00001000, which is saved bit-reversed as 0x10; the check reads it at offset 24
            // of the second 1152-byte block.
            tcf.software_divisor = 8;
            tcf.programs[1].program.xseg[5] = 0xABCD;
            tcf.Save(PathOf("c.tcf"));
            TCF_File again = new TCF_File(PathOf("c.tcf"));
            // Saving recomputes the CRC, so the edited file still checks.
            Assert.True(again.is_crc_valid);
            Assert.Equal(new object[] { "Disabled", 115200, 9600, true, "NORTH", (byte)8, (ushort)0xABCD, (byte)0x10 },
                new object[] { again.recorder_info.dial_out_until, again.recorder_info.com2_port_speed, again.recorder_info.com1_port_speed, again.recorder_info.irigb_inverted, again.recorder_info.station_name, again.software_divisor, again.programs[1].program.xseg[5], File.ReadAllBytes(PathOf("c.tcf"))[1152 + 24] });
        }

        [Fact]
        public void TcfWithAWrongCrcIsReportedAsSuch()
        {
            byte[] b = MakeTcf();
            // One flipped bit clears is_crc_valid but leaves is_valid set, because structure and
            // checksum are reported separately.
            b[8100] ^= 0x01;    // a byte of the recorder block
            File.WriteAllBytes(PathOf("x.tcf"), b);
            TCF_File tcf = new TCF_File(PathOf("x.tcf"));
            Assert.True(tcf.is_valid);
            Assert.False(tcf.is_crc_valid);
        }

        [Fact]
        public void MissingOrShortFilesAreNotValid()
        {
            // The full image is 19457 bytes, so 19000 bytes stops inside the graph tables.
            File.WriteAllBytes(PathOf("short.scf"), MakeScf().Take(19000).ToArray());
            File.WriteAllBytes(PathOf("short.tcf"), MakeTcf().Take(8000).ToArray());
            // 8190 bytes keep every field except the CRC: the file still loads but cannot pass the
            // check.
            File.WriteAllBytes(PathOf("nocrc.tcf"), MakeTcf().Take(8190).ToArray());
            // A missing file gives is_valid false instead of throwing.
            Assert.False(new SCF_File(PathOf("none.scf")).is_valid);
            Assert.False(new SCF_File(PathOf("short.scf")).is_valid);
            Assert.False(new CCF_File(PathOf("none.ccf")).is_valid);
            Assert.False(new TCF_File(PathOf("none.tcf")).is_valid);
            Assert.False(new TCF_File(PathOf("short.tcf")).is_valid);
            TCF_File nocrc = new TCF_File(PathOf("nocrc.tcf"));
            Assert.True(nocrc.is_valid && !nocrc.is_crc_valid);
        }

        [Fact]
        public void CdcProgramExportedToTheTcfReadsBack()
        {
            TCF_File tcf = new TCF_File(16);
            // The board count is raised by one before the CDC program is built on program 1.
            tcf.boards++;
            CDC_Program cdc = new CDC_Program(tcf.programs[1]);
            cdc.cdc_dseg.NO_TO_XFER = 1;
            cdc.dispatch_in.Add(new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = 1024 });
            cdc.dispatch_in.Add(new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_no_data_out });
            cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sSplitTimeStamp, data_ptr = 16 });
            cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sPositive_Phasor, data_ptr = 1026 });
            cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.return_to_main });
            // Three null data entries, as many as there are dispatch_out actions.
            cdc.dispatch_data.AddRange(new object[] { null, null, null });
            // The dispatch lists are written into XSEG before Export places the program into tcf.
            cdc.WriteDispatchListsToXSEG();
            cdc.Export(tcf, 4);
            tcf.Save(PathOf("c.tcf"));

            TCF_File again = new TCF_File(PathOf("c.tcf"));
            Assert.True(again.programs[1].is_continuous);
            // The program is read back with rates 960 and 60. Of all the dispatch actions, only
            // the sPositive_Phasor call comes back as a calculation, and its data_ptr of 1026
            // resolves to collection order index 1.
            CDC_Program read = new CDC_Program(again.programs[1], 960, 60);
            Assert.True(read.valid);
            Assert.Equal(1, read.cdc_dseg.NO_TO_XFER);
            Assert.Equal(new[] { (int)cdc_subroutine_t.sPositive_Phasor }, read.calculations.Select(c => (int)c.action));
            Assert.Equal(1, read.calculations[0].collection_order_index);
        }
    }
}
