/*
 * Builds trigger files in memory, writes known words into a board program's xseg and dseg, and
 * checks what Fault_Program and PMU_Program read from them. Some tests go the other way: they set
 * values, compile or export, and build a fresh reader on the same record to confirm the values
 * survive. Each test starts from TCF_File(16), so program 0 is a fault board and every other word
 * starts at zero. The helpers Put and Bytes write raw words and dump a whole record.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System_Configuration_File;
using Trigger_Configuration_File;
using Xunit;

namespace DFR_Configuration_Editor.Tests
{
    /// <summary>
    /// Fault_Program and PMU_Program on TCF programs with known words. The expected values are
    /// what PolyEdit's trigger dialogs (Volts1Dialog, VOLTS3Dialog, AmpsDialog, DcVoltsx,
    /// EditDigitalTriggerInfoUserCtl, EditAnalogTriggerInfoUserCtl, EditDpmInfoUserCtl) make of
    /// the same words, at a scan rate of 6000, 60 Hz and a secondary calibration of 0.04 (125 V
    /// full scale).
    /// </summary>
    public class FaultProgramTests
    {
        /// <summary>
        /// Every Fault_Program here is built with this rate. The expected delays match word / Rate
        /// × 1000 ms, e.g. a word of 600 reads as 100 and 300 as 50.
        /// </summary>
        private const int Rate = 6000;
        /// <summary>
        /// Passed as the calibration argument to every level getter and setter, so levels are
        /// compared at this one calibration.
        /// </summary>
        private const double Cal = 0.04;

        /// <summary>
        /// Writes the words one after another from index at. The unchecked cast stores a negative
        /// int in 16-bit two's complement, so -41 lands as 65495. A run that passes the array's end
        /// throws.
        /// </summary>
        private static void Put(ushort[] x, int at, params int[] words)
        {
            for (int i = 0; i < words.Length; i++) x[at + i] = unchecked((ushort)words[i]);
        }

        /// <summary>
        /// Program 0 laid out as PolyEdit writes it: blocks from word 0, freq_data at 74, the list
        /// head at 86, entries 0-5 from 92 (VOLTS1, VOLTS3, AMPS1, DIGITAL, DC VOLTS, end of
        /// scan) and at 124 the head's address.
        /// </summary>
        private static TCF_File MakeFaultTcf()
        {
            // The 16-analog constructor gives one fault board with a zeroed xseg and dseg, so only
            // the words written below are nonzero.
            TCF_File tcf = new TCF_File(16);
            // A ref to the file's own record, and xseg is an array, so the writes through x land
            // in tcf_binary itself.
            ref program_t p = ref tcf.programs[0].program;
            ushort[] x = p.xseg;
            // Links elsewhere in this program are 1536 plus an xseg word index. For example, 1536
            // + 19 points at the block written here from word 19.
            Put(x, 0, 0xC087, 0, 0, 1092, 8192, 0, 0, 0, 0, 328, 300, 300, 1800, 1800, 600, 2048, 600, 600, 6144);
            Put(x, 19, 0xC08F, 0, 0, 0, 0, 0, 0, 0x400F, 60, 60, 0x51EA, 120, 120);
            Put(x, 50, 0xC097, 0, 0, 0x400F, 120, 120);
            Put(x, 56, 0xC040, 0x0001, 0, 0x8000, 0x4000, 0x2000, 600, 600);
            Put(x, 64, 0xC0A7, 0, 0, 0, 3277, 120, 120, 3277, 60, 60);
            Put(x, 74, 0xC087 - 3, 1536 + 1, 8192, 600, 600, 0, 0, 0, 0, 0x44E9, 600, 600);
            // Each six-word entry is a link to its block, 64000 plus the type, two zero words and
            // two values. This list head's type word 64013 carries 13, the type later passed to
            // SetFreqTrigger_Type.
            Put(x, 86, 1536 + 74, 64013, 0, 0, 12000, 12000);
            // The expected trigger types 87, 500, 347, 297, 362 and 0 are these type words minus
            // 64000. The end-of-scan entry's link points at word 124, which holds the head's
            // address, so the chain closes on itself.
            Put(x, 92, 1536 + 0, 64087, 0, 0, 12000, 12000, 1536 + 19, 64500, 0, 0, 6000, 6000,
                1536 + 50, 64347, 0, 0, 6000, 6000, 1536 + 56, 64297, 0, 0, 600, 600,
                1536 + 64, 64362, 0, 0, 65535, 65535, 1536 + 124, 64000, 1536 + 86);
            // Points the scan at entry 0, the VOLTS1 entry at word 92.
            p.gseg.disp_start = 1536 + 92;
            p.dseg.Crr = 31223; p.dseg.Cri = 58501; p.dseg.Crd = 5193; p.dseg.Cir = 481; p.dseg.Cii = 27403; p.dseg.Cid = 5529;
            p.dseg.COSLIM = 8192; p.dseg.Fshift = 2; p.dseg.Freq1 = 4123; p.dseg.Freq2 = 11510; p.dseg.Ffact = 109;
            // 65531 is -5 as a 16-bit signed word, the adc_offset this program is expected to
            // give.
            p.dseg.VUP = 1; p.dseg.VDN = 2; p.dseg.BIAS = 65531;
            return tcf;
        }

        /// <summary>
        /// Reads every kind of entry and the dseg from the hand-laid program and compares each with
        /// a fixed number.
        /// </summary>
        [Fact]
        public void FaultProgramGivesPolyEditsValuesOfTheWords()
        {
            Fault_Program fp = new Fault_Program(MakeFaultTcf().programs[0], Rate);

            Assert.Equal(new[] { 87, 500, 347, 297, 362, 0 }, Enumerable.Range(0, 6).Select(fp.GetTriggerType));
            // VOLTS1, entry 0
            Assert.Equal(2000, fp.GetOperationLimiter(0), 6);
            Assert.Equal(0.005, fp.GetVolts1_VoltageSmoothingTimeConstant(0), 4);
            Assert.Equal(62.5, fp.GetVolts1_DeadBandUpperLimit(0, Cal), 6);
            Assert.Equal(39.53, fp.GetVolts1_RateOfChangeTrigger(0, 60), 2);
            Assert.Equal(50, fp.GetVolts1_RecloseHoldOff(0), 6);
            Assert.Equal(100, fp.GetVolts1_RateOfChangeTriggerDelay(0), 6);
            Assert.Equal(100, fp.GetVolts1_Hysteresis(0), 6);
            Assert.Equal(31.25, fp.GetVolts1_UnderTrigger(0, Cal), 6);
            Assert.Equal(100, fp.GetVolts1_UnderTriggerDelay(0), 6);
            Assert.Equal(62.5, fp.GetVolts1_OverTrigger(0, Cal), 6);
            // VOLTS3, entry 1: floating levels
            Assert.Equal(62.5, fp.GetVolts3_ZeroSeqOverTrigger(1, Cal), 6);
            Assert.Equal(10, fp.GetVolts3_ZeroSeqOverTriggerDelay(1), 6);
            Assert.Equal(12.497, fp.GetVolts3_NegSeqOverTrigger(1, Cal), 3);
            Assert.Equal(20, fp.GetVolts3_NegSeqOverTriggerDelay(1), 6);
            // AMPS1, entry 2
            Assert.Equal(62.5, fp.GetAmps1_OverTrigger(2, Cal), 6);
            Assert.Equal(20, fp.GetAmps1_OverTriggerDelay(2), 6);
            // Entry 4's two value words are both 65535, which this getter reports as maximized.
            Assert.True(fp.GetOperationLimiterMaximized(4));
            // DIGITAL, entry 3
            Assert.Equal(new[] { "ON", "ON", "ON", "OFF" }, new[] {
                fp.GetDigital_ToAbnormal(3, 0x8000), fp.GetDigital_AnyChange(3, 0x4000),
                fp.GetDigital_WhileAbnormal(3, 0x2000), fp.GetDigital_AnyChange(3, 0x8000) });
            // The digital block's words 0x8000, 0x4000 and 0x2000 give the to-abnormal, any-change
            // and while-abnormal conditions one bit each, so any-change asked about 0x8000 reads
            // OFF.
            Assert.Equal(100, fp.GetDigital_WhileAbnormalTimer(3), 6);
            // DC VOLTS, entry 4: linear, the over level above the under one
            Assert.Equal(12.501, fp.GetVoltsDC_UnderTrigger(4, Cal), 3);
            Assert.Equal(25.002, fp.GetVoltsDC_OverTrigger(4, Cal), 3);
            // fault processor (dseg)
            Assert.Equal(new double[] { 1, 2, 50, 60, 0.05, -5, 2, 0.8 }, new double[] {
                fp.v_up, fp.v_down, fp.cos_limit, Math.Round(fp.base_frequency, 3), fp.frequency_smoothing,
                fp.adc_offset, fp.frequency_left_shift, fp.bandpass_q });
            // frequency trigger: on, reading the VOLTS1 channel
            Assert.True(fp.frequency_trigger_enabled);
            Assert.Equal(0, fp.GetFreqTrigger_DispatchListIndex());
            Assert.Equal(new double[] { 2000, 100, 2.5, 100, 0.25 }, new double[] {
                fp.GetFreqTrigger_OperationLimit(), fp.GetFreqTrigger_RecloseHoldOff(), fp.GetFreqTrigger_DeadBandLimit(1.0),
                fp.GetFreqTrigger_Delay(), Math.Round(fp.GetFreqTrigger_Deviation(), 3) });
        }

        /// <summary>
        /// PolyEdit's test files (003 tests/TestFiles.vb): the fault board collects VC (word 3),
        /// the counter (19), VA (1), a digital group (18) and IA (2); its list holds VOLTS1,
        /// DIGITAL, AMPS1, OFF-LOSE and the end of scan. The scan turned after word 19 puts the
        /// digital group at position 1, so ScreenLineToTriggerLine adds 3 and wraps by 5.
        /// </summary>
        [Fact]
        public void ChannelsReadTheEntriesPolyEditShowsForThem()
        {
            // Builds a system configuration image in memory: 128 records of 66 bytes, then a table
            // that repeats the ids, then zero padding.
            byte[] b = new byte[128 * 66 + 264 + 12 * 884 + 33];
            int[] ids = { 3, 19, 1, 18, 2 }, flags = { 1, 2, 1, 0, 1 };
            for (int i = 0; i < 128; i++)
            {
                // The five collected channels carry ids 3, 19, 1, 18 and 2, and every other record
                // is marked 0xFFFF.
                BitConverter.GetBytes((ushort)(i < 5 ? ids[i] : 0xFFFF)).CopyTo(b, i * 66);
                BitConverter.GetBytes((ushort)(i < 5 ? ids[i] : 0xFFFF)).CopyTo(b, 128 * 66 + 8 + 2 * i);
                if (i < 5) b[i * 66 + 2] = (byte)flags[i];
            }
            // The byte right after the 128 records is set to the five channels in use.
            b[128 * 66] = 5;
            SCF_File scf = new SCF_File(new MemoryStream(b));

            TCF_File tcf = new TCF_File(16);
            ushort[] x = tcf.programs[0].program.xseg;
            Put(x, 0, 0xC087, 0, 0, 1000, 0, 0, 0, 0, 0, 0, 60, 60, 0, 0, 0, 1000, 30, 30, 2000);     // VOLTS1
            Put(x, 19, 0xC048, 0, 0, 0, 0, 0, 60, 60, 0xC08F, 0, 0, 3000, 60, 60);               // DIGITAL, AMPS1
            Put(x, 33, 0xC084, 1536 + 1);                                                      // freq_data on VOLTS1
            // The entries here run VOLTS1 (0xFA57), DIGITAL (0xFB29), AMPS1 (0xFB5B) and OFF-LOSE
            // (0xFB10), which is two words only. The end-of-scan entry's link then points at word
            // 73, and word 73 holds the head's address.
            Put(x, 45, 1536 + 33, 0xFA0D, 0, 0, 60, 60, 1536, 0xFA57, 0, 0, 60, 60, 1536 + 19, 0xFB29, 0, 0, 60, 60,
                1536 + 27, 0xFB5B, 0, 0, 60, 60, 1536 + 33, 0xFB10, 1536 + 73, 0xFA00, 1536 + 45);
            // The scan starts at the VOLTS1 entry at word 51, not at the head at 45.
            tcf.programs[0].program.gseg.disp_start = 1536 + 51;
            Fault_Program fp = new Fault_Program(tcf.programs[0], Rate);

            Func<int, SCF_ChannelDefinition> channel = id => scf.GetSignalByChannelID(id);
            // VC OFF-LOSE, the counter the end of scan, VA VOLTS1, the group DIGITAL, IA AMPS1
            Assert.Equal(new[] { 272, 0, 87, 297, 347 }, ids.Select(id => fp.GetTriggerType(channel(id).dispatch_list_index)));
            // The delays follow the words at the 6000 rate: 30 reads as 5 ms and 60 as 10 ms.
            Assert.Equal(new double[] { 5, 10, 10 }, new double[] { fp.GetVolts1_UnderTriggerDelay(channel(1).dispatch_list_index),
                fp.GetDigital_WhileAbnormalTimer(channel(18).dispatch_list_index), fp.GetAmps1_OverTriggerDelay(channel(2).dispatch_list_index) });
            // freq_data's second word 1536 + 1 is expected to name list index 0, which is VA's id
            // 1 less one.
            Assert.Equal(channel(1).channel_id - 1, fp.GetFreqTrigger_DispatchListIndex());
        }

        /// <summary>
        /// Changes one level, compiles, and rereads the same record with a new reader.
        /// </summary>
        [Fact]
        public void CompiledProgramKeepsItsValues()
        {
            TCF_File tcf = MakeFaultTcf();
            Fault_Program before = new Fault_Program(tcf.programs[0], Rate);
            before.SetVolts1_OverTrigger(0, Cal, 100.0);
            before.CompileXSEG(-1);
            Fault_Program after = new Fault_Program(tcf.programs[0], Rate);

            Func<Fault_Program, double[]> values = f => new double[] {
                f.GetTriggerType(0), f.GetTriggerType(1), f.GetTriggerType(2), f.GetTriggerType(3), f.GetTriggerType(4), f.GetTriggerType(5),
                f.GetVolts1_OverTrigger(0, Cal), f.GetVolts1_UnderTrigger(0, Cal), f.GetVolts1_Hysteresis(0),
                f.GetVolts3_NegSeqOverTrigger(1, Cal), f.GetAmps1_OverTrigger(2, Cal), f.GetDigital_WhileAbnormalTimer(3),
                f.GetVoltsDC_OverTrigger(4, Cal), f.GetOperationLimiter(0), f.GetFreqTrigger_DispatchListIndex(), f.GetFreqTrigger_Delay() };
            // values(before) is evaluated after CompileXSEG, so it compares before's own state
            // with what a fresh reader makes of the compiled words.
            Assert.Equal(values(before), values(after));
            // Precision 1 leaves room for the level being quantised to a whole word.
            Assert.Equal(100.0, after.GetVolts1_OverTrigger(0, Cal), 1);
        }

        /// <summary>
        /// Starts from an empty fault program, so every word that is read back was written by
        /// CompileXSEG.
        /// </summary>
        [Fact]
        public void SetValuesCompileToWordsThatReadBack()
        {
            TCF_File tcf = new TCF_File(16);
            Fault_Program fp = new Fault_Program(tcf.programs[0], Rate);
            fp.v_up = 1; fp.v_down = 2; fp.base_frequency = 60; fp.bandpass_q = 0.8; fp.cos_limit = 25;
            fp.frequency_smoothing = 0.05; fp.frequency_left_shift = 2; fp.adc_offset = -5;

            fp.SetTriggerType(0, 297, 0x11);
            fp.SetOperationLimiter(0, 500);
            fp.SetDigital_WhileAbnormalTimer(0, 50);
            fp.SetDigital_AnyChange(0, 0x0400, true);
            fp.SetTriggerType(1, 87, 1);
            fp.SetOperationLimiter(1, 2000);
            fp.SetVolts1_VoltageSmoothingTimeConstant(1, 0.05);
            fp.SetVolts1_DeadBandUpperLimit(1, Cal, 30);
            fp.SetVolts1_Hysteresis(1, 50);
            fp.SetVolts1_RateOfChangeTrigger(1, 60, 10);
            fp.SetVolts1_RateOfChangeTriggerDelay(1, 100);
            fp.SetVolts1_UnderTrigger(1, Cal, 50);
            fp.SetVolts1_OverTrigger(1, Cal, 80);
            fp.SetVolts1_UnderTriggerDelay(1, 100);
            fp.SetTriggerType(2, 500, 2);
            fp.SetVolts3_NegSeqOverTrigger(2, Cal, 12.5);
            fp.SetVolts3_PosSeqUnderTrigger(2, Cal, 40);
            fp.SetVolts3_PosSeqOverTrigger(2, Cal, 90);
            fp.SetTriggerType(3, 496, 3);
            fp.SetPhaseC(3, 1, 2);
            fp.SetTriggerType(4, 362, 4);
            fp.SetVoltsDC_UnderTrigger(4, Cal, -20);
            fp.SetVoltsDC_OverTrigger(4, Cal, 30);
            fp.SetTriggerType(5, 504, 5);
            fp.SetAmps3_PosSeqOverTrigger(5, Cal, 3.5);
            fp.SetAmps3_ZeroSeqOverTriggerDelay(5, 50);
            fp.SetTriggerType(6, 203, 6);
            fp.SetVolts1X_OverTrigger(6, Cal, 70);
            fp.SetTriggerType(7, 508, 7);
            fp.SetVolts3X_ZeroSeqOverTrigger(7, Cal, 5);
            // line entries that no three phase block takes (0xFAF0, read as 240): phase B of a VOLTS1, phase C
            fp.SetTriggerType(8, 496, 8);
            fp.SetPhaseC(8, 2, 1);
            fp.SetTriggerType(9, 496, 9);
            fp.SetPhaseC(9, 3, 2);
            fp.SetFreqTrigger_Type(13, 1);
            fp.SetFreqTrigger_OperationLimit(1000);
            fp.SetFreqTrigger_Deviation(0.25);
            fp.SetFreqTrigger_DeadBandLimit(2.5, 1.0);
            // Compiles the entries and the frequency trigger set above into program 0's xseg of
            // the same file.
            fp.CompileXSEG(1);

            Fault_Program back = new Fault_Program(tcf.programs[0], Rate);
            Assert.Equal(new[] { 297, 87, 500, 496, 362, 504, 203, 508, 240, 240 }, Enumerable.Range(0, 10).Select(back.GetTriggerType));
            // Each value is rounded to two places, because the stored words hold them only to a
            // whole count.
            Assert.Equal(new double[] { 500, 50, 2000, 0.05, 30, 50, 10, 100, 50, 80, 100, 12.5, 40, 90, -20, 30, 3.5, 50, 70, 5 },
                new double[] {
                    back.GetOperationLimiter(0), back.GetDigital_WhileAbnormalTimer(0), back.GetOperationLimiter(1),
                    back.GetVolts1_VoltageSmoothingTimeConstant(1), back.GetVolts1_DeadBandUpperLimit(1, Cal), back.GetVolts1_Hysteresis(1),
                    back.GetVolts1_RateOfChangeTrigger(1, 60), back.GetVolts1_RateOfChangeTriggerDelay(1), back.GetVolts1_UnderTrigger(1, Cal),
                    back.GetVolts1_OverTrigger(1, Cal), back.GetVolts1_UnderTriggerDelay(1), back.GetVolts3_NegSeqOverTrigger(2, Cal),
                    back.GetVolts3_PosSeqUnderTrigger(2, Cal), back.GetVolts3_PosSeqOverTrigger(2, Cal), back.GetVoltsDC_UnderTrigger(4, Cal),
                    back.GetVoltsDC_OverTrigger(4, Cal), back.GetAmps3_PosSeqOverTrigger(5, Cal), back.GetAmps3_ZeroSeqOverTriggerDelay(5),
                    back.GetVolts1X_OverTrigger(6, Cal), back.GetVolts3X_ZeroSeqOverTrigger(7, Cal) }.Select(v => Math.Round(v, 2)));
            // Only the 0x0400 bit was set, so its neighbour 0x0800 stays OFF.
            Assert.Equal(new[] { "ON", "OFF" }, new[] { back.GetDigital_AnyChange(0, 0x0400), back.GetDigital_AnyChange(0, 0x0800) });
            Assert.Equal(new double[] { 1, 2, 60, 0.8, 25, 0.05, 2, -5 }, new double[] {
                back.v_up, back.v_down, Math.Round(back.base_frequency, 2), back.bandpass_q, Math.Round(back.cos_limit),
                Math.Round(back.frequency_smoothing, 2), back.frequency_left_shift, back.adc_offset });
            Assert.True(back.frequency_trigger_enabled);
            Assert.Equal(0, back.GetFreqTrigger_DispatchListIndex());   // entry 1, analog 1 of the board
            Assert.Equal(new double[] { 1000, 0.25, 2.5 }, new double[] {
                back.GetFreqTrigger_OperationLimit(), Math.Round(back.GetFreqTrigger_Deviation(), 2), Math.Round(back.GetFreqTrigger_DeadBandLimit(1.0), 1) });

            // the phase A line entry reads phase A of the VOLTS3 block (5 words in)
            ushort[] x = tcf.programs[0].program.xseg;
            // FindIndex takes the first word equal to each type, and one less gives that entry's
            // link word. If a type were missing, the index would be -2 and the access would throw.
            int line = Array.FindIndex(x, w => w == 64496) - 1, volts3 = Array.FindIndex(x, w => w == 64500) - 1;
            Assert.Equal(x[volts3] + 5, x[line]);
        }

        /// <summary>
        /// Marshals a record into its raw bytes, so two records can be compared byte for byte.
        /// </summary>
        private static byte[] Bytes(program_t p)
        {
            int nb = Marshal.SizeOf<program_t>();
            IntPtr ptr = Marshal.AllocHGlobal(nb);
            Marshal.StructureToPtr(p, ptr, false);
            byte[] b = new byte[nb];
            Marshal.Copy(ptr, b, 0, nb);
            Marshal.FreeHGlobal(ptr);
            return b;
        }

        /// <summary>
        /// Reads a hand-written PMU record, then checks that exporting it changes no byte.
        /// </summary>
        [Fact]
        public void PmuProgramIsReadAndExportedUnchanged()
        {
            TCF_File tcf = new TCF_File(16);
            ref program_t p = ref tcf.programs[1].program;
            p.prog_type = ProgType.PMU;
            // 0x02 & 0x07 is 2, and baud_rates[2] is 115200.
            p.dcm_prog[3] = 0x02;                                  // 115200 baud
            // scan width 3 in the second byte; records of 6 words from word 2: an output analog,
            // an analog not sent, a digital event
            Put(p.xseg, 0, 0x0300, 0x0005, 7, 1, 8192, 4096, -41, 1746, 2, 0, 4096, 4100, 12, -873, 0x8011, 0, 0xFFFF, 0xFFFF);
            // pmu_dseg_t words 3 (uPower), 6 (POWERSCALE), 8 (FREQ_HOLD_OFF), 10 (phasor rate)
            p.dseg.ALL_ONES = 1; p.dseg.Crd = 1; p.dseg.Cii = 9; p.dseg.seq0 = 960;

            // The constructor walks the first three records: record 0 has options 1 and becomes an
            // analog signal, record 1 has options 0 and becomes an unused channel, and 0x8011 has
            // the event bit set, so it is skipped.
            PMU_Program pmu = new PMU_Program(tcf.programs[1]);
            Assert.Equal(115200, pmu.baud_rate);
            // POWERSCALE holds 1, and the getter adds two.
            Assert.Equal(3, pmu.power_scale);
            // FREQ_HOLD_OFF 9 at a phasor rate of 960 gives (1 + 9) / 960 ≈ 0.0104 s.
            Assert.Equal(0.0104, pmu.frequency_hold_off, 4);
            PMU_Analog_Signal a = Assert.Single(pmu.analog_signals);
            Assert.Equal(new int[] { 1, 1, 8192, 4096, -41, 1746 }, new int[] { a.channel_index, a.options, a.time_delay, a.adc_scale, a.adc_offset, a.angle_base });
            PMU_Unused_Channel u = Assert.Single(pmu.unused_channels);
            Assert.Equal(new int[] { 2, 4096, 12, -873 }, new int[] { u.channel_index, u.time_delay, u.adc_offset, u.angle_base });

            // A fresh file's program 1 is overwritten by Export. Equal bytes then show that the
            // pmu_program_t and program_t conversion loses nothing.
            TCF_File copy = new TCF_File(16);
            pmu.Export(copy.programs);
            Assert.Equal(Bytes(tcf.programs[1].program), Bytes(copy.programs[1].program));
        }

        [Fact]
        public void NewPmuProgramReadsBackWhatIsSet()
        {
            TCF_File tcf = new TCF_File(16);
            // pmu.program is a marshalled copy of the record, so prog_type and everything else set
            // below reach the file only through Export.
            PMU_Program pmu = new PMU_Program(tcf.programs[1], 38);
            pmu.program.prog_type = ProgType.PMU;
            // The rates are set before the time constants, because FromTC divides by them and
            // stores 0 while a rate is 0.
            pmu.baud_rate = 57600; pmu.sample_rate = 5760; pmu.phasor_rate = 960;
            // Worked through at 5760 and 960: 0.04 s stores 142 and reads back 0.04006; 200 ms
            // stores 171 and reads back 199.6; 0.35 s stores 0.35 × 960 - 1 = 335 hold-off counts.
            pmu.direct_current_tc = 0.04; pmu.power_tc = 200; pmu.frequency_tc = 0.04; pmu.frequency_hold_off = 0.35;
            // Stored as TIME_SHIFT 15 - 10 = 5, which the getter turns back into 10.
            pmu.irigb_bit = 10;
            // Collection order 2 selects record index 1, and its analog reads back with
            // channel_index 2.
            SCF_ChannelDefinition va = new SCF_ChannelDefinition(new channel_t[1], 0) { collection_order_index = 2 };
            // The stored words are 0.5 × 4096 = 2048, 1.25 × 4096 = 5120, round(-10 × 4096 / 1000)
            // = -41 and round(12.3 × 174.532925 + 0.5) = 2147.
            pmu.SetADC(va, 0.5, 1.25, -10, 12.3);
            pmu.SetOutputOption(va, 1);
            // Options are ORed, so 1 and 48 give the 49 expected below.
            pmu.SetOutputOption(va, 48);
            pmu.Export(tcf.programs);

            // Reads the file's record afresh, so it sees only what Export wrote.
            PMU_Program back = new PMU_Program(tcf.programs[1]);
            Assert.Equal(new double[] { 57600, 0.04, 200, 0.04, 0.35, 10 }, new double[] {
                back.baud_rate, Math.Round(back.direct_current_tc, 3), Math.Round(back.power_tc), Math.Round(back.frequency_tc, 3),
                Math.Round(back.frequency_hold_off, 3), back.irigb_bit });
            PMU_Analog_Signal a = Assert.Single(back.analog_signals);
            // the model's own conversions (DFRconfig: / 4096, 1000 × / 4096, (angle - 0.5) / 174.532925)
            Assert.Equal(new double[] { 2, 49, 0.5, 1.25, -10, 12.3 }, new double[] {
                a.channel_index, a.options, a.time_delay / 4096.0, a.adc_scale / 4096.0,
                Math.Round(1000.0 * a.adc_offset / 4096.0), Math.Round((a.angle_base - 0.5) / 174.532925, 2) });
        }
    }
}
