/*
 * Runs whole user jobs on MainWindowViewModel and the Preferences window, and checks what the user
 * would see afterwards. Answers for the file dialogs and message boxes are set in static
 * properties before each command runs, and MessageBox.Shown collects the messages shown so they
 * can be compared exactly. ImportedAndSaved gives most tests a fixed starting point: a
 * configuration imported from ModelTests' scratch files and saved once, so it has no unsaved
 * changes. Each instance works in its own temporary directory, which Dispose deletes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using DFR_Configuration_Editor.Dialogs;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using Microsoft.Win32;
using Xunit;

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
        MainWindowViewModel ImportedAndSaved()
        {
            // Only the REC files written into dir are needed here; the returned configuration is
            // not used.
            ModelTests.ImportFromScratch(dir);
            MainWindowViewModel editor = new MainWindowViewModel();
            // Open and Save dialogs each take their own answer, so both are set before their
            // commands run.
            OpenFileDialog.Answer = Path.Combine(dir, "REC.SCF");
            editor.cmd_import_config.Execute(null);
            SaveFileDialog.Answer = Path.Combine(dir, "NY01.DFRconfig");
            editor.cmd_save_config.Execute("SaveAs");
            // Clearing Shown here means a test's assertions see only the messages raised after the
            // save.
            MessageBox.Shown.Clear();
            return editor;
        }

        [Fact]
        public void SavedConfigurationOpensAgainAndAChangedCharacterIsRefused()
        {
            MainWindowViewModel editor = ImportedAndSaved();
            // The unsaved edit makes Open ask about saving first. Answering No drops the edit and
            // reopens NY01, which brings back North Yard.
            editor.recorderViewModel.information.station_name = "South Yard";
            MessageBox.Answer = MessageBoxResult.No;    // don't save the edit
            editor.cmd_open_config.Execute(null);
            Assert.Equal(new[] { "Save changes?" }, MessageBox.Shown);
            Assert.Equal("North Yard", editor.recorderViewModel.information.station_name);
            // The main window stays visible after a successful open.
            Assert.Equal(Visibility.Visible, editor.mainWindow_visibility);

            string file = Path.Combine(dir, "NY01.DFRconfig");
            // A single changed character in the saved file is enough for Open to detect an edit
            // made outside the editor.
            File.WriteAllText(file, File.ReadAllText(file).Replace("North Yard", "North Yarn"));
            MessageBox.Shown.Clear();
            editor.cmd_open_config.Execute(null);       // answered No: not opened
            Assert.Equal("This configuration file has been modified by an external editor.", MessageBox.Shown[0]);
            // A refused file leaves the main window collapsed.
            Assert.Equal(Visibility.Collapsed, editor.mainWindow_visibility);
        }

        [Fact]
        public void PreferencesSavedLoadAgainAndAnEditedFileIsDetected()
        {
            Preferences preferences = new Preferences();
            string file = Path.Combine(dir, "prefs.yaml");
            Customer.Preferences.min_sample_clock = 5760;
            preferences.Save(file);
            // The preferences are reset between save and load, so 5760 after loading can only have
            // come from the file.
            preferences.ResetToFactory();
            MessageBox.Shown.Clear();
            preferences.Load(file, false);
            // A file saved by Preferences loads with no message at all.
            Assert.Empty(MessageBox.Shown);
            Assert.Equal(5760, Customer.Preferences.min_sample_clock);

            // Refusing the edited file leaves the preferences at their factory value, 3840.
            File.WriteAllText(file, File.ReadAllText(file).Replace("5760", "5761"));
            MessageBox.Answer = MessageBoxResult.No;    // don't use the edited file
            preferences.Load(file, false);
            Assert.Equal("The preferences file has been modified by an external editor.", MessageBox.Shown[0]);
            Assert.Equal(3840, Customer.Preferences.min_sample_clock);

            // a file that isn't preferences at all, imported: the current ones stay
            Customer.Preferences.min_sample_clock = 5760;
            // The flow sequence is never closed, so the text cannot be parsed as YAML.
            File.WriteAllText(file, "min_sample_clock: [");
            MessageBox.Shown.Clear();
            preferences.Load(file, true);
            Assert.Equal(new[] { "The preferences file is corrupt. Nothing loaded." }, MessageBox.Shown);
            // A corrupt file on import keeps the value set just before it. The refused edit above,
            // by contrast, left the factory value.
            Assert.Equal(5760, Customer.Preferences.min_sample_clock);
        }

        [Fact]
        public void ShowChangesFindsNoneRightAfterASaveAndFindsAnEdit()
        {
            MainWindowViewModel editor = ImportedAndSaved();
            // Right after Save As, the configuration the editor holds equals the saved file.
            editor.cmd_show_changes.Execute(null);
            Assert.Equal(new[] { "No changes found." }, MessageBox.Shown);

            MessageBox.Shown.Clear();
            editor.memoryViewModel.memory.prefault_buffers = 7;
            // the changes go to the Compare window, whose text (a Run first) only WPF builds
            Exception e = Record.Exception(() => editor.cmd_show_changes.Execute(null));
            Assert.Empty(MessageBox.Shown);
            // An exception naming Run shows that the Compare window was being built, and
            // Assert.Empty shows no message box came before it.
            Assert.Contains("System.Windows.Documents.Run", e.Message);
        }

        [Fact]
        public void SaveIsAskedAgainAfterAnEditWhenWpfSuggestsIt()
        {
            MainWindowViewModel editor = ImportedAndSaved();
            bool enabled = editor.cmd_save_config.CanExecute(null);
            // The handler reads CanExecute again whenever a requery is raised, so enabled follows
            // it.
            editor.cmd_save_config.CanExecuteChanged += (sender, e) => enabled = editor.cmd_save_config.CanExecute(null);
            // Right after Save As there is nothing to save, so Save is disabled.
            Assert.False(enabled);
            editor.recorderViewModel.information.station_name = "South Yard";
            CommandManager.InvalidateRequerySuggested();    // as WPF does after the user's input
            Assert.True(enabled);
        }

        [Fact]
        public void HelpShowsEachTabsHelpPanel()
        {
            // Every tab's DataContext is expected to have help_command and help_panel properties,
            // which are read by reflection.
            foreach (TabItem tab in new MainWindowViewModel().TabControl)
            {
                Type type = tab.DataContext.GetType();
                List<string> raised = new List<string>();
                tab.DataContext.PropertyChanged += (sender, e) => raised.Add(e.PropertyName);
                ((SimpleCommand)type.GetProperty("help_command").GetValue(tab.DataContext)).Execute(null);
                // The header appears in both tuples so that a failure names the tab.
                Assert.Equal((tab.Header, Visibility.Visible, true), (tab.Header, (Visibility)type.GetProperty("help_panel").GetValue(tab.DataContext), raised.Contains("help_panel")));
            }
        }

        [Fact]
        public void RecorderChoicesShowTheirTabsOnANewConfigurationInFactoryMode()
        {
            MainWindowViewModel editor = new MainWindowViewModel();
            // New is only offered in factory mode. The finally block switches it off again even if
            // an assertion fails, because the mode is shared.
            editor.toggle_factory_mode.Execute(null);
            try
            {
                editor.cmd_new_config.Execute(null);
                Information information = editor.recorderViewModel.information;
                information.has_SCM = true;
                information.ddr = Information.DDROption.PMU;
                Assert.Equal(new[] { "Recorder", "Sync Clock", "Memory", "Communications", "Frequency Triggers", "Analog Inputs", "Digital Inputs", "PMU Processor", "DDR / PMU" },
                             editor.TabControl.Where(t => t.Visible == Visibility.Visible).Select(t => t.Header));
                information.ddr = Information.DDROption.CDC;
                // Skip(7) passes over the first seven tabs. With CDC, the DDR tabs show in place
                // of the PMU ones.
                Assert.Equal(new[] { "DDR Processor", "DDR" }, editor.TabControl.Skip(7).Where(t => t.Visible == Visibility.Visible).Select(t => t.Header));
            }
            finally
            {
                editor.toggle_factory_mode.Execute(null);
            }
        }

        [Fact]
        public void DdrAndPmuProcessorSettingsAreKeptThroughSaveAndOpen()
        {
            MainWindowViewModel editor = ImportedAndSaved();
            editor.recorderViewModel.information.ddr = Information.DDROption.CDC;
            // 7 is saved and then replaced with 1, so reading 7 after Open shows the unsaved edit
            // was dropped.
            editor.cdcProcessorViewModel.cdc_processor.time_spacing = 7;
            editor.cmd_save_config.Execute(null);
            editor.cdcProcessorViewModel.cdc_processor.time_spacing = 1;
            MessageBox.Answer = MessageBoxResult.No;    // don't save the edit
            editor.cmd_open_config.Execute(null);
            Assert.Equal(7, editor.cdcProcessorViewModel.cdc_processor.time_spacing);

            editor.recorderViewModel.information.ddr = Information.DDROption.PMU;
            editor.pmuProcessorViewModel.pmu_processor.phasor_rate = 480;
            editor.cmd_save_config.Execute(null);
            // The No answer set above still applies to this Open, so 960 is dropped and 480 comes
            // back from the file.
            editor.pmuProcessorViewModel.pmu_processor.phasor_rate = 960;
            editor.cmd_open_config.Execute(null);
            Assert.Equal(480, editor.pmuProcessorViewModel.pmu_processor.phasor_rate);
        }

        [Fact]
        public void FindAndReplaceChangesTheNamedColumnOnly()
        {
            AnalogSignalViewModel analogs = new AnalogSignalViewModel();
            AnalogSignal a = analogs.AnalogSignals[0];
            a.identifier = a.graph_label = a.graph_units = "VA";
            // Column 1 is graph_label, so only that field changes. The # in the replacement
            // becomes the channel number in two digits; a channel 1 would give CH01A.
            analogs.FindAndReplace(1, "V", "CH#");
            Assert.Equal(new[] { "VA", string.Format("CH{0:00}A", a.channel_number), "VA" }, new[] { a.identifier, a.graph_label, a.graph_units });

            DigitalSignalViewModel digitals = new DigitalSignalViewModel();
            DigitalSignal d = digitals.DigitalSignals[0];
            DigitalGroup g = digitals.DigitalGroups[0];
            d.identifier = d.graph_label = g.graph_label = g.identifier = "IN";
            // Column 3 is the group identifier. The signal's two fields and the group's label stay
            // IN.
            digitals.FindAndReplace(3, "IN", "BRK");
            Assert.Equal(new[] { "IN", "IN", "IN", "BRK" }, new[] { d.identifier, d.graph_label, g.graph_label, g.identifier });
        }
    }
}
