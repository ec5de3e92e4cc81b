using System;
using System.IO;
using System.Linq;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using System_Configuration_File;
using Trigger_Configuration_File;
using Xunit;
using YamlDotNet.Serialization;

namespace DFR_Configuration_Editor.Tests
{
    /// <summary>
    /// Import, Save, Open, Export and Compare on legacy pairs made from scratch and on New
    /// configurations, through the model, the tab view models and the file classes, with
    /// MainWindowViewModel's steps (LoadConfig, SaveConfig, ExportConfig) repeated: it needs WPF.
    /// </summary>
    public class ImportExportTests : IDisposable
    {
        const string Stamp = "Tuesday, November 14, 2023 10:13:20 PM";
        readonly string dir = Path.Combine(Path.GetTempPath(), "dfr-io-" + Guid.NewGuid().ToString("N"));
        // the tabs in the order MainWindowViewModel makes them; each starts New
        readonly RecorderViewModel recorder = new RecorderViewModel();
        readonly SyncClockViewModel syncClock = new SyncClockViewModel();
        readonly MemoryViewModel memory = new MemoryViewModel();
        readonly CommunicationsViewModel communications = new CommunicationsViewModel();
        readonly GraphViewModel graphs = new GraphViewModel();
        readonly FaultProcessorViewModel faults = new FaultProcessorViewModel();
        readonly AnalogSignalViewModel analogs = new AnalogSignalViewModel();
        readonly DigitalSignalViewModel digitals = new DigitalSignalViewModel();
        static readonly ISerializer json = new SerializerBuilder().JsonCompatible().Build();

        public ImportExportTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        /// <summary>
        /// A legacy pair as PolyEdit reads it, n analogs (16 or 32) on one fault board per 16,
        /// scanned in SCF_File(n)'s order: VOLTS1 on channels 1, 15 and 27 (120 V full scale),
        /// AMPS1 on 2 and 14 (10 A), each board's frequency trigger on its channel in freq with a
        /// dead band of 20 V, IRIG-B on input 32 not inverted (rate -5760), bus clock 9,216,000 /
        /// 80 / 20 = 5760 scans/s, buffers 1, 2, 3 and 9 (bytes 2, 3, 4, 10).
        /// </summary>
        string Legacy(string name, int n, params int[] freq)
        {
            SCF_File scf = new SCF_File(n);
            TCF_File tcf = new TCF_File(n);
            scf.configuration_info.timestamp = tcf.recorder_info.timestamp = 1700000000u;
            tcf.bus_clock = 9216000; tcf.hardware_divisor = 80; tcf.software_divisor = 20; tcf.dsp_speed = 16000000;
            scf.collection_info.output_rate = 5760;
            scf.configuration_info.irigb_inverted = false;
            tcf.recorder_info.irigb_offset = (byte)(scf.configuration_info.irigb_offset = (ushort)(2 * Array.IndexOf(scf.collection_info.collection_order, (ushort)0x12)));
            tcf.recorder_info.irigb_mask = (byte)(scf.configuration_info.irigb_mask = 1);
            Fault_Program[] programs = tcf.programs.Take(tcf.boards).Select(p => new Fault_Program(p, 5760)).ToArray();
            int[] source = new int[programs.Length];
            foreach (Fault_Program fp in programs)
            {
                fp.base_frequency = 60; fp.bandpass_q = 0.8; fp.cos_limit = 25; fp.v_up = 1; fp.v_down = 2;
                fp.frequency_smoothing = 0.05; fp.frequency_left_shift = 2;
            }
            foreach (SCF_ChannelDefinition ch in scf.signals.Where(s => s.is_used && !s.is_counter))
            {
                Fault_Program fp = programs[ch.program_index];
                int i = ch.dispatch_list_index, c = ch.is_analog ? ch.channel_number : 0;
                bool volts = c == 1 || c == 15 || c == 27, amps = c == 2 || c == 14;
                float cal = volts ? 5f / 120 : amps ? 0.5f : 1f;
                if (ch.is_analog) ch.secondary_calibration = ch.primary_calibration = cal;
                if (volts) ch.signal_type = SCF_ChannelDefinition.PowerFlagBits.VoltsPN;
                fp.SetTriggerType(i, ch.is_digital ? 297 : volts ? 87 : amps ? 347 : 272, ch.channel_id);
                fp.SetOperationLimiter(i, c == 0 || volts || amps ? 1000 : 0);
                if (ch.is_digital) fp.SetDigital_WhileAbnormalTimer(i, 100);
                if (amps) { fp.SetAmps1_OverTrigger(i, cal, 8); fp.SetAmps1_OverTriggerDelay(i, 20); }
                if (volts)
                {
                    fp.SetVolts1_DeadBandUpperLimit(i, cal, 20); fp.SetVolts1_UnderTrigger(i, cal, 100);
                    fp.SetVolts1_OverTrigger(i, cal, 130); fp.SetVolts1_UnderTriggerDelay(i, 50);
                }
                if (freq.Contains(c))
                {
                    source[ch.program_index] = i;
                    fp.SetFreqTrigger_Type(13, ch.channel_id); fp.SetFreqTrigger_OperationLimit(2000); fp.SetFreqTrigger_Deviation(0.25);
                    fp.SetFreqTrigger_Delay(100); fp.SetFreqTrigger_DeadBandLimit(20, cal);
                }
            }
            foreach (Fault_Program fp in programs) fp.CompileXSEG(source[fp.index]);
            string path = Path.Combine(dir, name);
            scf.Save(path + ".SCF");
            tcf.Save(path + ".TCF");
            byte[] t = File.ReadAllBytes(path + ".TCF");
            for (int b = 0; b < tcf.boards; b++) new byte[] { 2, 3, 4, 10 }.CopyTo(t, 1152 * b);
            BitConverter.GetBytes((short)-5760).CopyTo(t, 8188);
            BitConverter.GetBytes(FileClassTests.Crc(t)).CopyTo(t, 8190);
            File.WriteAllBytes(path + ".TCF", t);
            return path;
        }

