using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using System_Configuration_File;
using Trigger_Configuration_File;
using Xunit;
using YamlDotNet.Serialization;

// The view models share Information.Properties and Memory.Properties: the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DFR_Configuration_Editor.Tests
{
    /// <summary>
    /// The editor's jobs from MainWindowViewModel's commands, through the classes they call that
    /// need no WPF type. MainWindowViewModel, the analog and digital view models (a
    /// DataGridCellInfo field) and the dialogs hold PresentationFramework types, which Mono lacks:
    /// where the rule sits in them, the tests take the model classes and formats they use.
    /// </summary>
    public class JobTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "dfr-jobs-" + Guid.NewGuid().ToString("N"));

        public JobTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        static T Read<T>(string text) => new DeserializerBuilder().Build().Deserialize<T>(text);

        /// <summary>
        /// The check that OpenConfig and Preferences.Load compute: the salted MD5 of the text up
        /// to its last colon.
        /// </summary>
        static string CheckOf(string text, string salt) => MD5.Hash(text.Remove(text.LastIndexOf(':') + 1) + salt);

        /// <summary>
        /// Written as SaveConfig ("&lt;checksum-salt&gt;" after the YAML) and Preferences.Save
        /// (" SALT_PLACEHOLDER") write: the trimmed YAML with file_check empty, a space, its check.
        /// </summary>
        string SaveWithCheck(object config, string salt)
        {
            string yaml = new SerializerBuilder().Build().Serialize(config).TrimEnd(Array.Empty<char>());
            string path = Path.Combine(dir, "saved.yaml");
            using (StreamWriter file = new StreamWriter(path)) file.WriteLine(yaml + " " + MD5.Hash(yaml + salt));
            using (StreamReader file = new StreamReader(path)) return file.ReadToEnd();
        }

        [Fact]
        public void SavedConfigurationReadsBackEqualAndPassesItsCheckAndAChangedCharacterFailsIt()
        {
            DFRconfig config = ModelTests.ImportFromScratch(dir);
            string saved = SaveWithCheck(config, "<checksum-salt>");

            DFRconfig read = Read<DFRconfig>(saved);
            Assert.Equal(CheckOf(saved, "<checksum-salt>"), read.file_check);
            // Show Changes compares the two alike, without the stored check: no changes found
            ISerializer json = new SerializerBuilder().JsonCompatible().Build();
            read.file_check = null;
            Assert.Equal(json.Serialize(config), json.Serialize(read));

            string changed = saved.Replace("North Yard", "North Yarn");
            Assert.NotEqual(CheckOf(changed, "<checksum-salt>"), Read<DFRconfig>(changed).file_check);
        }

        [Fact]
        public void PreferencesSavedAndLoadedAgainAreEqualAndPassTheirCheck()
        {
            Customer prefs = new Customer { min_sample_clock = 5760, min_record_length = 2.5, analog_op_limit = 1500,
                dead_band_max = 40, dead_band_min = 2, digital_op_limit = 250 };
            string saved = SaveWithCheck(prefs, " SALT_PLACEHOLDER");

            Customer read = Read<Customer>(saved);
            Assert.Equal(CheckOf(saved, " SALT_PLACEHOLDER"), read.file_check);
            Assert.Equal(new object[] { 5760, 2.5, 1500.0, 40.0, 2.0, 250.0 },
                new object[] { read.min_sample_clock, read.min_record_length, read.analog_op_limit, read.dead_band_max, read.dead_band_min, read.digital_op_limit });
            Assert.NotEqual(CheckOf(saved.Replace("5760", "5761"), " SALT_PLACEHOLDER"), read.file_check);
        }

        [Fact]
        public void ImportLoadedIntoTheViewModelsExportsAnScfAndTcfWithTheSameValues()
        {
            DFRconfig config = ModelTests.ImportFromScratch(dir, (scf, tcf) =>
            {
                scf.collection_info.line_frequency = 50;
                tcf.bus_clock = 23040000; tcf.hardware_divisor = 100; tcf.software_divisor = 40; tcf.dsp_speed = 50000000;
                tcf.prefault = 2; tcf.postfault = 3; tcf.minfault = 4; tcf.maxfault = 9;
                tcf.recorder_info.memory_limit = 50;
                tcf.recorder_info.overwrite_mask = (ushort)Memory.OverwriteOption.In_Memory;
                tcf.recorder_info.com1_port_speed = 9600;
                tcf.recorder_info.dial_string = "ATDT5/ATZ\r";
                tcf.recorder_info.irigb_alarm_inhibit = true;
            });

            // LoadConfig's and ExportConfig's steps for the sections whose view models load here
            RecorderViewModel recorder = new RecorderViewModel();
            SyncClockViewModel syncClock = new SyncClockViewModel();
            MemoryViewModel memory = new MemoryViewModel();
            CommunicationsViewModel communications = new CommunicationsViewModel();
            GraphViewModel graphs = new GraphViewModel();
            FaultProcessorViewModel faults = new FaultProcessorViewModel();
            recorder.Load(config.information);
            syncClock.Load(config.scm);
            memory.Load(config.memory);
            communications.Load(config.communications);
            graphs.Load(config.graphs);
            faults.Load(config.fault_processors, config.analog_signals);

            SCF_File scf_out = new SCF_File(Information.Properties.number_of_analogs);
            TCF_File tcf_out = new TCF_File(Information.Properties.number_of_analogs);
            scf_out.configuration_info.timestamp = tcf_out.recorder_info.timestamp = 1700000000u;
            recorder.Export(scf_out, tcf_out);
            syncClock.Export(tcf_out, Information.Properties.has_SCM);
            memory.Export(scf_out, tcf_out);
            communications.Export(tcf_out);
            graphs.Export(scf_out);
            foreach (Fault_Program fault in faults.Export(tcf_out))
            {
                // a disabled frequency trigger, as ExportConfig compiles it
                fault.SetFreqTrigger_DeadBandLimit(faults.FaultProcessors[fault.index].dead_band_upper_limit, 1.0);
                fault.CompileXSEG(-1);
            }
            scf_out.Save(Path.Combine(dir, "OUT.SCF"));
            tcf_out.Save(Path.Combine(dir, "OUT.TCF"));

            SCF_File scf = new SCF_File(Path.Combine(dir, "OUT.SCF"));
            TCF_File tcf = new TCF_File(Path.Combine(dir, "OUT.TCF"));
            Assert.True(scf.is_valid && tcf.is_valid && tcf.is_crc_valid);
            DFRconfig again = new DFRconfig(scf, tcf, new CCF_File(Path.Combine(dir, "REC.CCF")), config.timestamp);
            ISerializer yaml = new SerializerBuilder().Build();
            foreach (Func<DFRconfig, object> section in new Func<DFRconfig, object>[] { c => c.information, c => c.scm, c => c.memory, c => c.communications, c => c.graphs, c => c.fault_processors })
            {
                Assert.Equal(yaml.Serialize(section(config)), yaml.Serialize(section(again)));
            }

            // where PolyEdit reads them: the TCF's buffer counts, station name and CRC, the SCF's line frequency
            byte[] t = File.ReadAllBytes(Path.Combine(dir, "OUT.TCF"));
            Assert.Equal(new byte[] { 2, 3, 4, 9, 1 }, new ArraySegment<byte>(t, 0, 5));
            Assert.Equal("North Yard", Encoding.ASCII.GetString(t, 8096, 32).TrimEnd('\0', ' '));
            Assert.Equal(FileClassTests.Crc(t), BitConverter.ToUInt16(t, 8190));
            Assert.Equal(50, BitConverter.ToUInt16(File.ReadAllBytes(Path.Combine(dir, "OUT.SCF")), 128 * 66 + 4));
        }

        [Fact]
        public void UndoAndRedoCommandsOfATabPutBackAndTakeAgainAChangedField()
        {
            MemoryViewModel memory = new MemoryViewModel();
            Assert.False(memory.undo_command.CanExecute(null));   // New leaves no history

            memory.memory.prefault_buffers = 7;
            memory.undo_command.Execute(null);
            Assert.Equal(1, memory.memory.prefault_buffers);
            Assert.True(memory.redo_command.CanExecute(null));
            memory.redo_command.Execute(null);
            Assert.Equal(7, memory.memory.prefault_buffers);
            Assert.True(Dirty.Flag.IsDirty);
        }

        [Fact]
        public void FindAndReplaceChangesTheNamedColumnOnly()
        {
            AnalogSignalViewModel analogs = new AnalogSignalViewModel();
            AnalogSignal a = analogs.AnalogSignals[0];
            a.identifier = a.graph_label = a.graph_units = "VA";
            analogs.FindAndReplace(1, "V", "CH#");
            Assert.Equal(new[] { "VA", string.Format("CH{0:00}A", a.channel_number), "VA" }, new[] { a.identifier, a.graph_label, a.graph_units });

            DigitalSignalViewModel digitals = new DigitalSignalViewModel();
            DigitalSignal d = digitals.DigitalSignals[0];
            DigitalGroup g = digitals.DigitalGroups[0];
            d.identifier = d.graph_label = g.graph_label = g.identifier = "IN";
            digitals.FindAndReplace(3, "IN", "BRK");
            Assert.Equal(new[] { "IN", "IN", "IN", "BRK" }, new[] { d.identifier, d.graph_label, g.graph_label, g.identifier });
        }
    }
}
