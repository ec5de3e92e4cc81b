using System;
using System.IO;
using System.Text;
using System.Windows;
using System.Windows.Input;
using DFR_Configuration_Editor.Dialogs;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using Microsoft.Win32;
using System_Configuration_File;
using Trigger_Configuration_File;
using Xunit;
using YamlDotNet.Serialization;

// The view models share Information.Properties and Memory.Properties: the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DFR_Configuration_Editor.Tests
{
    /// <summary>
    /// The editor's jobs through MainWindowViewModel's commands and the Preferences window. Under
    /// Mono the WPF stand-ins answer its file dialogs and message boxes (see README, Stand-ins).
    /// </summary>
    public class JobTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "dfr-jobs-" + Guid.NewGuid().ToString("N"));

        public JobTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        /// <summary>
        /// The editor with REC.SCF, REC.TCF and REC.CCF imported by its Import command, then saved
        /// by Save As to NY01.DFRconfig.
        /// </summary>
        MainWindowViewModel ImportedAndSaved(Action<SCF_File, TCF_File> edit = null)
        {
            ModelTests.ImportFromScratch(dir, edit);
            MainWindowViewModel editor = new MainWindowViewModel();
            OpenFileDialog.Answer = Path.Combine(dir, "REC.SCF");
            editor.cmd_import_config.Execute(null);
            SaveFileDialog.Answer = Path.Combine(dir, "NY01.DFRconfig");
            editor.cmd_save_config.Execute("SaveAs");
            MessageBox.Shown.Clear();
            return editor;
        }

        [Fact]
        public void SavedConfigurationOpensAgainAndAChangedCharacterIsRefused()
        {
            MainWindowViewModel editor = ImportedAndSaved();
            editor.recorderViewModel.information.station_name = "South Yard";
            MessageBox.Answer = MessageBoxResult.No;    // don't save the edit
            editor.cmd_open_config.Execute(null);
            Assert.Equal(new[] { "Save changes?" }, MessageBox.Shown);
            Assert.Equal("North Yard", editor.recorderViewModel.information.station_name);
            Assert.Equal(Visibility.Visible, editor.mainWindow_visibility);

            string file = Path.Combine(dir, "NY01.DFRconfig");
            File.WriteAllText(file, File.ReadAllText(file).Replace("North Yard", "North Yarn"));
            MessageBox.Shown.Clear();
            editor.cmd_open_config.Execute(null);       // answered No: not opened
            Assert.Equal("This configuration file has been modified by an external editor.", MessageBox.Shown[0]);
            Assert.Equal(Visibility.Collapsed, editor.mainWindow_visibility);
        }

        [Fact]
        public void PreferencesSavedLoadAgainAndAnEditedFileIsDetected()
        {
            Preferences preferences = new Preferences();
            string file = Path.Combine(dir, "prefs.yaml");
            Customer.Preferences.min_sample_clock = 5760;
            preferences.Save(file);
            preferences.ResetToFactory();
            MessageBox.Shown.Clear();
            preferences.Load(file, false);
            Assert.Empty(MessageBox.Shown);
            Assert.Equal(5760, Customer.Preferences.min_sample_clock);

            File.WriteAllText(file, File.ReadAllText(file).Replace("5760", "5761"));
            MessageBox.Answer = MessageBoxResult.No;    // don't use the edited file
            preferences.Load(file, false);
            Assert.Equal("The preferences file has been modified by an external editor.", MessageBox.Shown[0]);
            Assert.Equal(3840, Customer.Preferences.min_sample_clock);
        }

        [Fact]
        public void ImportedConfigurationExportsAnScfAndTcfWithTheSameValues()
        {
            MainWindowViewModel editor = ImportedAndSaved((scf, tcf) =>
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
            SaveFileDialog.Answer = Path.Combine(dir, "OUT.SCF");
            editor.cmd_export_config.Execute(null);
            Assert.Empty(MessageBox.Shown);

            DFRconfig config = editor.SaveConfig(StreamWriter.Null);
            SCF_File scf = new SCF_File(Path.Combine(dir, "OUT.SCF"));
            TCF_File tcf = new TCF_File(Path.Combine(dir, "OUT.TCF"));
            Assert.True(scf.is_valid && tcf.is_valid && tcf.is_crc_valid);
            DFRconfig again = new DFRconfig(scf, tcf, new CCF_File(Path.Combine(dir, "REC.CCF")), config.timestamp);
            ISerializer yaml = new SerializerBuilder().Build();
            foreach (Func<DFRconfig, object> section in new Func<DFRconfig, object>[] { c => c.information, c => c.memory, c => c.communications,
                c => c.graphs, c => c.fault_processors, c => c.analog_signals, c => c.digital_groups, c => c.digital_signals })
            {
                Assert.Equal(yaml.Serialize(section(config)), yaml.Serialize(section(again)));
            }

            // where PolyEdit reads them: the TCF's buffer counts and station name, the SCF's line frequency
            byte[] t = File.ReadAllBytes(Path.Combine(dir, "OUT.TCF"));
            Assert.Equal(new byte[] { 2, 3, 4, 9, 1 }, new ArraySegment<byte>(t, 0, 5));
            Assert.Equal("North Yard", Encoding.ASCII.GetString(t, 8096, 32).TrimEnd('\0', ' '));
            Assert.Equal(50, BitConverter.ToUInt16(File.ReadAllBytes(Path.Combine(dir, "OUT.SCF")), 128 * 66 + 4));
        }

        [Fact]
        public void ShowChangesFindsNoneRightAfterASaveAndFindsAnEdit()
        {
            MainWindowViewModel editor = ImportedAndSaved();
            editor.cmd_show_changes.Execute(null);
            Assert.Equal(new[] { "No changes found." }, MessageBox.Shown);

            MessageBox.Shown.Clear();
            editor.memoryViewModel.memory.prefault_buffers = 7;
            // the changes go to the Compare window, whose text (a Run first) only WPF builds
            Exception e = Record.Exception(() => editor.cmd_show_changes.Execute(null));
            Assert.Empty(MessageBox.Shown);
            Assert.Contains("System.Windows.Documents.Run", e.Message);
        }

        [Fact]
        public void SaveIsAskedAgainAfterAnEditWhenWpfSuggestsIt()
        {
            MainWindowViewModel editor = ImportedAndSaved();
            bool enabled = editor.cmd_save_config.CanExecute(null);
            editor.cmd_save_config.CanExecuteChanged += (sender, e) => enabled = editor.cmd_save_config.CanExecute(null);
            Assert.False(enabled);
            editor.recorderViewModel.information.station_name = "South Yard";
            CommandManager.InvalidateRequerySuggested();    // as WPF does after the user's input
            Assert.True(enabled);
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