        static DFRconfig Import(string path) =>
            new DFRconfig(new SCF_File(path + ".SCF"), new TCF_File(path + ".TCF"), new CCF_File(path + ".CCF"), Stamp);

        // LoadConfig's steps, after a Save and Open of the configuration
        void Load(DFRconfig config)
        {
            config = new DeserializerBuilder().Build().Deserialize<DFRconfig>(new SerializerBuilder().Build().Serialize(config));
            recorder.Load(config.information);
            syncClock.Load(config.scm);
            memory.Load(config.memory);
            communications.Load(config.communications);
            graphs.Load(config.graphs);
            faults.Load(config.fault_processors, config.analog_signals);
            analogs.Load(config.analog_signals);
            digitals.Load(config.digital_groups, config.digital_signals);
        }

        // SaveConfig's steps
        DFRconfig Save() => new DFRconfig
        {
            timestamp = Stamp,
            information = new DFRconfig_Information(recorder.information),
            scm = Information.Properties.has_SCM ? new DFRconfig_SyncClock(syncClock.sync_clock) : null,
            memory = new DFRconfig_Memory(memory.memory),
            communications = new DFRconfig_Communications(communications.communications),
            graphs = graphs.graphs.Select(g => new DFRconfig_Graph(g)).ToList(),
            fault_processors = faults.FaultProcessors.Select(f => new DFRconfig_Fault_Processor(f)).ToList(),
            analog_signals = analogs.AnalogSignals.Select(s => new DFRconfig_Analog_Signal(s)).ToList(),
            digital_groups = digitals.DigitalGroups.Select(g => new DFRconfig_Digital_Group(g)).ToList(),
            digital_signals = digitals.DigitalSignals.Select(s => new DFRconfig_Digital_Signal(s)).ToList(),
        };

