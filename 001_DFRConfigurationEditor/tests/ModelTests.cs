/*
 * Checks the model layer. A DFRconfig is built from SCF, TCF and CCF files written from scratch
 * and checked against their values, and undo/redo is checked on a digital signal, the shared sync
 * clock and the analog grid. ImportFromScratch is internal static so JobTests can write the same
 * files and import them through the editor. Each instance gets its own temporary directory,
 * removed on Dispose.
 */
using System;
using System.IO;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using System_Configuration_File;
using Trigger_Configuration_File;
using Xunit;
using YamlDotNet.Serialization;

namespace DFR_Configuration_Editor.Tests
{
    public class ModelTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "dfr-model-" + Guid.NewGuid().ToString("N"));

        public ModelTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        /// <summary>
        /// Writes an SCF, TCF and CCF made from scratch for 16 analogs into dir, and builds the
        /// configuration from the files read back, as Import does.
        /// </summary>
        internal static DFRconfig ImportFromScratch(string dir)
        {
            SCF_File scf = new SCF_File(16);
            // This sets the third analog; the test only checks that some signal carries these
            // names.
            scf.analog_signals[2].identifier = "Bus 1 Volts A";
            scf.analog_signals[2].graph_label = "B1VA";
            scf.digital_inputs[5].identifier = "Breaker 52A";
            scf.digital_inputs[5].normal_state = 5; // level 1, Open/Closed naming inverted
            scf.configuration_info.timestamp = 1700000000u;

            TCF_File tcf = new TCF_File(16);
            tcf.recorder_info.station_name = "North Yard";
            tcf.recorder_info.record_label = "NY01";
            scf.Save(Path.Combine(dir, "REC.SCF"));
            tcf.Save(Path.Combine(dir, "REC.TCF"));

            // The CCF takes the SCF's input rate, and its other arguments are passed as they
            // stand.
            new CCF_File(16, 0, 0, scf.collection_info.input_rate, 60).Save(Path.Combine(dir, "REC.CCF"));

            // Every file is read back from disk before building, so the asserted values have gone
            // through Save and load. The timestamp text is passed in as given.
            return new DFRconfig(new SCF_File(Path.Combine(dir, "REC.SCF")), new TCF_File(Path.Combine(dir, "REC.TCF")),
                new CCF_File(Path.Combine(dir, "REC.CCF")), "Tuesday, November 14, 2023 10:13:20 PM");
        }

        [Fact]
        public void ConfigurationBuiltFromLegacyFilesHoldsTheirValues()
        {
            DFRconfig config = ImportFromScratch(dir);

            Assert.Equal("Tuesday, November 14, 2023 10:13:20 PM", config.timestamp);
            Assert.Equal("North Yard", config.information.station_name);
            Assert.Equal("NY01", config.information.record_label);
            Assert.Equal(16, config.information.number_of_analogs);
            // 16 analogs come with 32 digitals, which form the two digital groups asserted below.
            Assert.Equal(32, config.information.number_of_digitals);
            Assert.Single(config.fault_processors);
            Assert.Equal(1, config.fault_processors[0].board_number);
            Assert.Equal(16, config.analog_signals.Count);
            Assert.Contains(config.analog_signals, s => s.identifier == "Bus 1 Volts A" && s.graph_label == "B1VA");
            Assert.Equal(2, config.digital_groups.Count);
            Assert.Equal(32, config.digital_signals.Count);
            DFRconfig_Digital_Signal breaker = config.digital_signals.Find(s => s.identifier == "Breaker 52A");
            // Index 5 is channel 6, because channel numbers count from 1.
            Assert.Equal(6, breaker.channel_number);
            // Because the naming is inverted, level 1 reads as Open.
            Assert.Equal("1 : Open", breaker.normal_state);
            Assert.Equal("Not Used", breaker.event_type);
            Assert.Equal(11, config.graphs.Count);
            // The files set up no DDR or PMU processor, so both are null.
            Assert.Null(config.cdc_processor);
            Assert.Null(config.pmu_processor);
        }

        [Fact]
        public void UndoPutsBackAChangedValueAndRedoTakesItAgain()
        {
            // normal_state is the text of normalState: a change under either name is one undo step.
            DigitalSignal signal = new DigitalSignal { channel_number = 3, identifier = "Input 3" };
            // Clearing here removes any steps recorded while the initializer set properties, so
            // the test starts with none.
            signal.ClearUndoRedo();

            signal.normal_state = "1 : Closed";
            signal.identifier = "Trip coil";

            // Undo takes the newest step first.
            signal.Undo();
            Assert.Equal("Input 3", signal.identifier);
            signal.Undo();
            // Setting the normal_state text also set normalState, and one undo restores both.
            Assert.Equal(Digital.NormalState.Open_0, signal.normalState);
            Assert.Equal("0 : Open", signal.normal_state);
            Assert.False(signal.CanUndo());

            signal.Redo();
            // Redo replays the oldest undone step first, so the identifier is still Input 3 at
            // this point.
            Assert.Equal(Digital.NormalState.Closed_1, signal.normalState);
            Assert.Equal("Input 3", signal.identifier);
            signal.Redo();
            Assert.Equal("Trip coil", signal.identifier);
            Assert.False(signal.CanRedo());

            // an entry below the 600 Hz floor while the clock is there is no step to undo
            SyncClock clock = SyncClock.Properties;
            clock.sample_clock = 600;
            clock.ClearUndoRedo();
            // 500 is refused: the value stays 600 and no step is recorded.
            clock.sample_clock = 500;
            Assert.Equal(600, clock.sample_clock);
            Assert.False(clock.CanUndo());

            // a channel added by raising the number of analogs is undone from the grid
            MainWindowViewModel editor = new MainWindowViewModel();
            // Dropping to 16 and then raising to 32 makes the grid add channels, and index 20 is
            // one of the added ones.
            editor.recorderViewModel.information.number_of_analogs = 16;
            editor.recorderViewModel.information.number_of_analogs = 32;
            AnalogSignal added = editor.analogSignalViewModel.AnalogSignals[20];
            string name = added.identifier;
            added.identifier = "Bus 2 Volts A";
            // The grid's undo command reverses the identifier edit made on the added channel.
            editor.analogSignalViewModel.undo_command.Execute(null);
            Assert.Equal(name, added.identifier);
        }
    }
}
