/*
 * Drives the editor's Import, Save As, Open, Export and Compare commands end to end against files
 * in a temporary directory for each test instance. Legacy builds an SCF/TCF pair in code and saves
 * it, and Do sets the path the next file dialog returns before running a command. Each test then
 * checks the view models, the DFRconfig built by SaveConfig, or exported legacy files read back
 * from disk. MessageBox.Shown is static, so it is cleared before an assertion that must see only
 * the messages from the step just run.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using Microsoft.Win32;
using System_Configuration_File;
using Trigger_Configuration_File;
using Xunit;

namespace DFR_Configuration_Editor.Tests
{
    /// <summary>
    /// Import, Save As, Open, Export and Compare with legacy files through MainWindowViewModel's
    /// commands, on legacy pairs made from scratch and on a New configuration.
    /// </summary>
    public class ImportExportTests : IDisposable
    {
        /// <summary>
        /// A new GUID for each instance keeps this instance's files apart from any other run; the
        /// "N" format gives 32 hex digits with no dashes.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "dfr-io-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// xUnit builds a new instance for each fact, so each test gets its own editor.
        /// </summary>
        readonly MainWindowViewModel editor = new MainWindowViewModel();

        /// <summary>
        /// Shown is static and tests run one after another, so a message left by an earlier test
        /// would break the exact-match assertions on Shown.
        /// </summary>
        public ImportExportTests() { Directory.CreateDirectory(dir); MessageBox.Shown.Clear(); }
        /// <summary>
        /// The recursive delete removes every SCF, TCF and DFRconfig written during the test, along
        /// with the directory itself.
        /// </summary>
        public void Dispose() { Directory.Delete(dir, true); }

        /// <summary>
        /// A legacy pair as PolyEdit reads it, n analogs (16 or 32) on one fault board per 16,
        /// scanned in SCF_File(n)'s order: VOLTS1 on channels 1, 15 and 27 (120 V full scale),
        /// AMPS1 on 2 and 14 (10 A), each board's frequency trigger on its channel in freq with a
        /// dead band of 20 V, IRIG-B on input 32 not inverted (rate -5760), bus clock 9,216,000 /
        /// 80 / 20 = 5760 scans/s, buffers 1, 2, 3 and 9 (bytes 2, 3, 4, 10), 50 Hz, station North
        /// Yard; memory, overwrite, port and dial settings other than New's.
        /// </summary>
        void Legacy(string name, int n, params int[] freq)
        {
            // The SCF and the TCF are both sized for n analogs, so the channel list and the
            // boards' programs describe the same recorder.
            SCF_File scf = new SCF_File(n);
            TCF_File tcf = new TCF_File(n);
            // The chained assignment writes the same timestamp into both files.
            scf.configuration_info.timestamp = tcf.recorder_info.timestamp = 1700000000u;
            // The two divisors are applied to the bus clock in turn, and the result has to agree
            // with output_rate on the next line.
            tcf.bus_clock = 9216000; tcf.hardware_divisor = 80; tcf.software_divisor = 20; tcf.dsp_speed = 16000000;
            scf.collection_info.output_rate = 5760;
            scf.collection_info.line_frequency = 50;
            scf.configuration_info.irigb_inverted = false;
            // The offset is twice the position of entry 0x12 in collection_order. It is stored as
            // a ushort in the SCF and narrowed to a byte for the TCF.
            tcf.recorder_info.irigb_offset = (byte)(scf.configuration_info.irigb_offset = (ushort)(2 * Array.IndexOf(scf.collection_info.collection_order, (ushort)0x12)));
            tcf.recorder_info.irigb_mask = (byte)(scf.configuration_info.irigb_mask = 1);
            // Only the first tcf.boards program entries are wrapped, one Fault_Program for each
            // board, all at 5760 scans/s.
            Fault_Program[] programs = tcf.programs.Take(tcf.boards).Select(p => new Fault_Program(p, 5760)).ToArray();
            // source[b] is the dispatch index of the channel that drives board b's frequency
            // trigger; a board without such a channel keeps 0.
            int[] source = new int[programs.Length];
            foreach (Fault_Program fp in programs)
            {
                fp.base_frequency = 60; fp.bandpass_q = 0.8; fp.cos_limit = 25; fp.v_up = 1; fp.v_down = 2;
                fp.frequency_smoothing = 0.05; fp.frequency_left_shift = 2;
            }
            // Counters and unused signals get no trigger. Digital signals take the loop with c =
            // 0, so none of the analog channel tests below match them.
            foreach (SCF_ChannelDefinition ch in scf.signals.Where(s => s.is_used && !s.is_counter))
            {
                Fault_Program fp = programs[ch.program_index];
                // i is the channel's slot in its own board's dispatch list, which is the index the
                // Set… calls take.
                int i = ch.dispatch_list_index, c = ch.is_analog ? ch.channel_number : 0;
                bool volts = c == 1 || c == 15 || c == 27, amps = c == 2 || c == 14;
                // A volts channel scales by 5/120, so 120 V × 5/120 = 5 (channel 27 gets about
                // 0.0417). Amps channels get 0.5 and any other analog gets 1.
                float cal = volts ? 5f / 120 : amps ? 0.5f : 1f;
                if (ch.is_analog) ch.secondary_calibration = ch.primary_calibration = cal;
                if (volts) ch.signal_type = SCF_ChannelDefinition.PowerFlagBits.VoltsPN;
                // Digital, volts, amps and other analog channels each get their own trigger type
                // code, tied to the channel id.
                fp.SetTriggerType(i, ch.is_digital ? 297 : volts ? 87 : amps ? 347 : 272, ch.channel_id);
                // Digital (c = 0), volts and amps channels get an operation limit of 1000, and the
                // other analogs get 0.
                fp.SetOperationLimiter(i, c == 0 || volts || amps ? 1000 : 0);
                if (ch.is_digital) fp.SetDigital_WhileAbnormalTimer(i, 100);
                // The amps over-trigger level of 8 is passed with the channel's calibration; its
                // delay is 20.
                if (amps) { fp.SetAmps1_OverTrigger(i, cal, 8); fp.SetAmps1_OverTriggerDelay(i, 20); }
                if (volts)
                {
                    fp.SetVolts1_DeadBandUpperLimit(i, cal, 20); fp.SetVolts1_UnderTrigger(i, cal, 100);
                    fp.SetVolts1_OverTrigger(i, cal, 130); fp.SetVolts1_UnderTriggerDelay(i, 50);
                }
                // If a board had several of freq's channels, the last one would win in source. In
                // pair C, 15 falls on the first board and 27 on the second, in line with the
                // per-board channel numbers asserted later.
                if (freq.Contains(c))
                {
                    source[ch.program_index] = i;
                    fp.SetFreqTrigger_Type(13, ch.channel_id); fp.SetFreqTrigger_OperationLimit(2000); fp.SetFreqTrigger_Deviation(0.25);
                    fp.SetFreqTrigger_Delay(100); fp.SetFreqTrigger_DeadBandLimit(20, cal);
                }
            }
            // Each board is compiled only after every channel has set its triggers, and is given
            // the dispatch index of its frequency source.
            foreach (Fault_Program fp in programs) fp.CompileXSEG(source[fp.index]);
            for (int b = 0; b < tcf.boards; b++)
            {
                // These limits are set on every board. The test reads them back as the first four
                // bytes of the exported TCF.
                tcf.tcf_binary.program[b].prefault = 2; tcf.tcf_binary.program[b].postfault = 3;
                tcf.tcf_binary.program[b].minfault = 4; tcf.tcf_binary.program[b].maxfault = 10;
            }
            // After export this is read back as an Int16 at offset 8188 of the TCF.
            tcf.recorder_info.irigb_rate = -5760;
            // After export this is read back from a 32-byte field at offset 8096 of the TCF, with
            // trailing NULs or spaces trimmed.
            tcf.recorder_info.station_name = "North Yard";
            // Because these values differ from a New configuration's defaults, Compare can only
            // report the files identical if the values survived import and export.
            tcf.recorder_info.memory_limit = 50;
            tcf.recorder_info.overwrite_mask = (ushort)Memory.OverwriteOption.In_Memory;
            tcf.recorder_info.com1_port_speed = 9600;
            tcf.recorder_info.dial_string = "ATDT5/ATZ\r";
            tcf.recorder_info.irigb_alarm_inhibit = true;
            // Both files share a base name, and Import is given only the .SCF path.
            scf.Save(Path.Combine(dir, name + ".SCF"));
            tcf.Save(Path.Combine(dir, name + ".TCF"));
        }

        /// <summary>
        /// Runs a command whose file dialog the user answers with file (in dir).
        /// </summary>
        void Do(SimpleCommand command, string file, object parameter = null)
        {
            // The dialog the command opens reads Answer, so Answer must be set before Execute.
            CommonDialog.Answer = Path.Combine(dir, file);
            // Save As passes "SaveAs" here; the other commands take null.
            command.Execute(parameter);
        }

        /// <summary>
        /// New, which is offered in factory mode; factory mode is turned off again after it.
        /// </summary>
        void NewConfiguration()
        {
            editor.toggle_factory_mode.Execute(null);
            editor.cmd_new_config.Execute(null);
            editor.toggle_factory_mode.Execute(null);
        }

        [Fact]
        public void LegacyPairsImportWithTheValuesPolyEditShowsAndExportThemAgain()
        {
            // 16 * freq.Length gives 16 analogs and one board for pair A, and 32 analogs and two
            // boards for pair C.
            foreach ((string pair, int[] freq) in new[] { ("A", new[] { 15 }), ("C", new[] { 15, 27 }) })
            {
                Legacy(pair, 16 * freq.Length, freq);
                Do(editor.cmd_import_config, pair + ".SCF");
                // Writing to StreamWriter.Null builds the DFRconfig from the view models without
                // creating a file.
                DFRconfig config = editor.SaveConfig(StreamWriter.Null);
                // There is one fault processor for each board, in board order, so the channel list
                // must match freq exactly.
                Assert.Equal(freq, config.fault_processors.Select(f => f.frequency_trigger.channel_number));
                Assert.All(config.fault_processors, f => Assert.Equal(20, f.frequency_trigger.dead_band_upper_limit));
                Assert.Equal(new[] { 1, 2, 3, 9 }, new[] { config.memory.prefault_buffers, config.memory.postfault_buffers, config.memory.minfault_buffers, config.memory.maxfault_buffers });
                // The scan rate comes from the TCF's clock and divisors, and the polarity comes
                // from irigb_inverted being false.
                Assert.Equal(new object[] { 5760, 32, "Non-Inverted" }, new object[] { config.information.bus_scan_rate, config.information.irigb_channel, config.information.irigb_polarity });

                // The configuration is saved and then opened again, so the export below comes from
                // the reloaded file rather than from the import.
                Do(editor.cmd_save_config, pair + ".DFRconfig", "SaveAs");
                Do(editor.cmd_open_config, pair + ".DFRconfig");
                // Export is given the SCF name; the OUT.TCF read below is written beside it.
                Do(editor.cmd_export_config, "OUT.SCF");
                // Compare with legacy files: the pair and its export each as the editor holds them
                // (the Compare window that opens after the message needs WPF)
                foreach (string file in new[] { pair, "OUT" })
                {
                    MessageBox.Shown.Clear();
                    // Record.Exception catches the failure that follows the message. Only the
                    // message shown before that failure is checked.
                    Record.Exception(() => Do(editor.cmd_compare_configs, file + ".SCF"));
                    Assert.Equal(new[] { "The configurations are identical." }, MessageBox.Shown);
                }
                // where PolyEdit reads the buffers, the IRIG-B rate and sign and the station name
                byte[] t = File.ReadAllBytes(Path.Combine(dir, "OUT.TCF"));
                // The bytes are one above the buffer counts asserted after import.
                Assert.Equal(new byte[] { 2, 3, 4, 10 }, t.Take(4));
                Assert.Equal(-5760, BitConverter.ToInt16(t, 8188));
                Assert.Equal("North Yard", Encoding.ASCII.GetString(t, 8096, 32).TrimEnd('\0', ' '));
            }
        }

        [Fact]
        public void NewConfigurationExportsAtItsScanRateAndStillExportsWithFewerAnalogs()
        {
            // New is only reached in factory mode, so it goes through the helper.
            NewConfiguration();
            Information information = editor.recorderViewModel.information;
            // The clock source is kept so that re-importing NEW.SCF can be checked against it
            // later.
            string source = editor.memoryViewModel.memory.sample_clock_source;
            Do(editor.cmd_save_config, "NEW.DFRconfig", "SaveAs");
            Do(editor.cmd_export_config, "NEW.SCF");
            TCF_File tcf = new TCF_File(Path.Combine(dir, "NEW.TCF"));
            // The export's bus clock and DSP speed must match the Recorder tab, and its scan rate
            // must be 5760.
            Assert.Equal(new[] { information.bus_clock, information.dsp_speed, 5760 }, new[] { (int)tcf.bus_clock, (int)tcf.dsp_speed, tcf.scan_rate });

            // Group 1 is edited and group 0 is left alone. After importing LOW, group 0 reads 0
            // and group 1 reads 250, which shows the edit reached the export.
            editor.digitalSignalViewModel.DigitalGroups[1].abnormal_delay = 250;
            information.number_of_analogs = 16;     // on the Recorder tab
            // The configuration is saved before the export, as NEW was before its own export.
            editor.cmd_save_config.Execute(null);
            Do(editor.cmd_export_config, "LOW.SCF");
            // The first export has to import with the same clock source it had when New created
            // it.
            Do(editor.cmd_import_config, "NEW.SCF");
            Assert.Equal(source, editor.memoryViewModel.memory.sample_clock_source);
            // This import checks that the export still works with only 16 analogs.
            Do(editor.cmd_import_config, "LOW.SCF");
            Assert.Equal(new[] { 0.0, 250 }, editor.digitalSignalViewModel.DigitalGroups.Select(g => g.abnormal_delay));
        }

        [Fact]
        public void SyncClockSampleClockIsExportedWhenTheRecorderHasAnScm()
        {
            NewConfiguration();
            editor.recorderViewModel.information.has_SCM = true;   // Memory then takes the SCM's clock
            // A rate of 7680 on the Sync Clock tab must reach both the TCF's SCM rate and the
            // SCF's output rate.
            editor.syncClockViewModel.sync_clock.sample_clock = 7680;
            Do(editor.cmd_save_config, "SCM.DFRconfig", "SaveAs");
            Do(editor.cmd_export_config, "SCM.SCF");
            TCF_File tcf = new TCF_File(Path.Combine(dir, "SCM.TCF"));
            // Both values are read from the files on disk, not from the editor.
            Assert.Equal(new[] { 7680, 7680 }, new int[] { tcf.recorder_info.scm_sample_clock_rate, new SCF_File(Path.Combine(dir, "SCM.SCF")).collection_info.output_rate });
        }

        [Fact]
        public void PmuCalculationsExportAndOneOnAChannelThatIsNotThereIsLeftOutOnOpen()
        {
            NewConfiguration();
            editor.recorderViewModel.information.ddr = Information.DDROption.PMU;
            // Index 31 is the 32nd digital signal.
            DigitalSignal irigb = editor.digitalSignalViewModel.DigitalSignals[31];
            irigb.is_irigb = true;                              // on the Digital Inputs tab
            // AddEvent takes the group of the IRIG-B input.
            editor.digitalSignalViewModel.AddEvent(irigb.digital_group);
            var signals = editor.analogSignalViewModel.AnalogSignals;
            // A frequency calculation goes on signals[0] and a phasor on signals[5]; the phasor's
            // channel_number 6 is what the file edit below changes.
            editor.analogSignalViewModel.AddCalculation(Tuple.Create((object)PMU.Calc.frequency, (System.Collections.IList)new[] { signals[0] }));
            editor.analogSignalViewModel.AddCalculation(Tuple.Create((object)PMU.Calc.phasor, (System.Collections.IList)new[] { signals[5] }));
            Do(editor.cmd_save_config, "PMU.DFRconfig", "SaveAs");
            // the phasor's channel edited to one this recorder hasn't, and the edit accepted
            string file = Path.Combine(dir, "PMU.DFRconfig"), text = File.ReadAllText(file);
            // Replacing text only after pmu_analog_calcs: leaves the analog signal's own
            // channel_number 6 alone and moves only the phasor to channel 40.
            int calcs = text.IndexOf("pmu_analog_calcs:");
            File.WriteAllText(file, text.Substring(0, calcs) + text.Substring(calcs).Replace("channel_number: 6", "channel_number: 40"));
            // Answering Yes accepts the file when Open warns that it was edited outside the
            // editor.
            MessageBox.Answer = MessageBoxResult.Yes;
            // Opening the file drops the calculation on channel 40. Save As, Export and Import
            // then carry what is left through a full round trip.
            Do(editor.cmd_open_config, "PMU.DFRconfig");
            Do(editor.cmd_save_config, "PMU.DFRconfig", "SaveAs");
            Do(editor.cmd_export_config, "PMU.SCF");
            Do(editor.cmd_import_config, "PMU.SCF");
            // OrderBy uses the Calc enum, which puts phasor before frequency. Both remaining
            // calculations are on channel 1, and the channel-40 entry is not among them.
            Assert.Equal(new[] { (1, PMU.Calc.phasor), (1, PMU.Calc.frequency) },
                         editor.pmuCalculationViewModel.PMUCalculations.Select(c => (c.channel_number, c.calc)).OrderBy(c => c.calc));
        }
    }
}
