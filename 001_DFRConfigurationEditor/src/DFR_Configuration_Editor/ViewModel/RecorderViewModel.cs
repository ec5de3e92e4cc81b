using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows;
using DFR_Configuration_Editor.Model;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// Wraps the shared Information instance for the Recorder tab; New, Load and Export move the
    /// station, hardware and feature settings between defaults, a loaded configuration and the
    /// output files.
    /// </summary>
    class RecorderViewModel : BindableBase
    {
        public Information information { get; set; }
        /// <summary>
        /// Set by the main view model so record-length limits are recomputed when the bus scan
        /// rate changes; each may be left null.
        /// </summary>
        public Action Fault_UpdateTmax;
        public Action Analog_UpdateTmax;
        public Action Digital_UpdateTmax;

        #region Validation Methods
        /// <summary>
        /// Any model change marks the document dirty; the bus clock and the divisors set the bus
        /// scan rate, so a change to one of them also asks the fault, analog and digital pages to
        /// refresh their Tmax.
        /// </summary>
        private void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Dirty.Flag.Set();
            if (e.PropertyName == "bus_clock" || e.PropertyName == "hardware_divisor" || e.PropertyName == "software_divisor")
            {
                Fault_UpdateTmax?.Invoke();
                Analog_UpdateTmax?.Invoke();
                Digital_UpdateTmax?.Invoke();
            }
        }
        private void UndoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            undo_command.OnCanExecuteChanged();
        }
        private void RedoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            redo_command.OnCanExecuteChanged();
        }
        private Visibility fHelpPanel = Visibility.Collapsed;
        public Visibility help_panel
        {
            get { return fHelpPanel; }
            set { fHelpPanel = value; OnPropertyChanged("help_panel"); }
        }
        private SimpleCommand fHelpCommand;
        public SimpleCommand help_command
        {
            get
            {
                if (fHelpCommand == null)
                {
                    fHelpCommand = new SimpleCommand
                    {
                        ExecuteDelegate = x =>
                        {
                            help_panel = (help_panel == Visibility.Collapsed) ? Visibility.Visible : Visibility.Collapsed;
                        }
                    };
                }
                return fHelpCommand;
            }
        }
        private SimpleCommand undo_cmd;
        public SimpleCommand undo_command
        {
            get
            {
                if (undo_cmd == null)
                {
                    undo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => information.CanUndo(),
                        ExecuteDelegate = x => information.Undo(),
                    };
                }
                return undo_cmd;
            }
        }
        private SimpleCommand redo_cmd;
        public SimpleCommand redo_command
        {
            get
            {
                if (redo_cmd == null)
                {
                    redo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => information.CanRedo(),
                        ExecuteDelegate = x => information.Redo(),
                    };
                }
                return redo_cmd;
            }
        }
        public bool has_errors { get; set; }
        private void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e)
        {
            has_errors = information.HasErrors;
            OnPropertyChanged("has_errors");
        }
        #endregion
        public RecorderViewModel()
        {
            // Information.Properties is shared: the other view models read the analog count and
            // the DDR options from it, so it must hold valid defaults before they are built.
            information = Information.Properties;
            information.UndoStack.CollectionChanged += UndoStackChanged;
            information.RedoStack.CollectionChanged += RedoStackChanged;
            information.PropertyChanged += OnPropertyChanged;
            information.ErrorsChanged += OnErrorsChanged;
            New();
        }
        public void New()
        {
            information.station_name = "New Station";
            information.record_label = "DFR1";
            information.number_of_analogs = 32;
            information.dsp_speed = 16000000;
            // 5760 Hz bus scan rate: 9,216,000 / 80 / 20.
            information.bus_clock = 9216000;
            information.hardware_divisor = 80;
            information.software_divisor = 20;
            information.has_SCM = false;
            information.ddr = Information.DDROption.None;
            information.irigb_channel = -1;
            information.irigb_inverted = false;
            information.irigb_alarm_inhibit = false;
            information.mass_storage_alarm_inhibit = false;
            information.print_magnification = 0;
            information.initial_time = 0;
            information.last_time = 0;
            information.options = 0;
            // Clear history last so the default assignments above cannot be undone.
            information.ClearUndoRedo();
        }
        public void Load(DFRconfig_Information dfrConfig)
        {
            information.station_name = dfrConfig.station_name.Trim();
            information.record_label = dfrConfig.record_label.Trim();
            information.number_of_analogs = dfrConfig.number_of_analogs;
            information.dsp_speed = dfrConfig.dsp_speed;
            information.bus_clock = dfrConfig.bus_clock;
            information.hardware_divisor = dfrConfig.hardware_divisor;
            information.software_divisor = dfrConfig.software_divisor;
            information.has_SCM = dfrConfig.has_SCM;
            // has_CDC and has_PMU share one DDR option, so only a set flag is written; writing a
            // clear one would undo the other.
            information.ddr = dfrConfig.has_CDC ? Information.DDROption.CDC : dfrConfig.has_PMU ? Information.DDROption.PMU : Information.DDROption.None;
            information.irigb_channel = dfrConfig.irigb_channel;
            information.irigb_inverted = dfrConfig.irigb_polarity == "Inverted";
            information.irigb_alarm_inhibit = dfrConfig.irigb_alarm_inhibit;
            information.mass_storage_alarm_inhibit = dfrConfig.mass_storage_alarm_inhibit;
            information.print_magnification = dfrConfig.print_magnification;
            information.initial_time = dfrConfig.initial_time;
            information.last_time = dfrConfig.last_time;
            information.options = dfrConfig.options;
            information.ClearUndoRedo();
        }
        /// <summary>
        /// The reverse of DFRconfig_Information(scf, tcf). The IRIG-B input is written as the
        /// collection order slot of its digital word (two byte offsets per slot, the odd one for
        /// the high byte) and the byte mask of its bit; its polarity as the sign of the IRIG-B rate,
        /// the scan rate the recorder takes.
        /// </summary>
        public void Export(System_Configuration_File.SCF_File scf, Trigger_Configuration_File.TCF_File tcf)
        {
            tcf.recorder_info.station_name = information.station_name;
            tcf.recorder_info.record_label = information.record_label;
            tcf.dsp_speed = (uint)information.dsp_speed;
            tcf.bus_clock = (uint)information.bus_clock;
            tcf.hardware_divisor = (byte)information.hardware_divisor;
            tcf.software_divisor = (byte)information.software_divisor;
            tcf.recorder_info.irigb_rate = (short)((information.irigb_inverted ? 1 : -1) * (information.has_SCM ? SyncClock.Properties.sample_clock : tcf.scan_rate));
            tcf.recorder_info.irigb_alarm_inhibit = information.irigb_alarm_inhibit;
            tcf.recorder_info.mass_storage_alarm_inhibit = information.mass_storage_alarm_inhibit;
            scf.configuration_info.irigb_inverted = information.irigb_inverted;
            scf.configuration_info.print_magnification = (ushort)information.print_magnification;
            scf.configuration_info.initial_time = (byte)information.initial_time;
            scf.configuration_info.last_time = (byte)information.last_time;
            scf.configuration_info.options = (ushort)information.options;

            byte offset = 0;
            byte mask = 0;
            if (information.irigb_channel > 0)
            {
                System_Configuration_File.SCF_DigitalInputDefinition input = scf.GetDiscreteDigitalInput(information.irigb_channel);
                int index = Array.IndexOf(scf.collection_info.collection_order, input.channel_id);
                if (input.input_mask > 0xFF)
                {
                    offset = (byte)(2 * index + 1);
                    mask = (byte)(input.input_mask >> 8);
                }
                else
                {
                    offset = (byte)(2 * index);
                    mask = (byte)input.input_mask;
                }
            }
            tcf.recorder_info.irigb_offset = offset;
            tcf.recorder_info.irigb_mask = mask;
            scf.configuration_info.irigb_offset = offset;
            scf.configuration_info.irigb_mask = mask;
        }
    }
}
