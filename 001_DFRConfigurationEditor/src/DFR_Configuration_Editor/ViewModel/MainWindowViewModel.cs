/*
 * Runs the main window of an editor for recorder configurations. It creates one view model per
 * feature, shows most of them as tabs, and moves a whole configuration between those view models
 * and two file forms. The native form is YAML text with a salted MD5 checksum appended, handled by
 * OpenConfig and SaveConfig. The legacy form is a set of SCF, TCF and optional CCF files:
 * ImportConfig and CmdCompareConfigs read them into a configuration, and ExportConfig writes them
 * after ValidateConfig passes. The document path in saveFileDialog1.FileName, the timestamp
 * string, the global Dirty flag and the Information and Memory property objects are shared by
 * every command, and loading always runs between ClearWindow and UpdateWindow.
 */
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Threading.Tasks;
using YamlDotNet.Serialization;
using DFR_Configuration_Editor.Dialogs;
using DFR_Configuration_Editor.Model;
using TCF = Trigger_Configuration_File;
using SCF = System_Configuration_File;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// Owns every feature view model and the tab list. Cross-feature behaviour is joined here by
    /// handing one child's methods to another as delegates, so the children never reference each
    /// other directly.
    /// </summary>
    internal class MainWindowViewModel : BindableBase
    {
        #region Version Information
        /// <summary>
        /// Read once from the assembly's informational version attribute. Indexing [0] requires
        /// that attribute to exist; without it the static initializer throws and the whole type
        /// becomes unusable.
        /// </summary>
        private static readonly string version = ((AssemblyInformationalVersionAttribute[])typeof(MainWindowViewModel).Assembly.GetCustomAttributes(typeof(AssemblyInformationalVersionAttribute), false))[0].InformationalVersion;
        /// <summary>
        /// Shown in the About dialog with a "Version " prefix added to the raw attribute text.
        /// </summary>
        public static string Version { get { return "Version " + version; } }
        #endregion

        #region Construction

        /// <summary>
        /// Read the same way as the version, so it also requires the attribute to be present. It is
        /// shown in status bar 1 whenever no configuration is open, and in the About dialog.
        /// </summary>
        private static readonly string copyright = ((AssemblyCopyrightAttribute[])typeof(MainWindowViewModel).Assembly.GetCustomAttributes(typeof(AssemblyCopyrightAttribute), false))[0].Copyright;
        private static readonly string form_title = "DFR+";
        /// <summary>
        /// Appended to the YAML text before hashing, both when saving and when checking on open.
        /// Changing it makes every existing file report as modified by an external editor.
        /// </summary>
        private static readonly string checksum_salt = "<checksum-salt>";
        /// <summary>
        /// Maps the view-model type of a tab to a small code that the hidden-tab error checks
        /// switch on. Only tabs that can be collapsed are looked up, so each collapsible tab type
        /// needs an entry; any other type reaching the lookup would throw KeyNotFoundException.
        /// </summary>
        private Dictionary<Type, int> typeDict = new Dictionary<Type, int>
        {
            { typeof(SyncClockViewModel), 0 },
            { typeof(FaultProcessorViewModel), 1 },
            { typeof(CDCProcessorViewModel), 2 },
            { typeof(CDCCalculationViewModel), 3 },
            { typeof(PMUProcessorViewModel), 4 },
            { typeof(PMUCalculationViewModel), 5 },
        };
        /// <summary>
        /// Marks a configuration that has never been stamped. The code compares against it before
        /// any DateTime.Parse of timestamp, and CmdSaveConfig replaces it with the current time on
        /// the first save.
        /// </summary>
        private readonly string no_timestamp = "No Timestamp";

        /// <summary>
        /// Its FileName is also the file that CmdShowChanges reads back from disk, so Save As keeps
        /// it equal to the saved path.
        /// </summary>
        private OpenFileDialog openFileDialog1;
        /// <summary>
        /// Its FileName doubles as the path of the open document. An empty name makes CmdSaveConfig
        /// fall back to Save As, and makes ValidateConfig demand a save before export.
        /// </summary>
        private SaveFileDialog saveFileDialog1;
        /// <summary>
        /// Shared by ImportConfig and CmdCompareConfigs. The chosen file only supplies a base name;
        /// its extension is swapped for .SCF, .CCF and .TCF, so choosing either the SCF or the CCF
        /// opens the same set of files.
        /// </summary>
        private OpenFileDialog openFileDialog2;
        /// <summary>
        /// Export target. Its FileName mirrors the document path after open and save, is used to
        /// restore saveFileDialog1 when Save As is cancelled, and its base name names every
        /// exported and archived file.
        /// </summary>
        private SaveFileDialog saveFileDialog2;
        private Preferences Preferences;

        /// <summary>
        /// Initializes a new instance of the MainWindowViewModel class.
        /// </summary>
        public MainWindowViewModel()
        {
            // initialize logic
            openFileDialog1 = new OpenFileDialog
            {
                Filter = "DFRconfig Files (*.DFRconfig)|*.DFRconfig|All Files (*.*)|*.*"
            };
            saveFileDialog1 = new SaveFileDialog
            {
                Filter = "DFRconfig Files (*.DFRconfig)|*.DFRconfig|All Files (*.*)|*.*",
                OverwritePrompt = true
            };
            openFileDialog2 = new OpenFileDialog
            {
                Filter = "SCF Files (*.scf)|*.scf|CCF Files (*.ccf)|*.ccf|All Files (*.*)|*.*"
            };
            saveFileDialog2 = new SaveFileDialog
            {
                Filter = "SCF Files (*.scf)|*.scf|All Files (*.*)|*.*",
                OverwritePrompt = true
            };
            // Preferences are loaded from a machine-wide YAML file under the common application
            // data folder when it exists; otherwise factory defaults are applied.
            Preferences = new Preferences();
            string appDataFile = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Belvatia Tech\\DFR Tools"), "DFR Configurator.yaml");
            if (File.Exists(appDataFile))
            {
                Preferences.Load(appDataFile, false);
            }
            else Preferences.ResetToFactory();
            // Tabs are appended in display order. The Recorder, Memory, Communications, Analog and
            // Digital tabs start visible and are never collapsed here; the others start collapsed
            // and are shown by feature flags or factory mode.
            TabControl = new List<TabItem>();

            recorderViewModel = new RecorderViewModel();
            tab_Recorder = new TabItem("Recorder", recorderViewModel, Visibility.Visible);
            // Subscribes to the shared Information properties so that flag and size changes
            // reshape the other tabs; see RecorderPropertyChanged.
            Information.Properties.PropertyChanged += RecorderPropertyChanged;
            TabControl.Add(tab_Recorder);

            syncClockViewModel = new SyncClockViewModel();
            tab_SCM = new TabItem("Sync Clock", syncClockViewModel, Visibility.Collapsed);
            TabControl.Add(tab_SCM);

            memoryViewModel = new MemoryViewModel();
            tab_Memory = new TabItem("Memory", memoryViewModel, Visibility.Visible);
            // Subscribes to the shared Memory properties; only is_60Hz is acted on.
            Memory.Properties.PropertyChanged += MemoryPropertyChanged;
            TabControl.Add(tab_Memory);

            communicationsViewModel = new CommunicationsViewModel();
            TabControl.Add(new TabItem("Communications", communicationsViewModel, Visibility.Visible));
            
            // Graphs have no tab of their own but take part in new, load, save and export like the
            // other features.
            graphViewModel = new GraphViewModel();

            faultProcessorViewModel = new FaultProcessorViewModel();
            tab_Fault_Processors = new TabItem("Frequency Triggers", faultProcessorViewModel, Visibility.Collapsed);
            TabControl.Add(tab_Fault_Processors);

            analogSignalViewModel = new AnalogSignalViewModel();
            // The analog table asks this view model to add calculations, because the target tab
            // (DDR or PMU) depends on recorder flags held here.
            analogSignalViewModel.AddCalculation = AddCalculation;
            tab_Analogs = new TabItem("Analog Inputs", analogSignalViewModel, Visibility.Visible);
            TabControl.Add(tab_Analogs);

            digitalSignalViewModel = new DigitalSignalViewModel();
            digitalSignalViewModel.AddEvent = AddEvent;
            tab_Digitals = new TabItem("Digital Inputs", digitalSignalViewModel, Visibility.Visible);
            TabControl.Add(tab_Digitals);

            cdcProcessorViewModel = new CDCProcessorViewModel();
            tab_CDC_Processor = new TabItem("DDR Processor", cdcProcessorViewModel, Visibility.Collapsed);
            TabControl.Add(tab_CDC_Processor);

            cdcCalculationViewModel = new CDCCalculationViewModel();
            tab_CDC_Calculations = new TabItem("DDR", cdcCalculationViewModel, Visibility.Collapsed);
            TabControl.Add(tab_CDC_Calculations);

            pmuProcessorViewModel = new PMUProcessorViewModel();
            tab_PMU_Processor = new TabItem("PMU Processor", pmuProcessorViewModel, Visibility.Collapsed);
            TabControl.Add(tab_PMU_Processor);

            pmuCalculationViewModel = new PMUCalculationViewModel();
            tab_PMU_Calculations = new TabItem("DDR / PMU", pmuCalculationViewModel, Visibility.Collapsed);
            TabControl.Add(tab_PMU_Calculations);

            // Wiring happens only after every child view model exists, since each assignment hands
            // one child's method to another. The recorder, sync-clock and memory tabs call the
            // three UpdateTmax methods when their settings change.
            Preferences.Analog_ValidateTriggers = analogSignalViewModel.ValidateTriggers;
            recorderViewModel.Fault_UpdateTmax = faultProcessorViewModel.UpdateTmax;
            recorderViewModel.Analog_UpdateTmax = analogSignalViewModel.UpdateTmax;
            recorderViewModel.Digital_UpdateTmax = digitalSignalViewModel.UpdateTmax;
            syncClockViewModel.Fault_UpdateTmax = faultProcessorViewModel.UpdateTmax;
            syncClockViewModel.Analog_UpdateTmax = analogSignalViewModel.UpdateTmax;
            syncClockViewModel.Digital_UpdateTmax = digitalSignalViewModel.UpdateTmax;
            memoryViewModel.Fault_UpdateTmax = faultProcessorViewModel.UpdateTmax;
            memoryViewModel.Analog_UpdateTmax = analogSignalViewModel.UpdateTmax;
            memoryViewModel.Digital_UpdateTmax = digitalSignalViewModel.UpdateTmax;
            // Fault processors resolve their signal by channel number through the analog view
            // model, and analog signals ask back whether a frequency trigger is valid and whether
            // a calculation or event is in use by DDR or PMU.
            faultProcessorViewModel.GetSignalByChannelNumber = analogSignalViewModel.GetSignalByChannelNumber;
            analogSignalViewModel.ValidateFrequencyTrigger = faultProcessorViewModel.ValidateFrequencyTrigger;
            analogSignalViewModel.IsCalcInCDC = cdcCalculationViewModel.IsCalcInCDC;
            analogSignalViewModel.IsCalcInPMU = pmuCalculationViewModel.IsCalcInPMU;
            digitalSignalViewModel.IsEventInCDC = cdcCalculationViewModel.IsEventInCDC;
            digitalSignalViewModel.IsEventInPMU = pmuCalculationViewModel.IsEventInPMU;
            
            // Leaves the window hidden with the dirty flag disabled until a configuration is
            // opened, created or imported.
            ClearWindow();
        }

        #endregion

        #region Configuration Files
        
        /// <summary>
        /// Resets every feature to its defaults. Callers follow it with UpdateWindow, which clears
        /// whatever dirtiness the resets raised.
        /// </summary>
        public void NewConfig()
        {
            // The sentinel forces CmdSaveConfig to stamp the time on the first save.
            timestamp = no_timestamp;
            timestamp_hex = "";

            recorderViewModel.New();
            syncClockViewModel.New();
            memoryViewModel.New();
            communicationsViewModel.New();
            graphViewModel.New();
            faultProcessorViewModel.New();
            analogSignalViewModel.New();
            digitalSignalViewModel.New();
            cdcProcessorViewModel.New();
            cdcCalculationViewModel.New();
            pmuProcessorViewModel.New();
            pmuCalculationViewModel.New();
        }

        /// <summary>
        /// Attempts to open a DFR Configuration File (*.DFRconfig).
        /// </summary>
        /// <param name="filename">Filename of the configuration file.</param>
        /// <returns>True on success; false otherwise.</returns>
        public bool OpenConfig(string filename)
        {
            // Stays 0 when loading fails, so every early return and a file carrying
            // configuration_version 0 both make the method report false.
            int version = 0;
            using (StreamReader file = new StreamReader(filename))
            {
                // StreamReader constructor has already ensured non-null

                string str = file.ReadToEnd();
                DFRconfig dfr_config = null;

                // The default YamlDotNet deserializer is used; any parse or mapping error is
                // caught below and reported as an invalid file.
                IDeserializer deserializer = new DeserializerBuilder().Build();
                try
                {
                    dfr_config = deserializer.Deserialize<DFRconfig>(str);
                }
                catch
                {
                    MessageBox.Show("Invalid DFRconfig file. Unable to open.", "Error EOC02", MessageBoxButton.OK, MessageBoxImage.Hand);
                    return false;
                }

                // Everything after the last colon is dropped before hashing. SaveConfig appends "
                // hash" to the YAML text, so the hashes agree only when the written YAML ends at
                // that colon and the appended hash becomes the value of the last key, which is
                // read back as file_check.
                str = str.Remove(str.LastIndexOf(':') + 1);
                string hash = MD5.Hash(str + checksum_salt);
                // A mismatch only warns. The user may still open the file; answering No, which is
                // the default button, returns false.
                if (!hash.Equals(dfr_config.file_check))
                {
                    MessageBox.Show("This configuration file has been modified by an external editor.", "Modified Configuration", MessageBoxButton.OK, MessageBoxImage.Warning);
                    if (MessageBox.Show("Open modified configuration?", "Modified Configuration", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) == MessageBoxResult.No) return false;
                }

                // Loading happens even for a version of 0, but the false return then makes
                // CmdOpenConfig discard the file names and report an unsupported version.
                version = dfr_config.configuration_version;
                LoadConfig(dfr_config);
            }
            return (version > 0);
        }
        
        /// <summary>
        /// Opens a System Configuration File (*.scf).
        /// Opens a CDC Configuration File (*.ccf) if one exists.
        /// Opens a Trigger Configuration File (*.tcf).
        /// Creates a new DFR Configuration from the settings in the three configuration files.
        /// Used to import legacy DR and DFR recorder settings that do not use the DFR Configuration file.
        /// This is a simple way to convert legacy configurations to the new *.DFRconfig format.
        /// </summary>
        private void ImportConfig()
        {
            // Same unsaved-changes prompt as the other document commands: Cancel aborts, Yes
            // aborts if the save is cancelled, and No discards the edits.
            if (Dirty.Flag.IsDirty)
            {
                MessageBoxResult result = MessageBox.Show("Save changes?", "Configuration Modified", MessageBoxButton.YesNoCancel, MessageBoxImage.Warning);
                if (result == MessageBoxResult.Cancel) return;
                if (result == MessageBoxResult.Yes && !CmdSaveConfig(false)) return;
            }
            openFileDialog2.FileName = "";
            if (openFileDialog2.ShowDialog() == false)
            {
                // user cancelled
                return;
            }
            // From here on the window is cleared and dirty tracking is off. The early returns
            // below leave it hidden with an error in status bar 1.
            ClearWindow();
            // Clearing both names makes the first save of the imported configuration go through
            // Save As, so legacy files are never overwritten.
            saveFileDialog1.FileName = "";
            saveFileDialog2.FileName = "";

            SCF.SCF_File scf = new SCF.SCF_File(Path.ChangeExtension(openFileDialog2.FileName, ".SCF"));
            if (!scf.is_valid)
            {
                MessageBox.Show("Invalid SCF. Unable to open.", "Error EIC01", MessageBoxButton.OK, MessageBoxImage.Hand);
                status_bar_1 = "error opening SCF";
                return;
            }
            // On legacy DR, this higher value is currently used to mean "undefined".
            if (scf.configuration_info.timestamp == 7864320u)
            {
                // Normalising the sentinel to zero lets the timestamp fallback below treat it as a
                // missing timestamp.
                scf.configuration_info.timestamp = 0;
            }

            // The CCF is optional and its validity is not checked here. It is used for the
            // timestamp fallback and handed to the DFRconfig constructor.
            SCF.CCF_File ccf = new SCF.CCF_File(Path.ChangeExtension(openFileDialog2.FileName, ".CCF"));

            TCF.TCF_File tcf = new TCF.TCF_File(Path.ChangeExtension(openFileDialog2.FileName, ".TCF"));
            if (!tcf.is_valid)
            {
                MessageBox.Show("Invalid TCF. Unable to open.", "Error EIC02", MessageBoxButton.OK, MessageBoxImage.Hand);
                status_bar_1 = "error opening TCF";
                return;
            }
            // As with native files, a bad CRC only warns, and the default answer refuses to open.
            if (!tcf.is_crc_valid)
            {
                MessageBox.Show("The TCF has been modified by an external editor.", "Modified Configuration", MessageBoxButton.OK, MessageBoxImage.Warning);
                if (MessageBox.Show("Open modified configuration?", "Modified Configuration", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) == MessageBoxResult.No) return;
            }

            // Every board program must be a fault, continuous, PMU or empty program. Fault
            // programs are counted to check the analog channel count below.
            int fault_proc_count = 0;
            for (int board = 0; board < tcf.boards; board++)
            {
                if (!tcf.programs[board].is_fault && !tcf.programs[board].is_continuous && !tcf.programs[board].is_pmu && !tcf.programs[board].is_empty)
                {
                    MessageBox.Show("TCF contains unsupported DSP programs. Please contact Belvatia Tech for assistance.", "Error EIC04", MessageBoxButton.OK, MessageBoxImage.Hand);
                    status_bar_1 = "error opening TCF";
                    return;
                }
                if (tcf.programs[board].is_fault)
                {
                    ++fault_proc_count;
                }
                // Continuous programs are accepted with an information note, and import continues.
                if (tcf.programs[board].is_continuous)
                {
                    MessageBox.Show("The TCF includes Continuous non-PMU (DDR) settings. This type of configuration can be opened and saved, but exporting is not supported at this time.", "Limited Support", MessageBoxButton.OK, MessageBoxImage.Information);
                }
            }
            // Fault program count must match the SCF analog count. For example, 1 needs 16, 2
            // needs 32, and 4 accepts 48 or 64. Two fault programs with 48 analogs, or any count
            // of 3, is rejected.
            bool analog_count_mismatch;
            switch (fault_proc_count)
            {
                case 1:
                    analog_count_mismatch = scf.analog_signals.Count != 16;
                    break;
                case 2:
                    analog_count_mismatch = scf.analog_signals.Count != 32;
                    break;
                case 4:
                    analog_count_mismatch = (scf.analog_signals.Count != 48 && scf.analog_signals.Count != 64);
                    break;
                default:
                    analog_count_mismatch = true;
                    break;
            }
            if (analog_count_mismatch)
            {
                MessageBox.Show("TCF contains unsupported configuration." + Environment.NewLine + scf.analog_signals.Count + " analog signals on " + tcf.boards + " DCMs." + Environment.NewLine + Environment.NewLine + "Please contact Belvatia Tech for assistance.", "Error EIC03", MessageBoxButton.OK, MessageBoxImage.Hand);
                status_bar_1 = "error opening TCF";
                return;
            }

            // Timestamp fallback: a zero TCF timestamp takes the SCF value, and if that is also
            // zero it takes the CCF value when a valid CCF exists. Otherwise both stay zero and
            // the configuration ends up with no timestamp.
            if (tcf.recorder_info.timestamp == 0) // DR.Constants.TIMESTAMP_UNDEFINED
            {
                if (scf.configuration_info.timestamp == 0)
                {
                    if (ccf.is_valid)
                    {
                        MessageBox.Show("The SCF and TCF timestamps are zero. Using the CCF timestamp.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                        tcf.recorder_info.timestamp = ccf.configuration_info.timestamp;
                        scf.configuration_info.timestamp = ccf.configuration_info.timestamp;
                    }
                    else
                    {
                        MessageBox.Show("No timestamps found.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                    }
                }
                else
                {
                    MessageBox.Show("The TCF timestamp is zero. Using the SCF timestamp.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                    tcf.recorder_info.timestamp = scf.configuration_info.timestamp;
                }
            }

            // A mismatch is only reported, because the TCF value is the one used from here on.
            if (scf.configuration_info.timestamp != tcf.recorder_info.timestamp)
            {
                MessageBox.Show("The SCF timestamp does not match the TCF timestamp." + Environment.NewLine + "Using the TCF timestamp.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
            }

            if (tcf.recorder_info.timestamp == 0) // DR.Constants.TIMESTAMP_UNDEFINED
            {
                timestamp = no_timestamp;
                timestamp_hex = "";
            }
            else
            {
                // Converts the TCF value as seconds since 1970-01-01 into the long date and time
                // text used everywhere else. The decimal text put in timestamp_hex is replaced
                // when LoadConfig derives the hex form from this string.
                DateTime timeStampEpoch = DateTime.Parse("1970/01/01 00:00:00");
                timeStampEpoch = timeStampEpoch.AddSeconds(tcf.recorder_info.timestamp);
                timestamp = timeStampEpoch.ToLongDateString() + " " + timeStampEpoch.ToLongTimeString();
                timestamp_hex = string.Format("{0}", tcf.recorder_info.timestamp);
            }

            // The DFRconfig constructor turns the three legacy files into the native model, which
            // then loads like an opened file.
            DFRconfig dfr_config = new DFRconfig(scf, tcf, ccf, timestamp);
            LoadConfig(dfr_config);

            if (dfr_config.cdc_processor != null)
            {
                // Runs after LoadConfig has filled Information.Properties. The continuous program
                // is read from the TCF program slot at index number_of_DCMs, and the trailing 60
                // is passed unchanged.
                TCF.CDC_Program program = new TCF.CDC_Program(tcf.programs[Information.Properties.number_of_DCMs], scf.collection_info.output_rate, 60);
                // Input size is one more than the NO_TO_XFER field of the program's data segment.
                cdcProcessorViewModel.data_in_size = program.cdc_dseg.NO_TO_XFER + 1;
                cdcProcessorViewModel.dispatch_in.Clear();
                for (int i = 0; i < program.dispatch_in.Count; ++i)
                {
                    CDCProcessorViewModel.dispatch_t dispatch = new CDCProcessorViewModel.dispatch_t
                            {
                                action = program.dispatch_in[i].action,
                                data_ptr = program.dispatch_in[i].data_ptr
                            };
                    // Only the first channel_count input dispatches correspond to collected
                    // channels. They get 1-based collection order indexes and graph labels from
                    // the SCF; later entries keep their defaults.
                    if (i < scf.collection_info.channel_count)
                    {
                        dispatch.collection_order_index = 1 + i;
                        dispatch.graph_label = scf.GetSignalByCollectionOrderIndex(1 + i).graph_label;
                    }
                    cdcProcessorViewModel.dispatch_in.Add(dispatch);
                }
                cdcProcessorViewModel.dispatch_out.Clear();
                for (int i = 0; i < program.dispatch_out.Count; ++i)
                {
                    CDCProcessorViewModel.dispatch_t dispatch = new CDCProcessorViewModel.dispatch_t
                    {
                        action = program.dispatch_out[i].action,
                        data_ptr = program.dispatch_out[i].data_ptr
                    };
                    // Output dispatches are sorted by action. Calculation actions read two
                    // argument words from the program's xseg; the endianness and timestamp actions
                    // carry no arguments.
                    switch (dispatch.action)
                    {
                        // data from xseg
                        case (ushort)DR5hsk.CDC_Action.Digital_Event:
                        case (ushort)DR5hsk.CDC_Action.Period:
                        case (ushort)DR5hsk.CDC_Action.True_RMS:
                        case (ushort)DR5hsk.CDC_Action.Average:
                        case (ushort)DR5hsk.CDC_Action.Frequency:
                        case (ushort)DR5hsk.CDC_Action.Phasor:
                        case (ushort)DR5hsk.CDC_Action.RMS:
                        case (ushort)DR5hsk.CDC_Action.Negative_Sequence:
                        case (ushort)DR5hsk.CDC_Action.Positive_Sequence:
                        case (ushort)DR5hsk.CDC_Action.Zero_Sequence:
                        case (ushort)DR5hsk.CDC_Action.Power:
                        case (ushort)DR5hsk.CDC_Action.Power3:
                        case (ushort)DR5hsk.CDC_Action.Forced_Offset:
                        case (ushort)DR5hsk.CDC_Action.Subtract:
                        case (ushort)DR5hsk.CDC_Action.Load_Compensate:
                        case (ushort)DR5hsk.CDC_Action.Line_Temperature:
                        case (ushort)DR5hsk.CDC_Action.Uart3_Execute:
                            // each dispatch short encodes two shorts from the xseg
                            dispatch.arg1 = program.tcf_prog.program.xseg[dispatch.data_ptr - 1536 + 0];
                            // The xseg index is data_ptr minus 1536, with arg2 at the next index.
                            // For data_ptr 1540, arg1 is xseg[4] and arg2 is xseg[5].
                            dispatch.arg2 = program.tcf_prog.program.xseg[dispatch.data_ptr - 1536 + 1];
                            break;
                        // endianness
                        case (ushort)DR5hsk.CDC_Action.Write_Binary_Packet_LE:
                        case (ushort)DR5hsk.CDC_Action.Write_Binary_File_LE:
                            break;
                        // timestamps
                        case (ushort)DR5hsk.CDC_Action.Timestamp_GMT_H:
                        case (ushort)DR5hsk.CDC_Action.Timestamp_GMT_L:
                        case (ushort)DR5hsk.CDC_Action.Timestamp_DLC_H:
                        case (ushort)DR5hsk.CDC_Action.Timestamp_DLC_L:
                            break;
                        default:
                            // An unrecognised action stops the import with an exception, so the
                            // title and UpdateWindow steps below are skipped.
                            throw new Exception("ImportConfig() found an undefined data-out dispatch action.");
                    }
                    cdcProcessorViewModel.dispatch_out.Add(dispatch);
                }
            }

            // The "[unsaved]" tag keeps Save enabled and Show Changes disabled until the first
            // save.
            mainWindow_title = form_title + " [unsaved]";
            UpdateWindow();
        }

        /// <summary>
        /// Loads values from the configuration file into the editor view.
        /// The MD5 check is not tested here in order to make it easier to import legacy configuration files.
        /// </summary>
        /// <param name="dfr_config">An instance of the DFR configuration file object DFRconfig.</param>
        public void LoadConfig(DFRconfig dfr_config)
        {
            // The model's timestamp string becomes the document timestamp. Anything other than the
            // sentinel must parse with DateTime.Parse under the current culture.
            timestamp = dfr_config.timestamp;
            if (timestamp.Equals(no_timestamp))
            {
                timestamp_hex = "";
            }
            else
            {
                DateTime configDateTime = DateTime.Parse(timestamp);
                DateTime timeStampEpoch = DateTime.Parse("1970/01/01 00:00:00");
                // Hex form of the seconds since 1970-01-01. For example, 1970-01-02 00:00:00 is
                // 86400 seconds, which gives "00015180".
                timestamp_hex = string.Format("{0:X8}", (int)(configDateTime - timeStampEpoch).TotalSeconds);
            }
            // Recorder information loads first, since later steps read Information.Properties for
            // feature flags and the DCM count.
            recorderViewModel.Load(dfr_config.information);
            syncClockViewModel.Load(dfr_config.scm);
            memoryViewModel.Load(dfr_config.memory);
            communicationsViewModel.Load(dfr_config.communications);
            graphViewModel.Load(dfr_config.graphs);
            // Fault processors are loaded with the analog list. Their signal references are then
            // set again below, after the analog view model holds its own signals.
            faultProcessorViewModel.Load(dfr_config.fault_processors, dfr_config.analog_signals);
            analogSignalViewModel.Load(dfr_config.analog_signals);
            digitalSignalViewModel.Load(dfr_config.digital_groups, dfr_config.digital_signals);
            // old fault processor configs do not have a signal or trigger defined
            foreach (FaultProcessor fp in faultProcessorViewModel.FaultProcessors)
            {
                // Each fault processor's signal is looked up by channel number in the freshly
                // loaded analog signals before its frequency trigger is validated.
                fp.signal = analogSignalViewModel.GetSignalByChannelNumber(fp.channel_number);
                fp.ValidateFreqTrigger();
            }
            // make sure triggers are valid for signal type (also invalid types can exist in old configs)
            foreach (AnalogSignal signal in analogSignalViewModel.AnalogSignals)
            {
                signal.ValidateSignalType();
            }
            // DDR and PMU sections are optional; SaveConfig writes them only when the matching
            // feature is enabled. Their calculations are loaded after the analog and digital data
            // because they are matched against those collections.
            if (dfr_config.cdc_processor != null)
            {
                cdcProcessorViewModel.Load(dfr_config.cdc_processor);
                cdcCalculationViewModel.Load(dfr_config.cdc_analog_calcs, analogSignalViewModel.AnalogSignals);
                cdcCalculationViewModel.Load(dfr_config.cdc_digital_events, digitalSignalViewModel.DigitalGroups);
            }
            if (dfr_config.pmu_processor != null)
            {
                pmuProcessorViewModel.Load(dfr_config.pmu_processor);
                pmuCalculationViewModel.Load(dfr_config.pmu_analog_calcs, analogSignalViewModel.AnalogSignals);
                pmuCalculationViewModel.Load(dfr_config.pmu_digital_events, digitalSignalViewModel.DigitalGroups);
            }
            // Warns once about errors in collapsed tabs. DDR and PMU tabs are ignored when their
            // feature is off; sync clock and frequency trigger errors always count. Unlike
            // ValidateConfig, this only warns and the load continues.
            foreach (TabItem tab in tabControl)
            {
                if (tab.has_errors && tab.Visible == Visibility.Collapsed)
                {
                    switch (typeDict[tab.DataContext.GetType()])
                    {
                        case 2: // CDCProcessorViewModel
                        case 3: // CDCCalculationViewModel
                            if (!Information.Properties.has_CDC) continue;
                            break;
                        case 4: // PMUProcessorViewModel
                        case 5: // PMUCalculationViewModel
                            if (!Information.Properties.has_PMU) continue;
                            break;
                        default:
                            break;
                    }
                    MessageBox.Show("This configuration contains errors in features that are not yet supported." + Environment.NewLine + Environment.NewLine + "Please contact Belvatia Tech for assistance.", "Configuration Contains Errors", MessageBoxButton.OK, MessageBoxImage.Warning);
                    break;
                }
            }
        }

        /// <summary>
        /// Saves values from the editor view into the configuration file.
        /// </summary>
        /// <param name="file">StreamWriter for writing to the configuration file.</param>
        public DFRconfig SaveConfig(StreamWriter file)
        {
            // Builds a fresh model from the current view-model state. The returned object is also
            // used by the compare commands with a null writer.
            DFRconfig dfr_config = new DFRconfig();
            dfr_config.timestamp = timestamp;
            dfr_config.information = new DFRconfig_Information(recorderViewModel.information);
            // Sections for disabled features stay null, so LoadConfig skips them on the next open.
            if (Information.Properties.has_SCM)
            {
                dfr_config.scm = new DFRconfig_SyncClock(syncClockViewModel.sync_clock);
            }
            dfr_config.memory = new DFRconfig_Memory(memoryViewModel.memory);
            dfr_config.communications = new DFRconfig_Communications(communicationsViewModel.communications);
            dfr_config.graphs = new List<DFRconfig_Graph>();
            foreach (Graph graph in graphViewModel.graphs)
            {
                dfr_config.graphs.Add(new DFRconfig_Graph(graph));
            }
            dfr_config.fault_processors = new List<DFRconfig_Fault_Processor>();
            foreach (FaultProcessor fpd in faultProcessorViewModel.FaultProcessors)
            {
                // Fault processors on boards beyond the configured DCM count are left out of the
                // file.
                if (fpd.board_number <= Information.Properties.number_of_DCMs)
                {
                    dfr_config.fault_processors.Add(new DFRconfig_Fault_Processor(fpd));
                }
            }
            dfr_config.analog_signals = new List<DFRconfig_Analog_Signal>();
            foreach (AnalogSignal signal in analogSignalViewModel.AnalogSignals)
            {
                dfr_config.analog_signals.Add(new DFRconfig_Analog_Signal(signal));
            }
            dfr_config.digital_groups = new List<DFRconfig_Digital_Group>();
            foreach (DigitalGroup group in digitalSignalViewModel.DigitalGroups)
            {
                dfr_config.digital_groups.Add(new DFRconfig_Digital_Group(group));
            }
            dfr_config.digital_signals = new List<DFRconfig_Digital_Signal>();
            foreach (DigitalSignal signal in digitalSignalViewModel.DigitalSignals)
            {
                dfr_config.digital_signals.Add(new DFRconfig_Digital_Signal(signal));
            }
            if (Information.Properties.has_CDC)
            {
                dfr_config.cdc_processor = new DFRconfig_CDC_Processor(cdcProcessorViewModel.cdc_processor);
                dfr_config.cdc_analog_calcs = new List<DFRconfig_CDC_Analog_Calc>();
                foreach (CDCCalculation calc in cdcCalculationViewModel.CDCCalculations)
                {
                    dfr_config.cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(calc));
                }
                dfr_config.cdc_digital_events = new List<DFRconfig_CDC_Digital_Event>();
                foreach (CDCDigitalEvent evnt in cdcCalculationViewModel.CDCDigitalEvents)
                {
                    dfr_config.cdc_digital_events.Add(new DFRconfig_CDC_Digital_Event(evnt));
                }
            }
            if (Information.Properties.has_PMU)
            {
                dfr_config.pmu_processor = new DFRconfig_PMU_Processor(pmuProcessorViewModel.pmu_processor);
                dfr_config.pmu_analog_calcs = new List<DFRconfig_PMU_Analog_Calc>();
                foreach (PMUCalculation calc in pmuCalculationViewModel.PMUCalculations)
                {
                    dfr_config.pmu_analog_calcs.Add(new DFRconfig_PMU_Analog_Calc(calc));
                }
                dfr_config.pmu_digital_events = new List<DFRconfig_PMU_Digital_Event>();
                foreach (PMUDigitalEvent evnt in pmuCalculationViewModel.PMUDigitalEvents)
                {
                    dfr_config.pmu_digital_events.Add(new DFRconfig_PMU_Digital_Event(evnt));
                }
            }

            ISerializer serializer = new SerializerBuilder().Build();
            // Trimming trailing whitespace makes the hashed text end exactly where the hash is
            // appended, which is the text OpenConfig recovers by cutting after the last colon.
            string yaml = serializer.Serialize(dfr_config).TrimEnd(Array.Empty<char>());

            string hash = MD5.Hash(yaml + checksum_salt);

            // The file holds the YAML followed by a space and the hex digest on the same final
            // line.
            file.WriteLine(yaml + " " + hash);

            return dfr_config;
        }

        #endregion

        #region View Management

        /// <summary>
        /// Checks the configuration for errors before it is exported.
        /// No errors are tolerated because the export will be used to produce files for the recorder.
        /// </summary>
        /// <returns>Non-zero if configuration has errors that prevent exporting.</returns>
        private int ValidateConfig()
        {
            // validation for power
            bool ValidatePower(AnalogSignal amps, string description)
            {
                // Finds the phase-to-neutral AC voltage with the same IV pair and phase as the
                // given current; exactly one must match.
                var matches = analogSignalViewModel.AnalogSignals.Where(x => x.signalType == Analog.SignalType.AC_Voltage_pn && x.iv_pair == amps.iv_pair && x.phase == amps.phase);
                if (matches.Count() != 1)
                {
                    MessageBox.Show(description + " must have exactly one matching voltage signal." + Environment.NewLine
                                  + "Match voltage to current by IV Pair and Phase." + Environment.NewLine
                                  + "Single phase calculations may have phase set to None.", "Power Calc Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                    return false;
                }
                // Voltage and current count as on the same board when their collection orders
                // differ by a multiple of number_of_DCMs. With 4 DCMs, orders 6 and 2 pass (6 - 2
                // = 4, remainder 0), while 6 and 3 fail (remainder 3).
                if ((amps.collection_order - matches.First().collection_order) % Information.Properties.number_of_DCMs > 0)
                {
                    MessageBox.Show("Voltage and Current signals for " + description + " must be on the same board.", "Power Calc Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                    return false;
                }
                return true;
            }

            // Not supported yet
            if (Information.Properties.has_CDC)
            {
                // Error codes returned by this method: -1 for DDR or hidden-tab errors, -2 for
                // 3-phase triggers, -3 for power calculations, -4 for a missing PMU frequency, and
                // -5 when the user declines or cancels the required save. ExportConfig only checks
                // for non-zero.
                MessageBox.Show("Export for Continuous non-PMU is not yet supported.", "Configuration Contains DDR", MessageBoxButton.OK, MessageBoxImage.Warning);
                return -1;
            }

            // Can have errors in hidden tabs
            foreach (TabItem tab in tabControl)
            {
                // Same hidden-tab rule as in LoadConfig, but here any counted error blocks the
                // export.
                if (tab.has_errors && tab.Visible == Visibility.Collapsed)
                {
                    switch (typeDict[tab.DataContext.GetType()])
                    {
                        case 2: // CDCProcessorViewModel
                        case 3: // CDCCalculationViewModel
                            if (!Information.Properties.has_CDC) continue;
                            break;
                        case 4: // PMUProcessorViewModel
                        case 5: // PMUCalculationViewModel
                            if (!Information.Properties.has_PMU) continue;
                            break;
                        default:
                            break;
                    }
                    MessageBox.Show("This configuration contains errors in features that are not yet supported." + Environment.NewLine + Environment.NewLine + "Please contact Belvatia Tech for assistance.", "Configuration Contains Errors", MessageBoxButton.OK, MessageBoxImage.Hand);
                    return -1;
                }
            }

            // Check validity of 3-phase triggers
            foreach (AnalogSignal signal in analogSignalViewModel.AnalogSignals)
            {
                // Only enabled three-phase trigger types are checked. All other triggers pass.
                switch (signal.trigger.triggerType)
                {
                    case Analog.TriggerType.VOLTS_3:
                    case Analog.TriggerType.AMPS_3:
                    case Analog.TriggerType.VOLTS_3X:
                        if (signal.trigger.trigger_enabled)
                        {
                            // Group rules for an enabled three-phase trigger: it sits on phase C
                            // with a non-zero group, the group has 3 or 4 signals of the same type
                            // including phases A and B, and a fourth signal has phase ' '. For
                            // example, a group of A, B, C passes, and A, B, C, C fails.
                            if (signal.phase != 'C')
                            {
                                MessageBox.Show(Analog.TriggerTypes[signal.trigger.triggerType] + " trigger requirements on channel " + signal.channel_number + " are incomplete." + Environment.NewLine + Environment.NewLine + "Must set three-phase triggers on phase C.", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                                return -2;
                            }
                            if (signal.group == 0)
                            {
                                MessageBox.Show(Analog.TriggerTypes[signal.trigger.triggerType] + " trigger requirements on channel " + signal.channel_number + " are incomplete." + Environment.NewLine + Environment.NewLine + "Group not set. Set matching Group on three signals of the same Signal Type.", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                                return -2;
                            }
                            // The group count includes the triggering signal itself.
                            var matches = analogSignalViewModel.AnalogSignals.Where(x => x.signalType == signal.signalType && x.group == signal.group);
                            if (matches.Count() < 3)
                            {
                                MessageBox.Show(Analog.TriggerTypes[signal.trigger.triggerType] + " trigger requirements on channel " + signal.channel_number + " are incomplete." + Environment.NewLine + Environment.NewLine + "Not enough signals in the group. Set matching Group on at least three signals of the same Signal Type.", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                                return -2;
                            }
                            if (matches.Count() > 4)
                            {
                                MessageBox.Show(Analog.TriggerTypes[signal.trigger.triggerType] + " trigger requirements on channel " + signal.channel_number + " are incomplete." + Environment.NewLine + Environment.NewLine + "Too many signals in the group. Set matching Group on no more than four signals of the same Signal Type.", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                                return -2;
                            }
                            if (matches.Where(x => x.phase == 'A').Count() == 0)
                            {
                                MessageBox.Show(Analog.TriggerTypes[signal.trigger.triggerType] + " trigger requirements on channel " + signal.channel_number + " are incomplete." + Environment.NewLine + Environment.NewLine + "Could not find phase A. Set matching Group on three signals of the same Signal Type.", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                                return -2;
                            }
                            if (matches.Where(x => x.phase == 'B').Count() == 0)
                            {
                                MessageBox.Show(Analog.TriggerTypes[signal.trigger.triggerType] + " trigger requirements on channel " + signal.channel_number + " are incomplete." + Environment.NewLine + Environment.NewLine + "Could not find phase B. Set matching Group on three signals of the same Signal Type.", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                                return -2;
                            }
                            if (matches.Count() == 4)
                            {
                                if (matches.Where(x => x.phase == ' ').Count() == 0)
                                {
                                    MessageBox.Show(Analog.TriggerTypes[signal.trigger.triggerType] + " trigger requirements on channel " + signal.channel_number + " is incomplete." + Environment.NewLine + Environment.NewLine + "The fourth signal of a Group must have no phase.", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                                    return -2;
                                }
                            }
                        }
                        break;
                    default:
                        break;
                }
            }

            // Check validity of power calcs
            if (Information.Properties.has_CDC)
            {
                foreach (CDCCalculation calc in cdcCalculationViewModel.CDCCalculations)
                {
                    // Single-phase power needs one matching voltage on the same board. Three-phase
                    // power checks phase A on the calculation's own signal, then finds exactly one
                    // phase B and one phase C current in the same group and checks each of them
                    // the same way.
                    if (calc.calc == CDC.Calc.power)
                    {
                        if (!ValidatePower(calc.signal, "'" + calc.description + "'")) return -3;
                    }
                    else if (calc.calc == CDC.Calc.power3)
                    {
                        if (!ValidatePower(calc.signal, "'" + calc.description + "' phase A")) return -3;
                        var matches = analogSignalViewModel.AnalogSignals.Where(x => x.signalType == Analog.SignalType.AC_Current && x.group == calc.signal.group && x.phase == 'B');
                        if (matches.Count() != 1)
                        {
                            MessageBox.Show("'" + calc.description + "' must have exactly one matching phase B current signal." + Environment.NewLine
                                          + "Group current signals by Group number and unique Phase.", "Power Calc Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                            return -3;
                        }
                        if (!ValidatePower(matches.First(), "'" + calc.description + "' phase B")) return -3;
                        matches = analogSignalViewModel.AnalogSignals.Where(x => x.signalType == Analog.SignalType.AC_Current && x.group == calc.signal.group && x.phase == 'C');
                        if (matches.Count() != 1)
                        {
                            MessageBox.Show("'" + calc.description + "' must have exactly one matching phase C current signal." + Environment.NewLine
                                          + "Group current signals by Group number and unique Phase.", "Power Calc Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                            return -3;
                        }
                        if (!ValidatePower(matches.First(), "'" + calc.description + "' phase C")) return -3;
                    }
                }
            }

            // PMU needs at least one frequency
            if (Information.Properties.has_PMU)
            {
                bool found = false;
                // Any Frequency calculation satisfies the rule; the loop does not stop at the
                // first match.
                foreach (PMUCalculation calc in pmuCalculationViewModel.PMUCalculations)
                {
                    if (calc.calc == PMU.Calc.frequency) found = true;
                }
                if (!found)
                {
                    MessageBox.Show("PMU must have at least one Frequency calculation.", "PMU Error", MessageBoxButton.OK, MessageBoxImage.Hand);
                    return -4;
                }
            }

            // File is not saved
            if (Dirty.Flag.IsDirty || saveFileDialog1.FileName.Length == 0 || timestamp.Equals(no_timestamp))
            {
                // Exporting archives the saved DFRconfig file and uses its timestamp. A dirty,
                // never-saved or unstamped configuration is saved first, and declining or
                // cancelling aborts with -5.
                if (MessageBox.Show("Configuration must be saved before exporting." + Environment.NewLine + "Save changes now?", "Configuration Modified", MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.No) return -5;
                if (!CmdSaveConfig(true)) return -5;
            }

            return 0;
        }
        
        /// <summary>
        /// Exports the configuration to the SCF, TCF and CCF files chosen by the user.
        /// A timestamped copy of the DFRconfig file is kept beside them.
        /// </summary>
        private void ExportConfig()
        {
            // Validation may save the document, which also makes timestamp parseable for the steps
            // below.
            if (ValidateConfig() != 0) return;

            // The suggested export name is the record label.
            saveFileDialog2.FileName = Information.Properties.record_label;
            if (saveFileDialog2.ShowDialog() == false)
            {
                // user cancelled
                return;
            }
            DateTime configDateTime = DateTime.Parse(timestamp);
            DateTime time_stamp_epoch = DateTime.Parse("1970/01/01 00:00:00");
            // The same seconds count is written into both the SCF and the TCF, and names the
            // archive copies in hex.
            uint time_stamp = (uint)(configDateTime - time_stamp_epoch).TotalSeconds;
            // save a timestamped copy of the configuration in a lookup directory
            // (keep this action first, before any potential modifications to the config)
            string dir = Path.GetDirectoryName(saveFileDialog2.FileName);
            // Archive path for a copy of the saved configuration, placed beside the export. For
            // example, exporting "Station.scf" with timestamp 3B9ACA00 gives
            // "Station3B9ACA00.DFRconfig".
            string path = string.Format("{0}\\{1}{2:X8}.DFRconfig", dir, Path.GetFileNameWithoutExtension(saveFileDialog2.SafeFileName), time_stamp);
            // The copy is skipped when that path is the open document itself or already exists, so
            // an earlier archive is never overwritten.
            if (!path.Equals(saveFileDialog1.FileName) && !File.Exists(path))
            {
                File.Copy(saveFileDialog1.FileName, path);
            }

            // Empty legacy files sized for the configured analog count are filled in place by each
            // view model's Export.
            SCF.SCF_File scf = new SCF.SCF_File(Information.Properties.number_of_analogs);
            TCF.TCF_File tcf = new TCF.TCF_File(Information.Properties.number_of_analogs);
            scf.configuration_info.timestamp = time_stamp;
            tcf.recorder_info.timestamp = time_stamp;

            recorderViewModel.Export(scf, tcf);
            syncClockViewModel.Export(tcf, Information.Properties.has_SCM);
            memoryViewModel.Export(scf, tcf);
            communicationsViewModel.Export(tcf);
            graphViewModel.Export(scf);
            analogSignalViewModel.Export(scf);
            digitalSignalViewModel.Export(scf);
            // Fault processor export returns the per-board fault programs, which the analog and
            // digital views then extend with their trigger data.
            var list = faultProcessorViewModel.Export(tcf);
            analogSignalViewModel.Export(list, scf);
            digitalSignalViewModel.Export(list, scf);
            foreach(var fault in list)
            {
                // fault.index counts from zero and board_number from one, so index 0 pairs with
                // board 1. First throws if a board has no matching fault processor.
                FaultProcessor fp = faultProcessorViewModel.FaultProcessors.First(x => x.board_number == (1 + fault.index));
                if (fp.trigger_enabled)
                {
                    SCF.SCF_ChannelDefinition signal = scf.GetSignalByChannelNumber(fp.channel_number);
                    fault.SetFreqTrigger_Type((byte)DR5hsk.FaultAction.Post_Freq, signal.channel_id);
                    fault.SetFreqTrigger_DeadBandLimit(fp.dead_band_upper_limit, signal.secondary_calibration);
                    fault.CompileXSEG(signal.dispatch_list_index);
                }
                else
                {
                    // With the trigger off, the dead band is set with a calibration factor of 1.0
                    // and -1 is passed as the dispatch index when compiling the xseg.
                    fault.SetFreqTrigger_DeadBandLimit(fp.dead_band_upper_limit, 1.0);
                    fault.CompileXSEG(-1);
                }
            }
            if (Information.Properties.has_CDC)
            {
                // Each enabled continuous or PMU processor adds one program slot to the TCF board
                // count.
                tcf.boards++;
                // Sample size in bits: 32 per digital event beyond the first. For example, 3
                // events give 64.
                int sampleSize = 32 * (cdcCalculationViewModel.CDCDigitalEvents.Count - 1); // header is 32 bit
                SCF.CCF_File ccf = new SCF.CCF_File(Information.Properties.number_of_analogs, sampleSize, cdcCalculationViewModel.number_of_ccf_entries, scf.collection_info.output_rate, cdcCalculationViewModel.output_rate);
                TCF.CDC_Program program = cdcProcessorViewModel.Export(tcf);
                cdcCalculationViewModel.Export(program, scf, ccf, tcf.software_divisor);
                program.Export(tcf, (byte)cdcCalculationViewModel.number_of_ccf_entries);
                ccf.Save(Path.ChangeExtension(saveFileDialog2.FileName, ".CCF"));
            }
            if (Information.Properties.has_PMU)
            {
                tcf.boards++;
                // Sample size in bytes: 2 per calculation, 2 per digital event and 6 for
                // timestamps, less 1 per direct calculation. For example, 5 calculations (one
                // direct) and 2 events give 10 + 4 + 6 - 1 = 19.
                int sampleSize = (2 * pmuCalculationViewModel.PMUCalculations.Count) + (2 * pmuCalculationViewModel.PMUDigitalEvents.Count) + 6; // 6 bytes for timestamps
                sampleSize -= pmuCalculationViewModel.PMUCalculations.Count(x => x.calc == PMU.Calc.direct);
                int digitalSize = 32 * pmuCalculationViewModel.PMUDigitalEvents.Count;
                SCF.CCF_File ccf = new SCF.CCF_File(Information.Properties.number_of_analogs, sampleSize, digitalSize, scf.collection_info.output_rate, pmuCalculationViewModel.output_rate);
                // The size is passed to the program as a byte, so it must stay within 0–255 to
                // keep its value.
                TCF.PMU_Program program = pmuProcessorViewModel.Export(tcf, (byte)sampleSize);
                analogSignalViewModel.Export(program, scf);
                pmuCalculationViewModel.Export(program, scf, ccf);
                program.Export(tcf.programs);
                ccf.Save(Path.ChangeExtension(saveFileDialog2.FileName, ".CCF"));
            }
            // The SCF and TCF are written last, after every view model and processor has filled
            // them.
            scf.Save(Path.ChangeExtension(saveFileDialog2.FileName, ".SCF"));
            tcf.Save(Path.ChangeExtension(saveFileDialog2.FileName, ".TCF"));
            if (Information.Properties.has_CDC || Information.Properties.has_PMU)
            {
                // save a timestamped copy of the SCF/TCF/CCF in a lookup directory, overwriting the DFR configuration copy
                dir = Path.GetDirectoryName(saveFileDialog2.FileName);
                // Archive base name made of the export name plus the hex timestamp; each legacy
                // file is copied with its own extension, replacing any earlier copy.
                path = string.Format("{0}\\{1}{2:X8}", dir, Path.GetFileNameWithoutExtension(saveFileDialog2.SafeFileName), time_stamp);
                File.Copy(Path.ChangeExtension(saveFileDialog2.FileName, ".SCF"), path + ".SCF", true);
                File.Copy(Path.ChangeExtension(saveFileDialog2.FileName, ".TCF"), path + ".TCF", true);
                if (Information.Properties.has_CDC || Information.Properties.has_PMU)
                {
                    File.Copy(Path.ChangeExtension(saveFileDialog2.FileName, ".CCF"), path + ".CCF", true);
                }
            }
        }

        /// <summary>
        /// Sets the user interface to the default state.
        /// </summary>
        private void ClearWindow()
        {
            // Hiding the main content shows the empty canvas instead and updates every command
            // that depends on visibility.
            mainWindow_visibility = Visibility.Collapsed;
            mainWindow_title = form_title;
            status_bar_1 = copyright;
            status_bar_2 = "";
            status_bar_3 = "";

            // Do not fire observers on weird initial changes
            Dirty.Flag.Disable();
            // Disabling before clearing means nothing loaded or reset until UpdateWindow marks the
            // document as changed.
            Dirty.Flag.Clear();
        }

        /// <summary>
        /// Makes the user interface visible.
        /// </summary>
        private void UpdateWindow()
        {
            // Status bars show the station name, the long timestamp text and its hex form.
            status_bar_1 = recorderViewModel.information.station_name;
            status_bar_2 = timestamp;
            status_bar_3 = timestamp_hex;

            analogSignalViewModel.info_panel = Visibility.Collapsed;
            mainWindow_visibility = Visibility.Visible;
            // Every load, import and new configuration starts on the Recorder tab.
            SelectedItem = tab_Recorder;

            // Enable observers and clear dirty flag
            Dirty.Flag.Clear();
            // Clearing before enabling wipes any changes raised while the view models were being
            // filled, so the document starts clean.
            Dirty.Flag.Enable();
        }

        /// <summary>
        /// Called when the form is closing.
        /// </summary>
        /// <returns>True if closing should be cancelled; otherwise false.</returns>
        public bool OnClosing()
        {
            // Returning true asks the window to stay open. That happens on Cancel or when the
            // requested save is cancelled.
            if (Dirty.Flag.IsDirty)
            {
                MessageBoxResult result = MessageBox.Show("Save changes?", "Configuration Modified", MessageBoxButton.YesNoCancel, MessageBoxImage.Warning);
                if (result == MessageBoxResult.Cancel) return true;
                if (result == MessageBoxResult.Yes)
                {
                    if (!CmdSaveConfig(false)) return true;
                }
            }
            // Runs only when closing goes ahead.
            Preferences.ForceClose();
            return false;
        }

        #endregion

        #region Child Events
        /// <summary>
        /// Called when a property changes in the Information instance.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void RecorderPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Reacts to edits on the recorder tab that affect other tabs. Property names are
            // matched as literal strings.
            switch (e.PropertyName)
            {
                case "station_name":
                    status_bar_1 = recorderViewModel.information.station_name;
                    break;
                case "number_of_analogs":
                    // A new analog count resizes the fault processors, analog signals, digital
                    // groups and digital signals, and resets the graphs to their defaults.
                    faultProcessorViewModel.SetNumberOfDMCs();
                    analogSignalViewModel.SetNumberOfSignals();
                    digitalSignalViewModel.SetNumberOfGroups();
                    digitalSignalViewModel.SetNumberOfSignals();
                    graphViewModel.New();
                    break;
                case "has_SCM":
                    // The memory setting follows the SCM flag. The sync clock tab is shown only
                    // when factory mode is also on.
                    memoryViewModel.memory.use_scm_clock = recorderViewModel.information.has_SCM;
                    tab_SCM.Visible = Factory.Mode.Enabled && recorderViewModel.information.has_SCM ? Visibility.Visible : Visibility.Collapsed;
                    break;
                case "has_CDC":
                    // show_CDC drives the rest of the view. The calculation tab follows the flag
                    // alone, while the processor tab also needs factory mode.
                    show_CDC = recorderViewModel.information.has_CDC ? Visibility.Visible : Visibility.Collapsed;
                    tab_CDC_Processor.Visible = Factory.Mode.Enabled ? show_CDC : Visibility.Collapsed;
                    tab_CDC_Calculations.Visible = show_CDC;
                    break;
                case "has_PMU":
                    show_PMU = recorderViewModel.information.has_PMU ? Visibility.Visible : Visibility.Collapsed;
                    tab_PMU_Processor.Visible = Factory.Mode.Enabled ? show_PMU : Visibility.Collapsed;
                    tab_PMU_Calculations.Visible = show_PMU;
                    break;
            }
        }
        /// <summary>
        /// Called when a property changes in the Memory instance.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void MemoryPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            switch (e.PropertyName)
            {
                case "is_60Hz":
                    // The frequency test is shown only for 60 Hz systems.
                    faultProcessorViewModel.freq_test_enabled = Memory.Properties.is_60Hz ? Visibility.Visible : Visibility.Collapsed;
                    break;
            }
        }

        #endregion
        #region Find and Replace

        /// <summary>
        /// Seeds the Find and Replace dialog from the current cell: the column header picks the
        /// field index and the cell's text becomes the search text. Any other column, or no current
        /// cell, leaves field 0 and ",".
        /// </summary>
        private void CmdFindAndReplace()
        {
            int field_default = 0;
            string find_default = ",";
            // The command is enabled only on the analog and digital tabs, so every other case is
            // handled as digital.
            if (selectedItem == tab_Analogs)
            {
                if (analogSignalViewModel.current_cell.Column != null)
                {
                    DataGridColumn column = analogSignalViewModel.current_cell.Column;
                    if (column.Header is string header)
                    {
                        switch (header)
                        {
                            case "Description":
                                field_default = 0;
                                find_default = (analogSignalViewModel.current_cell.Item as AnalogSignal).identifier;
                                break;
                            case "Graph\nLabel":
                                field_default = 1;
                                find_default = (analogSignalViewModel.current_cell.Item as AnalogSignal).graph_label;
                                break;
                            case "Graph\nUnits":
                                field_default = 2;
                                find_default = (analogSignalViewModel.current_cell.Item as AnalogSignal).graph_units;
                                break;
                        }
                    }
                }
            }
            else
            {
                if (digitalSignalViewModel.current_cell.Column != null)
                {
                    DataGridColumn column = digitalSignalViewModel.current_cell.Column;
                    if (column.Header is string header)
                    {
                        switch (header)
                        {
                            case "Description":
                                field_default = 0;
                                find_default = (digitalSignalViewModel.current_cell.Item as DigitalSignal).identifier;
                                break;
                            case "Graph\nLabel":
                                field_default = 1;
                                find_default = (digitalSignalViewModel.current_cell.Item as DigitalSignal).graph_label;
                                break;
                            case "Group\nLabel":
                                field_default = 2;
                                find_default = (digitalSignalViewModel.current_cell.Item as DigitalSignal).digital_group.graph_label;
                                break;
                            case "Group\nDescription":
                                field_default = 3;
                                find_default = (digitalSignalViewModel.current_cell.Item as DigitalSignal).digital_group.identifier;
                                break;
                        }
                    }
                }
            }
            // The dialog opens at the shared dialog position, and its final position is stored
            // back even when it is cancelled.
            FindAndReplace findAndReplace = new FindAndReplace((selectedItem == tab_Analogs), field_default, find_default)
            {
                Top = Metrics.Properties.DialogWindow["Top"],
                Left = Metrics.Properties.DialogWindow["Left"]
            };
            // Replacements are applied only when the dialog returns true, to the table of the tab
            // that was selected.
            if (findAndReplace.ShowDialog() == true)
            {
                if (selectedItem == tab_Analogs)
                {
                    analogSignalViewModel.FindAndReplace(findAndReplace.column, findAndReplace.find, findAndReplace.replace);
                }
                else
                {
                    digitalSignalViewModel.FindAndReplace(findAndReplace.column, findAndReplace.find, findAndReplace.replace);
                }
            }
            Metrics.Properties.DialogWindow["Top"] = findAndReplace.Top;
            Metrics.Properties.DialogWindow["Left"] = findAndReplace.Left;
        }
        /// <summary>
        /// Item1 holds the calculation kind and Item2 the selected analog signals. DDR takes
        /// precedence over PMU, so Item1 must be a CDC.Calc when has_CDC is on and a PMU.Calc
        /// otherwise.
        /// </summary>
        private void AddCalculation(Tuple<object, IList> tuple)
        {
            IList items = tuple.Item2;
            if (Information.Properties.has_CDC)
            {
                CDC.Calc calc = (CDC.Calc)tuple.Item1;
                cdcCalculationViewModel.SelectedCalculations.Clear();
                foreach (AnalogSignal signal in items)
                {
                    cdcCalculationViewModel.Add(signal, calc);
                    // A frequency calculation also adds a phasor for the same signal. Two selected
                    // signals with Frequency therefore add four rows.
                    if (calc == CDC.Calc.frequency) cdcCalculationViewModel.Add(signal, CDC.Calc.phasor);
                }
                // Switches to the calculations tab so the user sees the new rows.
                SelectedItem = tab_CDC_Calculations;
            }
            else
            {
                PMU.Calc calc = (PMU.Calc)tuple.Item1;
                pmuCalculationViewModel.SelectedCalculations.Clear();
                foreach (AnalogSignal signal in items)
                {
                    pmuCalculationViewModel.Add(signal, calc);
                    if (calc == PMU.Calc.frequency) pmuCalculationViewModel.Add(signal, PMU.Calc.phasor);
                }
                SelectedItem = tab_PMU_Calculations;
            }
        }
        /// <summary>
        /// Adds the digital group as an event to DDR when has_CDC is on, otherwise to PMU, and
        /// switches to that tab.
        /// </summary>
        private void AddEvent(DigitalGroup group)
        {
            if (Information.Properties.has_CDC)
            {
                cdcCalculationViewModel.SelectedEvents.Clear();
                cdcCalculationViewModel.Add(group);
                SelectedItem = tab_CDC_Calculations;
            }
            else
            {
                pmuCalculationViewModel.SelectedEvents.Clear();
                pmuCalculationViewModel.Add(group);
                SelectedItem = tab_PMU_Calculations;
            }
        }
        #endregion

        #region View-Model Properties
        /// <summary>
        /// Exposes the shared factory-mode and dirty-flag objects for binding.
        /// </summary>
        public Factory factoryMode { get; set; } = Factory.Mode;
        public Dirty dirtyFlag { get; set; } = Dirty.Flag;
        public RecorderViewModel recorderViewModel { get; set; }
        public SyncClockViewModel syncClockViewModel { get; set; }
        public MemoryViewModel memoryViewModel { get; set; }
        public CommunicationsViewModel communicationsViewModel { get; set; }
        public GraphViewModel graphViewModel { get; set; }
        public FaultProcessorViewModel faultProcessorViewModel { get; set; }
        public AnalogSignalViewModel analogSignalViewModel { get; set; }
        public DigitalSignalViewModel digitalSignalViewModel { get; set; }
        public CDCProcessorViewModel cdcProcessorViewModel { get; set; }
        public CDCCalculationViewModel cdcCalculationViewModel { get; set; }
        public PMUProcessorViewModel pmuProcessorViewModel { get; set; }
        public PMUCalculationViewModel pmuCalculationViewModel { get; set; }

        private List<TabItem> tabControl;
        /// <summary>
        /// List of tabs bound to the window's tab control. Tab visibility is changed on the TabItem
        /// objects themselves, so the list is built once in the constructor.
        /// </summary>
        public List<TabItem> TabControl
        {
            get { return tabControl; }
            set
            {
                if (tabControl == value) return;
                tabControl = value;
                OnPropertyChanged("TabControl");
            }
        }

        private TabItem selectedItem;
        public TabItem SelectedItem
        {
            get { return selectedItem; }
            set
            {
                // Any real selection change turns the dirty flag off, and nothing in this setter
                // turns it back on.
                if (selectedItem == value) return;

                Dirty.Flag.Disable(); // don't fire trigger validation on new selection
                var old = selectedItem;
                selectedItem = value;
                OnPropertyChanged("SelectedItem");
                // Commands whose CanExecute depends on the selected tab are refreshed, except on
                // the first selection.
                if (old != null)
                {
                    cmd_find_and_replace.OnCanExecuteChanged();
                    cmd_reset_analog_columns.OnCanExecuteChanged();
                    cmd_reset_digital_columns.OnCanExecuteChanged();
                }
            }
        }

        /// <summary>
        /// The Analog, Digital, Recorder and Memory tabs are public; the others are private and
        /// only have their visibility changed here.
        /// </summary>
        public TabItem tab_Analogs;
        public TabItem tab_Digitals;
        private TabItem tab_SCM;
        private TabItem tab_Fault_Processors;
        private TabItem tab_CDC_Processor;
        private TabItem tab_PMU_Processor;
        private TabItem tab_CDC_Calculations;
        private TabItem tab_PMU_Calculations;
        public TabItem tab_Recorder;
        public TabItem tab_Memory;

        /// <summary>
        /// Unlike the other setters there is no equality check, so every assignment refreshes both
        /// bound properties and all visibility-dependent commands.
        /// </summary>
        private Visibility fMainWindowVisibility;
        public Visibility mainWindow_visibility
        {
            get { return this.fMainWindowVisibility; }
            set
            {
                this.fMainWindowVisibility = value;
                OnPropertyChanged("mainWindow_visibility");
                OnPropertyChanged("canvas_visiblity");
                cmd_save_config.OnCanExecuteChanged();
                cmd_close_config.OnCanExecuteChanged();
                cmd_show_changes.OnCanExecuteChanged();
                cmd_print_config.OnCanExecuteChanged();
                cmd_find_and_replace.OnCanExecuteChanged();
                cmd_preferences.OnCanExecuteChanged();
                cmd_compare_configs.OnCanExecuteChanged();
                cmd_export_config.OnCanExecuteChanged();
                cmd_reset_analog_columns.OnCanExecuteChanged();
                cmd_reset_digital_columns.OnCanExecuteChanged();
            }
        }
        /// <summary>
        /// Inverse of mainWindow_visibility. It is computed, so the main visibility setter raises
        /// its change.
        /// </summary>
        public Visibility canvas_visiblity
        {
            get
            {
                return (mainWindow_visibility == Visibility.Visible) ? Visibility.Collapsed : Visibility.Visible;
            }
        }

        private string fMainWindowTitle;
        public string mainWindow_title
        {
            get { return this.fMainWindowTitle; }
            set
            {
                // A title change can add or remove "[unsaved]", which Show Changes depends on.
                if (this.fMainWindowTitle == value) return;
                this.fMainWindowTitle = value;
                OnPropertyChanged("mainWindow_title");
                cmd_show_changes.OnCanExecuteChanged();
            }
        }

        private SimpleCommand fToggleFactoryMode;
        public SimpleCommand toggle_factory_mode
        {
            get
            {
                // Commands are created on first access and then reused, so CanExecuteChanged
                // always reaches the instance the view bound to.
                if (fToggleFactoryMode == null) fToggleFactoryMode = new SimpleCommand
                {
                    ExecuteDelegate = x => ToggleFactoryMode()
                };
                return fToggleFactoryMode;
            }
        }
        /// <summary>
        /// Factory mode shows the frequency trigger tab, and shows the sync clock, DDR processor
        /// and PMU processor tabs only when their feature flags are also on. The calculation tabs
        /// are not affected.
        /// </summary>
        private void ToggleFactoryMode()
        {
            Factory.Mode.Enabled = !Factory.Mode.Enabled;
            cmd_new_config.OnCanExecuteChanged();
            tab_Fault_Processors.Visible = Factory.Mode.Enabled ? Visibility.Visible : Visibility.Collapsed;
            tab_SCM.Visible = Factory.Mode.Enabled && recorderViewModel.information.has_SCM ? Visibility.Visible : Visibility.Collapsed;
            tab_CDC_Processor.Visible   = Factory.Mode.Enabled && recorderViewModel.information.has_CDC ? Visibility.Visible : Visibility.Collapsed;
            tab_PMU_Processor.Visible   = Factory.Mode.Enabled && recorderViewModel.information.has_PMU ? Visibility.Visible : Visibility.Collapsed;
        }

        private string fStatusBar1;
        public string status_bar_1
        {
            get { return this.fStatusBar1; }
            set
            {
                if (this.fStatusBar1 == value) return;

                this.fStatusBar1 = value;
                OnPropertyChanged("status_bar_1");
            }
        }

        private string fStatusBar2;
        public string status_bar_2
        {
            get { return this.fStatusBar2; }
            set
            {
                if (this.fStatusBar2 == value) return;

                this.fStatusBar2 = value;
                OnPropertyChanged("status_bar_2");
            }
        }

        /// <summary>
        /// The long date and time text of the document, or the no_timestamp sentinel. timestamp_hex
        /// holds the hex seconds since 1970-01-01, or is empty when there is no timestamp.
        /// </summary>
        private string timestamp;
        private string timestamp_hex;
        private string fStatusBar3;
        public string status_bar_3
        {
            get { return this.fStatusBar3; }
            set
            {
                if (this.fStatusBar3 == value) return;

                this.fStatusBar3 = value;
                OnPropertyChanged("status_bar_3");
            }
        }

        /// <summary>
        /// Visibility used for DDR parts of the view, set from has_CDC in RecorderPropertyChanged.
        /// show_PMU does the same for PMU.
        /// </summary>
        private Visibility fShowCDC = Visibility.Collapsed;
        public Visibility show_CDC
        {
            get { return this.fShowCDC; }
            set
            {
                if (this.fShowCDC == value) return;

                this.fShowCDC = value;
                OnPropertyChanged("show_CDC");
            }
        }

        private Visibility fShowPMU = Visibility.Collapsed;
        public Visibility show_PMU
        {
            get { return this.fShowPMU; }
            set
            {
                if (this.fShowPMU == value) return;

                this.fShowPMU = value;
                OnPropertyChanged("show_PMU");
            }
        }

        #endregion

        #region Commands

        private SimpleCommand fCmdNewConfig;
        public SimpleCommand cmd_new_config
        {
            get
            {
                // New Configuration is available only in factory mode.
                if (this.fCmdNewConfig == null)
                    this.fCmdNewConfig = new SimpleCommand
                    {
                        CanExecuteDelegate = x => Factory.Mode.Enabled,
                        ExecuteDelegate = x => CmdNewConfig()
                    };
                return this.fCmdNewConfig;
            }
        }
        private void CmdNewConfig()
        {
            if (Dirty.Flag.IsDirty)
            {
                MessageBoxResult result = MessageBox.Show("Save changes?", "Configuration Modified", MessageBoxButton.YesNoCancel, MessageBoxImage.Warning);
                if (result == MessageBoxResult.Cancel) return;
                if (result == MessageBoxResult.Yes && !CmdSaveConfig(false)) return;
            }
            // Clearing both names makes the first save of the new configuration go through Save
            // As.
            saveFileDialog1.FileName = "";
            saveFileDialog2.FileName = "";
            NewConfig();
            mainWindow_title = form_title + " [unsaved]";
            UpdateWindow();
        }

        private SimpleCommand fCmdOpenConfig;
        public SimpleCommand cmd_open_config
        {
            get
            {
                if (this.fCmdOpenConfig == null)
                    this.fCmdOpenConfig = new SimpleCommand
                    {
                        ExecuteDelegate = x => CmdOpenConfig()
                    };
                return this.fCmdOpenConfig;
            }
        }
        private void CmdOpenConfig()
        {
            if (Dirty.Flag.IsDirty)
            {
                MessageBoxResult result = MessageBox.Show("Save changes?", "Configuration Modified", MessageBoxButton.YesNoCancel, MessageBoxImage.Warning);
                if (result == MessageBoxResult.Cancel) return;
                if (result == MessageBoxResult.Yes && !CmdSaveConfig(false)) return;
            }

            // Cancelling the dialog leaves the current document untouched; from ClearWindow on,
            // the old document is gone even if opening fails.
            openFileDialog1.FileName = "";
            if (openFileDialog1.ShowDialog() == false)
            {
                // user cancelled
                return;
            }
            ClearWindow();
            if (OpenConfig(openFileDialog1.FileName))
            {
                // All three dialogs now point at the opened file, so Save overwrites it and Show
                // Changes reads it back.
                saveFileDialog1.FileName = openFileDialog1.FileName;
                saveFileDialog2.FileName = openFileDialog1.FileName;
                mainWindow_title = string.Format("{0} {1}", form_title, Path.GetFileNameWithoutExtension(openFileDialog1.SafeFileName));
                UpdateWindow();
            }
            else
            {
                // Any failure, including a refused checksum warning, ends with no document path
                // and this status message.
                saveFileDialog1.FileName = "";
                saveFileDialog2.FileName = "";
                status_bar_1 = "unsupported configuration version";
            }
        }

        private SimpleCommand fCmdSaveConfig;
        public SimpleCommand cmd_save_config
        {
            get
            {
                // The command parameter "SaveAs" selects Save As; any other parameter is a plain
                // save.
                if (this.fCmdSaveConfig == null)
                    this.fCmdSaveConfig = new SimpleCommand
                    {
                        CanExecuteDelegate = x => CmdSaveConfigCanExecute(Equals(x, "SaveAs")),
                        ExecuteDelegate = x => CmdSaveConfig(Equals(x, "SaveAs"))
                    };
                return this.fCmdSaveConfig;
            }
        }
        private bool CmdSaveConfigCanExecute(bool saveAs)
        {
            // Nothing can be saved while no configuration is shown. Save As is always allowed,
            // while Save needs changes or an imported or new configuration.
            if (mainWindow_visibility != Visibility.Visible) return false;
            if (saveAs) return true;
            return (Dirty.Flag.IsDirty || mainWindow_title.Contains("[unsaved]"));
        }
        private bool CmdSaveConfig(bool saveAs)
        {
            // With no document path, Save behaves as Save As.
            if (saveFileDialog1.FileName.Length == 0) saveAs = true;
            if (saveAs)
            {
                // The suggested name is "record label - station name".
                saveFileDialog1.FileName = Information.Properties.record_label + " - " + Information.Properties.station_name;
                // Cancelling restores the previous document path from saveFileDialog2, which
                // mirrors it.
                if (saveFileDialog1.ShowDialog() == false)
                {
                    // user cancelled
                    saveFileDialog1.FileName = saveFileDialog2.FileName;
                    return false;
                }          
                // The open dialog must follow the new path, because Show Changes reads that file
                // back.
                openFileDialog1.FileName = saveFileDialog1.FileName;
                saveFileDialog2.FileName = saveFileDialog1.FileName;
                mainWindow_title = string.Format("{0} {1}", form_title, Path.GetFileNameWithoutExtension(saveFileDialog1.SafeFileName));
            }

            // The timestamp is renewed only when something changed or the document was never
            // stamped, so re-saving an unchanged file keeps its stamp. For example, at 1970-01-02
            // 00:00:00 the hex text would be "00015180".
            if (Dirty.Flag.IsDirty || timestamp.Equals(no_timestamp))
            {
                DateTime configDateTime = DateTime.Now;
                timestamp = configDateTime.ToLongDateString() + " " + configDateTime.ToLongTimeString();
                status_bar_2 = timestamp;
                DateTime timeStampEpoch = DateTime.Parse("1970/01/01 00:00:00");
                timestamp_hex = string.Format("{0:X8}", (int)(configDateTime - timeStampEpoch).TotalSeconds);
                status_bar_3 = timestamp_hex;
            }

            // The previous file is kept as a .bak copy before it is overwritten.
            if (File.Exists(saveFileDialog1.FileName))
            {
                File.Copy(saveFileDialog1.FileName, saveFileDialog1.FileName + ".bak", true);
            }
            // The StreamWriter replaces the whole file, and disposing it flushes the YAML and
            // hash.
            using (StreamWriter file = new StreamWriter(saveFileDialog1.FileName))
            {
                SaveConfig(file);
            }

            // Clearing the flag and refreshing CanExecute disables Save until the next edit.
            Dirty.Flag.Clear();
            cmd_save_config.OnCanExecuteChanged();
            return true;
        }
        
        private SimpleCommand fCmdImportConfig;
        public SimpleCommand cmd_import_config
        {
            get
            {
                if (this.fCmdImportConfig == null)
                    this.fCmdImportConfig = new SimpleCommand
                    {
                        ExecuteDelegate = x => ImportConfig()
                    };
                return this.fCmdImportConfig;
            }
        }
        
        private SimpleCommand fCmdExportConfig;
        public SimpleCommand cmd_export_config
        {
            get
            {
                // Export is offered whenever a configuration is shown; the real checks happen in
                // ValidateConfig.
                if (this.fCmdExportConfig == null)
                    this.fCmdExportConfig = new SimpleCommand
                    {
                        CanExecuteDelegate = x => mainWindow_visibility == Visibility.Visible,
                        ExecuteDelegate = x => ExportConfig()
                    };
                return this.fCmdExportConfig;
            }
        }
        
        private SimpleCommand fCmdCloseConfig;
        public SimpleCommand cmd_close_config
        {
            get
            {
                if (this.fCmdCloseConfig == null)
                    this.fCmdCloseConfig = new SimpleCommand
                    {
                        CanExecuteDelegate = x => mainWindow_visibility == Visibility.Visible,
                        ExecuteDelegate = x => CmdCloseConfig()
                    };
                return this.fCmdCloseConfig;
            }
        }
        private void CmdCloseConfig()
        {
            if (Dirty.Flag.IsDirty)
            {
                MessageBoxResult result = MessageBox.Show("Save changes?", "Configuration Modified", MessageBoxButton.YesNoCancel, MessageBoxImage.Warning);
                if (result == MessageBoxResult.Cancel) return;
                if (result == MessageBoxResult.Yes && !CmdSaveConfig(false)) return;
            }
            // Closing only hides the editor; the view models keep their data until the next new,
            // open or import.
            ClearWindow();
        }

        private SimpleCommand fCmdOptions;
        public SimpleCommand cmd_preferences
        {
            get
            {
                if (this.fCmdOptions == null)
                    this.fCmdOptions = new SimpleCommand
                    {
                        CanExecuteDelegate = x => true,
                        ExecuteDelegate = x => CmdPreferences()
                    };
                return this.fCmdOptions;
            }
        }
        /// <summary>
        /// Preferences is a single dialog instance reused on every call, opened at the shared
        /// dialog position, which is stored back afterwards.
        /// </summary>
        private void CmdPreferences()
        {
            Preferences.Top  = Metrics.Properties.DialogWindow["Top"];
            Preferences.Left = Metrics.Properties.DialogWindow["Left"];
            Preferences.ShowDialog();
            Metrics.Properties.DialogWindow["Top"]  = Preferences.Top;
            Metrics.Properties.DialogWindow["Left"] = Preferences.Left;
        }

        private SimpleCommand fCmdFindAndReplace;
        public SimpleCommand cmd_find_and_replace
        {
            get
            {
                if (this.fCmdFindAndReplace == null)
                    this.fCmdFindAndReplace = new SimpleCommand
                    {
                        CanExecuteDelegate = x => mainWindow_visibility == Visibility.Visible && (SelectedItem == tab_Analogs || SelectedItem == tab_Digitals),
                        ExecuteDelegate = x => CmdFindAndReplace()
                    };
                return this.fCmdFindAndReplace;
            }
        }
        
        private SimpleCommand fCmdShowChanges;
        public SimpleCommand cmd_show_changes
        {
            get
            {
                if (this.fCmdShowChanges == null)
                    this.fCmdShowChanges = new SimpleCommand
                    {
                        CanExecuteDelegate = x => mainWindow_visibility == Visibility.Visible && !mainWindow_title.Contains("[unsaved]"),
                        ExecuteDelegate = x => CmdShowChanges()
                    };
                return this.fCmdShowChanges;
            }
        }
        private void CmdShowChanges()
        {
            string s1;
            // Reads the file last opened or saved. The command is disabled while the title says
            // "[unsaved]", so that path exists.
            using (StreamReader file = new StreamReader(openFileDialog1.FileName))
            {
                s1 = file.ReadToEnd();
            }
            // The file on disk is read back without its checksum check. Both sides go through the
            // same JSON-compatible serializer, so formatting differences do not count as changes,
            // and both leave file_check empty, as the editor's side does.
            DFRconfig dfr_config1 = new DeserializerBuilder().Build().Deserialize<DFRconfig>(s1);
            dfr_config1.file_check = null;
            ISerializer serializer = new SerializerBuilder().JsonCompatible().Build();
            string s2 = serializer.Serialize(dfr_config1);
            // StreamWriter.Null discards the output, so SaveConfig is used only to build the model
            // of the editor's current state.
            DFRconfig dfr_config2 = SaveConfig(StreamWriter.Null);
            string s3 = serializer.Serialize(dfr_config2);
            // Equal JSON text means no difference in any serialized field.
            if (s2.Equals(s3))
            {
                MessageBox.Show("No changes found.", "Show Changes", MessageBoxButton.OK, MessageBoxImage.Information);
            }
            else
            {
                // Header info for each side: station name, timestamp and file name, with the
                // editor side labelled "Editor".
                string[] info1 = { dfr_config1.information.station_name, dfr_config1.timestamp, Path.GetFileNameWithoutExtension(openFileDialog1.SafeFileName) };
                string[] info2 = { "Editor", timestamp, " " };
                Compare compare = new Compare(info1, s2, info2, s3)
                {
                    Title = string.Format("DFR+ Changes - {0}", Path.GetFileNameWithoutExtension(saveFileDialog1.SafeFileName)),
                    Top    = Metrics.Properties.DialogWindow["Top"],
                    Left   = Metrics.Properties.DialogWindow["Left"],
                    Width  = Metrics.Properties.DialogWindow["Width"],
                    Height = Metrics.Properties.DialogWindow["Height"],
                };
                compare.ShowDialog();
                Metrics.Properties.DialogWindow["Top"]    = compare.Top;
                Metrics.Properties.DialogWindow["Left"]   = compare.Left;
                Metrics.Properties.DialogWindow["Width"]  = compare.Width;
                Metrics.Properties.DialogWindow["Height"] = compare.Height;
            }
        }
        
        private SimpleCommand fCmdCompareConfigs;
        public SimpleCommand cmd_compare_configs
        {
            get
            {
                if (this.fCmdCompareConfigs == null)
                    this.fCmdCompareConfigs = new SimpleCommand
                    {
                        CanExecuteDelegate = x => mainWindow_visibility == Visibility.Visible,
                        ExecuteDelegate = x => CmdCompareConfigs()
                    };
                return this.fCmdCompareConfigs;
            }
        }
        private void CmdCompareConfigs()
        {
            openFileDialog2.FileName = "";
            if (openFileDialog2.ShowDialog() == false)
            {
                // user cancelled
                return;
            }

            // Builds a model from legacy SCF, TCF and CCF files, then shows it side by side with
            // the editor's state. Unlike import, a bad CRC only warns and there is no board or
            // channel check.
            SCF.SCF_File scf = new SCF.SCF_File(Path.ChangeExtension(openFileDialog2.FileName, ".SCF"));
            if (!scf.is_valid)
            {
                MessageBox.Show("Invalid SCF. Unable to open.", "Error ECC01", MessageBoxButton.OK, MessageBoxImage.Hand);
                return;
            }
            // On legacy DR, this higher value is currently used to mean "undefined".
            if (scf.configuration_info.timestamp == 7864320u)
            {
                scf.configuration_info.timestamp = 0;
            }

            SCF.CCF_File ccf = new SCF.CCF_File(Path.ChangeExtension(openFileDialog2.FileName, ".CCF"));

            TCF.TCF_File tcf = new TCF.TCF_File(Path.ChangeExtension(openFileDialog2.FileName, ".TCF"));
            if (!tcf.is_valid)
            {
                MessageBox.Show("Invalid TCF. Unable to open.", "Error ECC02", MessageBoxButton.OK, MessageBoxImage.Hand);
                return;
            }
            if (!tcf.is_crc_valid)
            {
                MessageBox.Show("This TCF has been modified by an external editor.", "CRC Error", MessageBoxButton.OK, MessageBoxImage.Warning);
            }

            if (tcf.recorder_info.timestamp == 0) // DR.Constants.TIMESTAMP_UNDEFINED
            {
                if (scf.configuration_info.timestamp == 0)
                {
                    if (ccf.is_valid)
                    {
                        MessageBox.Show("The SCF and TCF timestamps are zero. Using the CCF timestamp.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                        tcf.recorder_info.timestamp = ccf.configuration_info.timestamp;
                        scf.configuration_info.timestamp = ccf.configuration_info.timestamp;
                    }
                    else
                    {
                        MessageBox.Show("No timestamps found.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                    }
                }
                else
                {
                    MessageBox.Show("The TCF timestamp is zero. Using the SCF timestamp.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                    tcf.recorder_info.timestamp = scf.configuration_info.timestamp;
                }
            }
            if (scf.configuration_info.timestamp != tcf.recorder_info.timestamp)
            {
                MessageBox.Show("The SCF timestamp does not match the TCF timestamp." + Environment.NewLine + "Using the TCF timestamp.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
            }

            // A local that shadows the document timestamp; it describes only the legacy files
            // being compared.
            string timestamp = "No Timestamp";
            if (tcf.recorder_info.timestamp > 0) // DR.Constants.TIMESTAMP_UNDEFINED
            {
                DateTime timeStampEpoch = DateTime.Parse("1970/01/01 00:00:00");
                timeStampEpoch = timeStampEpoch.AddSeconds(tcf.recorder_info.timestamp);
                timestamp = timeStampEpoch.ToLongDateString() + " " + timeStampEpoch.ToLongTimeString();
            }
            ISerializer serializer = new SerializerBuilder().JsonCompatible().Build();
            // Both sides go through the same JSON serializer, so formatting differences are not
            // reported as changes.
            DFRconfig dfr_config1 = new DFRconfig(scf, tcf, ccf, timestamp);
            string s1 = serializer.Serialize(dfr_config1);
            DFRconfig dfr_config2 = SaveConfig(StreamWriter.Null);
            string s2 = serializer.Serialize(dfr_config2);
            // The compare window opens afterwards in both cases.
            if (s1.Equals(s2))
            {
                MessageBox.Show("The configurations are identical.", "Compare", MessageBoxButton.OK, MessageBoxImage.Information);
            }

            string[] info1 = {dfr_config1.information.station_name, dfr_config1.timestamp, Path.GetFileNameWithoutExtension(openFileDialog2.SafeFileName)};
            string file_name = Path.GetFileNameWithoutExtension(saveFileDialog1.SafeFileName);
            // An unsaved document is labelled "[unsaved]" in the header and title.
            if (file_name.Length == 0)
            {
                file_name = "[unsaved]";
            }
            string[] info2 = {dfr_config2.information.station_name, dfr_config2.timestamp, file_name};
            Compare compare = new Compare(info1, s1, info2, s2)
            {
                Title = string.Format("DFR+ Compare - {0} vs {1}", Path.GetFileNameWithoutExtension(openFileDialog2.SafeFileName), Path.GetFileNameWithoutExtension(file_name)),
                Top    = Metrics.Properties.DialogWindow["Top"],
                Left   = Metrics.Properties.DialogWindow["Left"],
                Width  = Metrics.Properties.DialogWindow["Width"],
                Height = Metrics.Properties.DialogWindow["Height"],
            };
            compare.ShowDialog();
            Metrics.Properties.DialogWindow["Top"]    = compare.Top;
            Metrics.Properties.DialogWindow["Left"]   = compare.Left;
            Metrics.Properties.DialogWindow["Width"]  = compare.Width;
            Metrics.Properties.DialogWindow["Height"] = compare.Height;
        }
        
        private SimpleCommand fCmdPrintConfig;
        public SimpleCommand cmd_print_config
        {
            get
            {
                if (this.fCmdPrintConfig == null)
                    this.fCmdPrintConfig = new SimpleCommand
                    {
                        CanExecuteDelegate = x => mainWindow_visibility == Visibility.Visible,
                        ExecuteDelegate = x => CmdPrintConfig()
                    };
                return this.fCmdPrintConfig;
            }
        }
        private void CmdPrintConfig()
        {
            // The printout header is the station name, the timestamp and the export file name in
            // brackets, each on its own line.
            DFRconfig_Print printer = new DFRconfig_Print(
                    recorderViewModel.information.station_name + "\n" +
                    timestamp + "\n" +
                    "[" + saveFileDialog2.SafeFileName + "]" + "\n",
                    recorderViewModel.information,
                    memoryViewModel.memory,
                    communicationsViewModel.communications,
                    analogSignalViewModel,
                    digitalSignalViewModel,
                    cdcCalculationViewModel,
                    pmuCalculationViewModel);
            printer.print();
        }

        private SimpleCommand fCmdResetAnalogColumns;
        public SimpleCommand cmd_reset_analog_columns
        {
            get
            {
                if (this.fCmdResetAnalogColumns == null)
                    this.fCmdResetAnalogColumns = new SimpleCommand
                    {
                        CanExecuteDelegate = x => mainWindow_visibility == Visibility.Visible && SelectedItem == tab_Analogs,
                        ExecuteDelegate = x => CmdResetAnalogColumns()
                    };
                return this.fCmdResetAnalogColumns;
            }
        }
        private void CmdResetAnalogColumns()
        {
            if (MessageBox.Show("Reset the columns of the Analog Inputs table to their default order and widths?", "Reset Analog Columns",
                                MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
            {
                // Clearing the stored column metrics and then reselecting the tab, from a Task.Run
                // task, lets the table pick up its default column order and widths when it is
                // shown again.
                Metrics.Properties.AnalogsTable.Clear();
                SelectedItem = null;
                Task.Run(() => SelectedItem = tab_Analogs);
            };
        }

        private SimpleCommand fCmdResetDigitalColumns;
        public SimpleCommand cmd_reset_digital_columns
        {
            get
            {
                if (this.fCmdResetDigitalColumns == null)
                    this.fCmdResetDigitalColumns = new SimpleCommand
                    {
                        CanExecuteDelegate = x => mainWindow_visibility == Visibility.Visible && SelectedItem == tab_Digitals,
                        ExecuteDelegate = x => CmdResetDigitalColumns()
                    };
                return this.fCmdResetDigitalColumns;
            }
        }
        private void CmdResetDigitalColumns()
        {
            if (MessageBox.Show("Reset the columns of the Digital Inputs table to their default order and widths?", "Reset Digital Columns",
                                MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
            {
                // Same clear-and-reselect sequence as the analog reset, applied to the digital
                // table.
                Metrics.Properties.DigitalsTable.Clear();
                SelectedItem = null;
                Task.Run(() => SelectedItem = tab_Digitals);
            };
        }
        
        private SimpleCommand fCmdAbout;
        public SimpleCommand cmd_about
        {
            get
            {
                if (this.fCmdAbout == null)
                    this.fCmdAbout = new SimpleCommand
                    {
                        ExecuteDelegate = x => CmdAbout()
                    };
                return this.fCmdAbout;
            }
        }
        private void CmdAbout()
        {
            // The About dialog opens at the shared dialog position, but its position is not stored
            // back.
            About about = new About(Version, copyright)
            {
                Top  = Metrics.Properties.DialogWindow["Top"],
                Left = Metrics.Properties.DialogWindow["Left"]
            };
            about.ShowDialog();
        }

        #endregion
    }
}
