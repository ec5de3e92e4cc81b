/*
 * Holds the editable fault processor settings, one FaultProcessor per DCM board, and ties them all
 * to a single undo/redo history. New, Load and SetNumberOfDMCs build processors, swap each one's
 * undo and redo stacks for the shared ViewModelStack collections, then add it to FaultProcessors.
 * The collection-changed handler then hooks each added processor's stack, property and error
 * events. Those hooks set the dirty flag, refresh the undo and redo commands' CanExecute and
 * recompute has_errors. Export copies the settings into fault programs taken from a TCF file,
 * matched by board number.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows;
using DFR_Configuration_Editor.Model;
using Trigger_Configuration_File;

namespace DFR_Configuration_Editor.ViewModel {
    internal class FaultProcessorViewModel : BindableBase {
        /// <summary>
        /// Owns the undo and redo stacks shared by every processor built here; the undo and redo
        /// commands act on this object, not on any single processor.
        /// </summary>
        private UndoableBaseModel ViewModelStack;

        /// <summary>
        /// Assigned from outside and used to resolve a processor's signal when its channel_number
        /// changes; while it is null the lookup yields null and the signal is cleared.
        /// </summary>
        public Func<int, AnalogSignal> GetSignalByChannelNumber = null;

        public ObservableCollection<FaultProcessor> FaultProcessors { get; set; }

        Visibility fFreqTestEnabled;
        Visibility fHelpPanel = Visibility.Collapsed;

        SimpleCommand fHelpCommand = null;
        SimpleCommand undo_cmd = null;
        SimpleCommand redo_cmd = null;

        /// <summary>
        /// Subscribe to events of fault processors added to the collection
        /// and unsubscribe from those removed from it.
        /// </summary>
        private void OnCollectionChanged(object sender, NotifyCollectionChangedEventArgs e) {
            // Stack handlers attach to whatever stacks the processor holds at the moment it is
            // added, which is why callers assign the shared stacks before adding.
            if (e.NewItems != null) {
                foreach (FaultProcessor item in e.NewItems) {
                    item.UndoStack.CollectionChanged += UndoStackChanged;
                    item.RedoStack.CollectionChanged += RedoStackChanged;
                    item.PropertyChanged += OnPropertyChanged;
                    item.ErrorsChanged += OnErrorsChanged;
                }
            }

            if (e.OldItems != null) {
                foreach (FaultProcessor item in e.OldItems) {
                    item.UndoStack.CollectionChanged -= UndoStackChanged;
                    item.RedoStack.CollectionChanged -= RedoStackChanged;
                    item.PropertyChanged -= OnPropertyChanged;
                    item.ErrorsChanged -= OnErrorsChanged;
                }
            }

            // Recomputes has_errors after every add or remove; the handler ignores its arguments,
            // so passing nulls works.
            OnErrorsChanged(null, null);
        }

        private void OnPropertyChanged(object sender, PropertyChangedEventArgs e) {
            // Any property change on a hooked processor marks the configuration modified; values
            // set in an object initializer before Add raise nothing here because the handler is
            // not attached yet.
            Dirty.Flag.Set();

            // Keeps signal in step with the selected channel. Processors built by New or Load set
            // channel_number before they are hooked, so their signal is not resolved by this path.
            if (e.PropertyName == "channel_number") {
                FaultProcessor fp = sender as FaultProcessor;
                fp.signal = GetSignalByChannelNumber?.Invoke(fp.channel_number);
            }
        }

        public Visibility freq_test_enabled {
            get { return fFreqTestEnabled; }
            // Also raises freq_test_disabled because that property is derived from this one, and
            // bound views would otherwise keep its old value.
            set { fFreqTestEnabled = value; OnPropertyChanged("freq_test_enabled"); OnPropertyChanged("freq_test_disabled"); }
        }

        public Visibility freq_test_disabled {
            // Inverse of freq_test_enabled: both Hidden and Collapsed there give Visible here.
            get { if (freq_test_enabled != Visibility.Visible) return Visibility.Visible; else return Visibility.Collapsed; }
        }

        public void ValidateFrequencyTrigger(int channel_number) {
            // Several processors may share a channel, so every match is revalidated, not just the
            // first.
            foreach (FaultProcessor fp in FaultProcessors) {
                if (fp.channel_number == channel_number) {
                    fp.ValidateFreqTrigger();
                }
            }
        }

        public void UpdateTmax() {
            foreach (FaultProcessor fp in FaultProcessors) {
                fp.UpdateTmax();
            }
        }

        void UndoStackChanged(object sender, NotifyCollectionChangedEventArgs e) {
            // Fires whenever the shared undo stack changes, so controls bound to undo_command
            // query CanUndo again.
            undo_command.OnCanExecuteChanged();
        }

        void RedoStackChanged(object sender, NotifyCollectionChangedEventArgs e) {
            redo_command.OnCanExecuteChanged();
        }

        public Visibility help_panel {
            get { return fHelpPanel; }
            set { fHelpPanel = value; OnPropertyChanged("help_panel"); }
        }

        public SimpleCommand help_command {
            get {
                if (fHelpCommand == null) {
                    // Created on first use. Toggles the help panel; a Hidden value is not
                    // Collapsed, so it switches to Collapsed.
                    fHelpCommand = new SimpleCommand {
                        ExecuteDelegate = x => { help_panel = help_panel == Visibility.Collapsed ? Visibility.Visible : Visibility.Collapsed; }
                    };
                }
                return fHelpCommand;
            }
        }

        public SimpleCommand undo_command {
            get {
                if (undo_cmd == null) {
                    // Created once; CanExecute asks the shared stack, and UndoStackChanged prompts
                    // the view to ask again.
                    undo_cmd = new SimpleCommand {
                        CanExecuteDelegate = x => ViewModelStack.CanUndo(),
                        ExecuteDelegate = x => ViewModelStack.Undo()
                    };
                }
                return undo_cmd;
            }
        }

        public SimpleCommand redo_command {
            get {
                if (redo_cmd == null) {
                    // Same pattern as undo_command, driven by RedoStackChanged.
                    redo_cmd = new SimpleCommand {
                        CanExecuteDelegate = x => ViewModelStack.CanRedo(),
                        ExecuteDelegate = x => ViewModelStack.Redo()
                    };
                }
                return redo_cmd;
            }
        }

        public bool has_errors { get; set; }

        private void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e) {
            // Reset first and then set if any processor reports errors, so the flag returns to
            // false once the last error clears; the change is raised on every call.
            has_errors = false;

            foreach (FaultProcessor p in FaultProcessors) {
                if (p.HasErrors) has_errors = true;
            }

            OnPropertyChanged("has_errors");
        }

        public FaultProcessorViewModel() {
            // The stack must exist before New, which hands its collections to each processor. The
            // collection handler must be attached before New so the first processors get hooked.
            ViewModelStack = new UndoableBaseModel();
            FaultProcessors = new ObservableCollection<FaultProcessor>();
            FaultProcessors.CollectionChanged += OnCollectionChanged;
            New();
        }

        public void New() {
            FaultProcessors.Clear();

            // One processor per DCM, numbered from 1; for example, 3 DCMs give boards 1, 2 and 3.
            for (int i = 1; i <= Information.Properties.number_of_DCMs; i++) {
                FaultProcessor p = new FaultProcessor() {
                    board_number = i,
                    adc_offset = 0,
                    bandpass_filter = 0.8,
                    cos_limit = 25,
                    v_up = 1,
                    v_down = 2,
                    frequency_smoothing = 0.05,
                    frequency_left_shift = 2,
                    base_frequency = 60.0,
                    channel_number = 0,
                    op_limit = 2000,
                    reclose_holdoff = 0,
                    dead_band_upper_limit = 30,
                    frequency_deviation = 0.25,
                    trigger_delay = 100
                };

                // Clears the processor's own stacks and then replaces them with the shared ones.
                // This has to happen before Add, since OnCollectionChanged subscribes to whichever
                // stacks the processor holds at that point.
                p.ClearUndoRedo();
                p.UndoStack = ViewModelStack.UndoStack;
                p.RedoStack = ViewModelStack.RedoStack;

                FaultProcessors.Add(p);
            }

            // Starts the new configuration with an empty undo and redo history.
            ViewModelStack.ClearUndoRedo();
        }

        public void Load(List<DFRconfig_Fault_Processor> dpm_list, List<DFRconfig_Analog_Signal> analogs) {
            FaultProcessors.Clear();

            // One processor per entry, in list order; the frequency trigger fields come from each
            // entry's nested frequency_trigger object.
            foreach (DFRconfig_Fault_Processor dpm in dpm_list) {
                FaultProcessor p = new FaultProcessor();
                p.board_number = dpm.board_number;
                p.adc_offset = dpm.adc_offset;
                p.base_frequency = dpm.base_frequency;
                p.bandpass_filter = dpm.bandpass_filter;
                p.cos_limit = dpm.cos_limit;
                p.v_up = dpm.v_up;
                p.v_down = dpm.v_down;
                p.frequency_smoothing = dpm.frequency_smoothing;
                p.frequency_left_shift = dpm.frequency_left_shift;
                p.channel_number = dpm.frequency_trigger.channel_number;
                p.op_limit = dpm.frequency_trigger.op_limit;
                p.reclose_holdoff = dpm.frequency_trigger.reclose_holdoff;
                p.dead_band_upper_limit = dpm.frequency_trigger.dead_band_upper_limit;
                p.frequency_deviation = dpm.frequency_trigger.frequency_deviation;
                p.trigger_delay = dpm.frequency_trigger.trigger_delay;

                // Same stack hand-over as in New, done before Add so that the shared stacks get
                // hooked.
                p.ClearUndoRedo();
                p.UndoStack = ViewModelStack.UndoStack;
                p.RedoStack = ViewModelStack.RedoStack;

                FaultProcessors.Add(p);
            }

            ViewModelStack.ClearUndoRedo();
        }

        public List<Fault_Program> Export(TCF_File tcf) {
            List<Fault_Program> programs = new List<Fault_Program>();
            int index;

            foreach (FaultProcessor p in FaultProcessors) {
                // Board numbers are 1-based and programs are indexed from 0, so board 2 fills
                // tcf.programs[1].
                index = p.board_number - 1;
                Fault_Program program = new Fault_Program(tcf.programs[index], tcf.scan_rate);
                program.adc_offset = (short)p.adc_offset;
                program.base_frequency = p.base_frequency;
                program.bandpass_q = p.bandpass_filter;
                program.cos_limit = p.cos_limit;
                program.v_up = (short)p.v_up;
                program.v_down = (short)p.v_down;
                program.frequency_smoothing = p.frequency_smoothing;
                program.frequency_left_shift = (ushort)p.frequency_left_shift;
                // The trigger type is written as FREQ_OFF with 0 for every processor, while the
                // limit, hold-off, deviation and delay are still copied.
                program.SetFreqTrigger_Type((byte)Analog.TriggerType.FREQ_OFF, 0);
                program.SetFreqTrigger_OperationLimit(p.op_limit);
                program.SetFreqTrigger_RecloseHoldOff(p.reclose_holdoff);
                program.SetFreqTrigger_Deviation(p.frequency_deviation);
                program.SetFreqTrigger_Delay(p.trigger_delay);

                programs.Add(program);
            }

            return programs;
        }

        public void SetNumberOfDMCs() {
            int number_of_DCMs = Information.Properties.number_of_DCMs;

            // Remove FaultProcessor if we need to have less DCMs.
            if (FaultProcessors.Count > number_of_DCMs) {
                while (FaultProcessors.Count > number_of_DCMs) {
                    // Removes from the end so the remaining processors keep their board numbers;
                    // the return skips the history reset at the bottom.
                    FaultProcessors.RemoveAt(FaultProcessors.Count - 1);
                }
                return;
            }

            if (FaultProcessors.Count < number_of_DCMs) {
                // board_number is read from Count before each Add, so new boards continue the
                // sequence: with 2 present and 4 wanted, boards 3 and 4 are added.
                for (int i = FaultProcessors.Count; i < number_of_DCMs; i++) {
                    FaultProcessor p = new FaultProcessor() {
                        board_number = FaultProcessors.Count + 1,
                        adc_offset = 0,
                        bandpass_filter = 0.8,
                        cos_limit = 25,
                        v_up = 1,
                        v_down = 2,
                        channel_number = 0,
                        op_limit = 2000,
                        reclose_holdoff = 0,
                        dead_band_upper_limit = 30,
                        frequency_deviation = 0.25,
                        trigger_delay = 100,
                        frequency_smoothing = 0.05,
                        frequency_left_shift = 2,
                        base_frequency = 60.0
                    };

                    p.ClearUndoRedo();
                    p.UndoStack = ViewModelStack.UndoStack;
                    p.RedoStack = ViewModelStack.RedoStack;

                    FaultProcessors.Add(p);
                }
            }

            // Reached when growing or when the count already matches; in either case the shared
            // history is emptied.
            ViewModelStack.ClearUndoRedo();
        }
    }

}
