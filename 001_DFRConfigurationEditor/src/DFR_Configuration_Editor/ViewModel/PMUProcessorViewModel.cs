/*
 * Edits the shared PMUProcessor settings and turns them into a PMU program for the trigger
 * configuration file. The constructor subscribes to the model's undo stack, redo stack, property
 * and error events, so edits set the dirty flag, the undo and redo commands recheck whether they
 * can run, and has_errors follows the model. New fills in default settings and Load copies them
 * from a configuration record, and both then clear the undo history. Export combines the current
 * settings with values from the TCF, its first program and other shared Properties instances.
 */
using System.Collections.Specialized;
using System;
using System.Windows;
using DFR_Configuration_Editor.Model;
using System.ComponentModel;
using System.Windows.Media.Animation;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.ViewModel
{
    class PMUProcessorViewModel : BindableBase
        {

        #region Properties

        // Property for the model being displayed
        public PMUProcessor pmu_processor { get; set; }
        #endregion

        #region handlers
        /// <summary>
        /// Any change the model reports marks the configuration as modified through the global
        /// dirty flag; this two-argument overload is separate from the one-string OnPropertyChanged
        /// used by the properties below.
        /// </summary>
        void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
            {
            Dirty.Flag.Set();
            }

        /// <summary>
        /// A push or pop on the undo stack can change whether undo is possible, so the command is
        /// told to query CanUndo again and the bound control can enable or disable itself.
        /// </summary>
        void UndoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
            {
            undo_command.OnCanExecuteChanged();
            }
        void RedoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
            {
            redo_command.OnCanExecuteChanged();
            }
        #endregion

        /// <summary>
        /// Controls whether the help panel is shown; the setter raises a change notification so a
        /// bound panel appears or hides whenever help_command flips it.
        /// </summary>
        public Visibility help_panel
            {
            get
                {
                return fHelpPanel;
                }
            set
                {
                fHelpPanel = value;
                OnPropertyChanged("help_panel");
                }
            }
        Visibility fHelpPanel = Visibility.Collapsed;

        #region Commands
        SimpleCommand fHelpCommand;

        public SimpleCommand help_command
            {
            get
                {
                // Created on first access, so every later read returns the same command instance.
                if (fHelpCommand == null)
                    {
                    fHelpCommand = new SimpleCommand
                        {
                        ExecuteDelegate = x => help_panel = (help_panel == Visibility.Collapsed) ? Visibility.Visible : Visibility.Collapsed
                        };
                    }
                return fHelpCommand;
                }
            }

        SimpleCommand undo_cmd;
        public SimpleCommand undo_command
            {
            get
                {
                if (undo_cmd == null)
                    {
                    // Whether undo is available comes from the model's CanUndo and is asked again
                    // each time UndoStackChanged fires.
                    undo_cmd = new SimpleCommand
                        {
                        CanExecuteDelegate = x => pmu_processor.CanUndo(),
                        ExecuteDelegate = x => pmu_processor.Undo()
                        };
                    }
                return undo_cmd;
                }
            }

        SimpleCommand redo_cmd;
        public SimpleCommand redo_command
            {
            get
                {
                if (redo_cmd == null)
                    {
                    redo_cmd = new SimpleCommand
                        {
                        CanExecuteDelegate = x => pmu_processor.CanRedo(),
                        ExecuteDelegate = x => pmu_processor.Redo()
                        };
                    }
                return redo_cmd;
                }
            }
        #endregion

        #region errors

        /// <summary>
        /// Copies the model's HasErrors on every ErrorsChanged event and then notifies, because the
        /// auto-property setter raises no notification itself.
        /// </summary>
        void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e)
            {
            has_errors = pmu_processor.HasErrors;
            OnPropertyChanged("has_errors");
            }
        public bool has_errors { get; set; }
        #endregion

        #region constructor
        /// <summary>
        /// The handlers are attached before New runs, so any change events raised by New's
        /// assignments already reach them.
        /// </summary>
        public PMUProcessorViewModel()
            {
            // The model is the static PMUProcessor.Properties instance, so each constructed view
            // model attaches its handlers to that one shared object.
            pmu_processor = PMUProcessor.Properties;
            pmu_processor.UndoStack.CollectionChanged += new NotifyCollectionChangedEventHandler(UndoStackChanged);
            pmu_processor.RedoStack.CollectionChanged += new NotifyCollectionChangedEventHandler(RedoStackChanged);
            pmu_processor.PropertyChanged += new PropertyChangedEventHandler(OnPropertyChanged);
            pmu_processor.ErrorsChanged += new EventHandler<DataErrorsChangedEventArgs>(OnErrorsChanged);
            New();
            }
        #endregion

        #region Methods

        public void New()
            {
            // The PMU board is numbered one past the DCM boards; for example, 3 DCMs give board
            // number 4.
            pmu_processor.board_number = Information.Properties.number_of_DCMs + 1;
            pmu_processor.comPortSpeed = PMUProcessor.ComPortSpeed.bps230400;
            pmu_processor.phasor_rate = 960;
            pmu_processor.fast_phasor_rate = 1;
            pmu_processor.slow_phasor_rate = 0;
            pmu_processor.direct_current_tc = 0.04;
            pmu_processor.power_tc = 200;
            pmu_processor.power_scale = 3;
            pmu_processor.frequency_tc = 0.04;
            pmu_processor.frequency_scale = 4;
            pmu_processor.frequency_shift = 5;
            pmu_processor.frequency_hold_off = 0.35;
            pmu_processor.adc_offset = 0;
            // Clearing the history here means the default values cannot be undone back to earlier
            // state.
            pmu_processor.ClearUndoRedo();
            }

        public void Load(DFRconfig_PMU_Processor pmu)
            {
            pmu_processor.board_number = pmu.board_number;
            // The stored baud rate is mapped to the ComPortSpeed value held by the model.
            pmu_processor.comPortSpeed = PMUProcessor.GetComPortSpeed(pmu.baud_rate);
            pmu_processor.phasor_rate = pmu.phasor_rate;
            pmu_processor.fast_phasor_rate = pmu.fast_phasor_rate;
            pmu_processor.slow_phasor_rate = pmu.slow_phasor_rate;
            pmu_processor.direct_current_tc = pmu.direct_current_tc;
            pmu_processor.power_tc = pmu.power_tc;
            pmu_processor.power_scale = pmu.power_scale;
            pmu_processor.frequency_tc = pmu.frequency_tc;
            pmu_processor.frequency_scale = pmu.frequency_scale;
            pmu_processor.frequency_shift = pmu.frequency_shift;
            pmu_processor.frequency_hold_off = pmu.frequency_hold_off;
            pmu_processor.adc_offset = pmu.adc_offset;
            pmu_processor.ClearUndoRedo();

            }

        public Trigger_Configuration_File.PMU_Program Export(Trigger_Configuration_File.TCF_File tcf,byte output_width)
            {
            // The PMU program is built on the last board's slot in tcf.programs; with boards = 5
            // it uses programs[4].
            int board_index = tcf.boards - 1;
            Trigger_Configuration_File.PMU_Program pmu = new Trigger_Configuration_File.PMU_Program(tcf.programs[board_index], Information.Properties.scan_width);

            // Fault timing is taken from the TCF's first program rather than from this model.
            pmu.program.prefault = tcf.tcf_binary.program[0].prefault;
            pmu.program.postfault = tcf.tcf_binary.program[0].postfault;
            pmu.program.minfault = tcf.tcf_binary.program[0].minfault;
            pmu.program.maxfault = tcf.tcf_binary.program[0].maxfault;
            pmu.program.boards = tcf.boards;
            pmu.program.cminus1 = tcf.cminus1;
            pmu.program.prog_type = Trigger_Configuration_File.ProgType.PMU;
            pmu.program.output_width = output_width;

            // The IRIG-B byte offset is halved to a word offset, and an odd offset puts the mask
            // in the word's high byte; offset 5 gives irigb_offset 2 and mask 0x04 shifted to
            // 0x0400.
            pmu.irigb_offset = (byte)(tcf.recorder_info.irigb_offset / 2);
            ushort mask = (ushort)(tcf.recorder_info.irigb_mask << ((tcf.recorder_info.irigb_offset % 2 == 1) ? 8 : 0));
            byte bit = 0;
            // Shifts right until the mask is 1 or less, counting the shifts; this gives the
            // position of the highest set bit, so 0x0400 yields 10 and a zero mask yields 0.
            while (mask > 0x0001)
                {
                bit++;
                mask >>= 1;
                }
            pmu.irigb_bit = bit;
            pmu.irigb_inverted = tcf.recorder_info.irigb_inverted;
            // The rates are narrowed to byte, so only values from 0 to 255 come through unchanged.
            pmu.slow_phasor_rate = (byte)pmu_processor.slow_phasor_rate;
            pmu.baud_rate = pmu_processor.baud_rate;
            // The sample rate comes from the shared Memory settings, not from this model.
            pmu.sample_rate = Memory.Properties.sample_clock;
            pmu.phasor_rate = pmu_processor.phasor_rate;
            pmu.fast_phasor_rate = (byte)pmu_processor.fast_phasor_rate;
            pmu.slow_phasor_rate = (byte)pmu_processor.slow_phasor_rate;
            pmu.direct_current_tc = pmu_processor.direct_current_tc;
            pmu.power_tc = pmu_processor.power_tc;
            pmu.power_scale = pmu_processor.power_scale;
            pmu.frequency_tc = pmu_processor.frequency_tc;
            pmu.frequency_scale = pmu_processor.frequency_scale;
            pmu.frequency_shift = pmu_processor.frequency_shift;
            pmu.frequency_hold_off = pmu_processor.frequency_hold_off;
            pmu.adc_offset = pmu_processor.adc_offset;
            return pmu;
            }

        #endregion


        }
    }