        // ExportConfig's steps
        string Export(string name)
        {
            SCF_File scf = new SCF_File(Information.Properties.number_of_analogs);
            TCF_File tcf = new TCF_File(Information.Properties.number_of_analogs);
            scf.configuration_info.timestamp = tcf.recorder_info.timestamp = 1700000000u;
            recorder.Export(scf, tcf);
            syncClock.Export(tcf, Information.Properties.has_SCM);
            memory.Export(scf, tcf);
            communications.Export(tcf);
            graphs.Export(scf);
            analogs.Export(scf);
            digitals.Export(scf);
            var list = faults.Export(tcf);
            analogs.Export(list, scf);
            digitals.Export(list, scf);
            foreach (Fault_Program fault in list)
            {
                FaultProcessor fp = faults.FaultProcessors.First(x => x.board_number == 1 + fault.index);
                SCF_ChannelDefinition signal = scf.GetSignalByChannelNumber(fp.channel_number);
                if (fp.trigger_enabled) fault.SetFreqTrigger_Type(13, signal.channel_id);
                fault.SetFreqTrigger_DeadBandLimit(fp.dead_band_upper_limit, fp.trigger_enabled ? signal.secondary_calibration : 1.0);
                fault.CompileXSEG(fp.trigger_enabled ? signal.dispatch_list_index : -1);
            }
            string path = Path.Combine(dir, name);
            scf.Save(path + ".SCF");
            tcf.Save(path + ".TCF");
            return path;
        }

        [Fact]
        public void LegacyPairsImportWithTheValuesPolyEditShows()
        {
            DFRconfig a = Import(Legacy("A", 16, 15)), c = Import(Legacy("C", 32, 15, 27));
            Assert.Equal(new[] { 15 }, a.fault_processors.Select(f => f.frequency_trigger.channel_number));
            Assert.Equal(new[] { 15, 27 }, c.fault_processors.Select(f => f.frequency_trigger.channel_number));
            Assert.Equal(20, a.fault_processors[0].frequency_trigger.dead_band_upper_limit);
            Assert.Equal(new[] { 1, 2, 3, 9 }, new[] { a.memory.prefault_buffers, a.memory.postfault_buffers, a.memory.minfault_buffers, a.memory.maxfault_buffers });
            Assert.Equal(new object[] { 5760, 32, "Non-Inverted" }, new object[] { a.information.bus_scan_rate, a.information.irigb_channel, a.information.irigb_polarity });
        }

        [Fact]
        public void LegacyPairsExportWhatTheyImportedAndCompareIdenticalWithTheirExport()
        {
            foreach (string pair in new[] { Legacy("A", 16, 15), Legacy("C", 32, 15, 27) })
            {
                DFRconfig config = Import(pair);
                Load(config);
                string out_path = Export("OUT");
                DFRconfig again = Import(out_path);
                Assert.Equal(json.Serialize(config), json.Serialize(again));
                // Compare with legacy files: the export against the editor's configuration
                Assert.Equal(json.Serialize(Save()), json.Serialize(again));
                // where PolyEdit reads the buffers and the IRIG-B rate and sign
                byte[] t = File.ReadAllBytes(out_path + ".TCF");
                Assert.Equal(new byte[] { 2, 3, 4, 10 }, t.Take(4));
                Assert.Equal(-5760, BitConverter.ToInt16(t, 8188));
            }
        }

        [Fact]
        public void NewConfigurationExportsAtItsScanRateAndStillExportsWithFewerAnalogs()
        {
            string path = Export("NEW");
            TCF_File tcf = new TCF_File(path + ".TCF");
            Assert.Equal(new[] { recorder.information.bus_clock, recorder.information.dsp_speed, 5760 }, new[] { (int)tcf.bus_clock, (int)tcf.dsp_speed, tcf.scan_rate });
            Assert.Equal(memory.memory.sample_clock_source, Import(path).memory.sample_clock_source);

            // RecorderPropertyChanged's steps for a lowered analog count
            digitals.DigitalGroups[1].abnormal_delay = 250;
            recorder.information.number_of_analogs = 16;
            faults.SetNumberOfDMCs();
            analogs.SetNumberOfSignals();
            digitals.SetNumberOfGroups();
            digitals.SetNumberOfSignals();
            graphs.New();
            Assert.Equal(new[] { 0.0, 250 }, Import(Export("LOW")).digital_groups.Select(g => g.abnormal_delay));
        }
    }
}
