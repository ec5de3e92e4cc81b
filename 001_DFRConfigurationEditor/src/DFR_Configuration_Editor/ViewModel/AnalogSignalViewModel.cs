/*
 * Holds the editable list of analog channel signals shown in a data grid and connects it to the
 * configuration files. New, Load and SetNumberOfSignals build AnalogSignal objects, either from a
 * default SCF_File or from loaded channel records. The three Export overloads write channel
 * definitions, PMU ADC settings and per-fault-program trigger settings back out. Each signal added
 * to AnalogSignals is wired through OnCollectionChanged, so its property, error and undo/redo
 * stack events drive the uniqueness checks, has_errors and the commands' CanExecute state. Signals
 * share the undo and redo stacks of one UndoableBaseModel, while triggers keep their own stacks,
 * reached through the trigger undo/redo commands for the selected signal.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Text.RegularExpressions;
using System.Windows;
using System.Linq;
using DFR_Configuration_Editor.Model;
using static DFR_Configuration_Editor.Model.Analog;
using DFR_Configuration_Editor.Dialogs;
using System.Windows.Controls;
using static DFR_Configuration_Editor.Model.Information;
using System_Configuration_File;
using Trigger_Configuration_File;
// SignalType and TriggerType here are the Analog enums, not the dialogs of the same names.
using SignalType = DFR_Configuration_Editor.Model.Analog.SignalType;
using TriggerType = DFR_Configuration_Editor.Model.Analog.TriggerType;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// Derives from BindableBase, which supplies the OnPropertyChanged(string) calls below; the
    /// private OnPropertyChanged(object, PropertyChangedEventArgs) overload in this class is the
    /// handler attached to each signal and trigger.
    /// </summary>
    class AnalogSignalViewModel : BindableBase
    {
        /// <summary>
        /// Both panels start collapsed, which matches the editable, extended-selection defaults of
        /// fReadOnly and fSelectionMode further down.
        /// </summary>
        private Visibility fInfoPanel = Visibility.Collapsed;
        private Visibility fHelpPanel = Visibility.Collapsed;

        /// <summary>
        /// One undo/redo history for all channels: New, Load and SetNumberOfSignals point each
        /// signal's UndoStack and RedoStack at this model's collections, so undo_command and
        /// redo_command act across every channel.
        /// </summary>
        private UndoableBaseModel ViewModelStack;

        public ObservableCollection<AnalogSignal> AnalogSignals { get; set; }
        private AnalogSignal fSelectedSignal = null;
        /// <summary>
        /// Changing the selection re-queries the trigger undo/redo commands because their delegates
        /// read selected_signal when they run, and show_trig_undo_redo depends on the selected
        /// signal's trigger type.
        /// </summary>
        public AnalogSignal selected_signal
        {
            get { return fSelectedSignal; }
            set
            {
                if (fSelectedSignal == value)
                    return;
                fSelectedSignal = value;
                OnPropertyChanged("selected_signal");
                OnPropertyChanged("show_trig_undo_redo");
                trigger_undo_command?.OnCanExecuteChanged();
                trigger_redo_command?.OnCanExecuteChanged();
            }
        }

        private List<AnalogSignal> fSelectedSignals = null;
        public List<AnalogSignal> selected_signals
        {
            get { return fSelectedSignals; }
            set
            {
                fSelectedSignals = value;   // assign without updating the view! The view is keeping track & updating in step.
            }
        }

        /// <summary>
        /// Starts as a default DataGridCellInfo, which is not valid, so sptot_units shows its
        /// placeholder until the grid reports a real cell.
        /// </summary>
        private DataGridCellInfo fCurrentCell = new DataGridCellInfo();
        public DataGridCellInfo current_cell
        {
            get { return fCurrentCell; }
            set
            {
                // Invalid cells are ignored rather than stored, so when the grid loses its current
                // cell the units text keeps describing the last valid one.
                if (!value.IsValid) return;
                if(fCurrentCell == value) return;
                fCurrentCell = value;
                OnPropertyChanged("sptot_units");
            }
        }

        /// <summary>
        /// Set by the owner; invoked with the selected signal's channel number whenever a trigger
        /// raises a property change.
        /// </summary>
        public Action<int> ValidateFrequencyTrigger = null;

        /// <summary>
        /// Keeps event subscriptions in step with the collection: added signals get their handlers
        /// and removed ones lose them. Because the stacks are swapped for the shared ones before
        /// each Add, every signal adds one more subscription to the same shared undo and redo
        /// collections.
        /// </summary>
        private void OnCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (null != e.NewItems)
            {
                foreach (AnalogSignal sig in e.NewItems)
                {
                    sig.UndoStack.CollectionChanged += UndoStackChanged;
                    sig.trigger.UndoStack.CollectionChanged += TriggerUndoStackChanged;

                    sig.RedoStack.CollectionChanged += RedoStackChanged;
                    sig.trigger.RedoStack.CollectionChanged += TriggerRedoStackChanged;

                    sig.PropertyChanged += OnPropertyChanged;
                    sig.ErrorsChanged += OnErrorsChanged;

                    sig.trigger.PropertyChanged += OnPropertyChanged;
                }
            }
            if (null != e.OldItems)
            {
                foreach (AnalogSignal sig in e.OldItems)
                {
                    sig.UndoStack.CollectionChanged -= UndoStackChanged;
                    sig.trigger.UndoStack.CollectionChanged -= TriggerUndoStackChanged;

                    sig.RedoStack.CollectionChanged -= RedoStackChanged;
                    sig.trigger.RedoStack.CollectionChanged -= TriggerRedoStackChanged;

                    sig.PropertyChanged -= OnPropertyChanged;
                    sig.ErrorsChanged -= OnErrorsChanged;
                    sig.trigger.PropertyChanged -= OnPropertyChanged;
                }
            }

            // Passing nulls works because OnErrorsChanged ignores its arguments and rescans every
            // signal; adding or removing a signal can change has_errors.
            OnErrorsChanged(null, null);
        }
        /// <summary>
        /// Handles PropertyChanged from every signal and trigger. Any change sets the dirty flag.
        /// Identifier and graph_label changes rerun the pairwise uniqueness checks over the whole
        /// list. Trigger changes revalidate the signal type of selected signals that own that
        /// trigger and then notify the owner.
        /// </summary>
        private void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Dirty.Flag.Set();

            // Every signal is rechecked, not just the sender, so one whose duplicate was just
            // renamed receives an empty error list. Example: if channels 2 and 5 both read VA,
            // channel 2 gets "matches channel 5" and channel 5 gets "matches channel 2"; signals
            // are told apart by channel_number.
            if (e.PropertyName == "identifier")
            {
                foreach (AnalogSignal sig in AnalogSignals)
                {
                    List<String> errors = new List<String>();
                    foreach (AnalogSignal s in AnalogSignals)
                    {
                        if (s.channel_number != sig.channel_number)
                        {
                            if (s.identifier.Equals(sig.identifier))
                            {
                                errors.Add(String.Format("Descriptions must be unique, matches channel {0}", s.channel_number));
                            }
                        }
                    }
                    sig.Validate(errors, "identifier");
                }
                // Returning here skips the trigger branch; the graph_label branch does not return,
                // but a change whose sender is a signal fails the AnalogTrigger test below.
                return;
            }
            if(e.PropertyName == "graph_label")
            {
                foreach (AnalogSignal sig in AnalogSignals)
                {
                    List<String> errors = new List<String>();
                    foreach (AnalogSignal s in AnalogSignals)
                    {
                        if (s.channel_number != sig.channel_number)
                        {
                            if (s.graph_label.Equals(sig.graph_label))
                            {
                                errors.Add(String.Format("Graph Labels must be unique, matches channel {0}", s.channel_number));
                            }
                        }
                    }
                    sig.Validate(errors, "graph_label");
                }
            }
            // update frequency settings based on triggers
            if(sender is AnalogTrigger)
            {
                // Only the signals currently selected in the grid are searched for the trigger
                // that raised the change.
                foreach(AnalogSignal as1  in selected_signals)
                {
                    if(as1.trigger.Equals(sender as AnalogTrigger))
                    {
                        as1.ValidateSignalType();  // DDRCalc's signal type may change, revalidate to adjust to match
                    }
                }
                ValidateFrequencyTrigger?.Invoke(selected_signal.channel_number);
            }

        }

        /// <summary>
        /// Each stack handler only asks its command to re-query CanExecute, so buttons enable and
        /// disable as entries are pushed or popped.
        /// </summary>
        private void UndoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            undo_command.OnCanExecuteChanged();
        }
        private void TriggerUndoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            trigger_undo_command.OnCanExecuteChanged();
        }
        private void RedoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            redo_command.OnCanExecuteChanged();
        }
        private void TriggerRedoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            trigger_redo_command.OnCanExecuteChanged();
        }

        private bool fReadOnly = false;
        /// <summary>
        /// Bound to the grid and written by the info_panel setter together with selection_mode.
        /// </summary>
        public bool read_only
        {
            get { return fReadOnly; }
            set
            {
                fReadOnly = value;
                OnPropertyChanged("read_only");
            }
        }
        private DataGridSelectionMode fSelectionMode = DataGridSelectionMode.Extended;
        public DataGridSelectionMode selection_mode
        {
            get { return fSelectionMode; }
            set
            {
                fSelectionMode = value;
                OnPropertyChanged("selection_mode");
            }
        }

        /// <summary>
        /// Returns null when no signal carries that channel number.
        /// </summary>
        public AnalogSignal GetSignalByChannelNumber(int channel_number)
        {
            return AnalogSignals.FirstOrDefault(x => x.channel_number == channel_number);
        }

        public void UpdateTmax()
        {
            foreach (AnalogSignal x in AnalogSignals)
            {
                // update calibration marker max value dependencies (CTPT ratio or dsp shift change)
                x.trigger.UpdateTmax();
            }
        }

        // in Analog.cs, hooked to descriptor.cs
        public void ValidateTriggers()
        {
            // Every trigger runs its own check; the loop has no early exit.
            foreach(AnalogSignal x in AnalogSignals)
            {
                x.trigger.ValidateTrigger();
            }
        }

        // update calibration marker text
        public string sptot_units
        {
            // The value follows current_cell, whose setter raises the change for this property.
            get
            {
                // Without a valid current cell the text is a placeholder; otherwise current
                // channels show Amps and all others Volts.
                return !(current_cell.IsValid)
                    ? "horses"
                    : ((current_cell.Item as AnalogSignal).signalType == SignalType.AC_Current)
                      ? "Amps"
                      : "Volts";
            }
        }

        /// <summary>
        /// Opening the info panel collapses the help panel and makes the grid read-only with single
        /// selection; closing it restores extended selection and editing. Copy and paste are
        /// re-queried because copy is enabled only while this panel is visible.
        /// </summary>
        public Visibility info_panel
        {
            get { return fInfoPanel; }
            set
            {
                fInfoPanel = value;

                OnPropertyChanged("info_panel");
                OnPropertyChanged("show_undo_redo");
                OnPropertyChanged("show_trig_undo_redo");

                copy_command.OnCanExecuteChanged();
                paste_command.OnCanExecuteChanged();

                if (fInfoPanel == Visibility.Collapsed)
                {
                    selection_mode = DataGridSelectionMode.Extended;
                    read_only = false;
                }
                else
                {
                    // Setting help_panel to Collapsed does not touch info_panel, so the two
                    // setters do not call each other in a loop.
                    help_panel = Visibility.Collapsed;
                    selection_mode = DataGridSelectionMode.Single;
                    read_only = true;
                }
            }
        }
        /// <summary>
        /// Whole-list undo/redo is hidden while the info panel is open and shown otherwise.
        /// </summary>
        public Visibility show_undo_redo
        {
            get
            {
                return info_panel == Visibility.Visible ? Visibility.Collapsed : Visibility.Visible;
            }
        }
        public Visibility show_trig_undo_redo
        {
            get
            {
                if(selected_signal != null)
                {
                    // Trigger undo/redo shows only with the info panel open, a signal selected and
                    // a trigger type other than OFF or LINE; every other case collapses it.
                    return (info_panel != Visibility.Collapsed) ?
                        ((selected_signal.trigger.triggerType != TriggerType.OFF) && (selected_signal.trigger.triggerType != TriggerType.LINE)) ?
                            Visibility.Visible :
                            Visibility.Collapsed :
                        Visibility.Collapsed;
                }
                return Visibility.Collapsed;
            }
        }
        private SimpleCommand fInfoCommand;
        public SimpleCommand info_command
        {
            get
            {
                if(fInfoCommand == null)
                {
                    fInfoCommand = new SimpleCommand {
                        ExecuteDelegate = x => {
                            // The info_panel setter applies the side effects on the help panel,
                            // selection mode and read-only state.
                            info_panel = info_panel == Visibility.Collapsed ? Visibility.Visible : Visibility.Collapsed;
                            }
                    };
                }
                return fInfoCommand;
            }
        }

        private SimpleCommand fDisableTriggersCommand;
        public SimpleCommand disable_trigger_command
        {
            get
            {
                if(fDisableTriggersCommand == null)
                {
                    fDisableTriggersCommand = new SimpleCommand {
                        ExecuteDelegate = x => {
                            DisableTriggersCommand();
                        }
                    };
                }
                return fDisableTriggersCommand;
            }
        }
        /// <summary>
        /// Clears trigger_enabled but leaves each trigger's other settings in place; the
        /// fault-program export then writes an operation limit of 0 for these triggers.
        /// </summary>
        private void DisableTriggersCommand()
        {
            foreach (AnalogSignal x in AnalogSignals)
            {
                x.trigger.trigger_enabled = false;
            }
        }

        SimpleCommand trig_undo_cmd;
        SimpleCommand trig_redo_cmd;
        // trigger undo for the selected signal
        public SimpleCommand trigger_undo_command
        {
            // Returns null while there are no signals, and otherwise selects the first signal if
            // none is selected, so the delegates have a signal to act on. That assignment runs the
            // selected_signal setter, which reads this getter again; the inner read builds the
            // command and this outer read finds it already built.
            get
            {
                if (AnalogSignals.Count == 0) return null;

                if (selected_signal == null) selected_signal = AnalogSignals[0];
                if (trig_undo_cmd == null)
                {
                    // The delegates read selected_signal each time they are invoked, so this
                    // single command follows the selection without being rebuilt.
                    trig_undo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => selected_signal.trigger.CanUndo(),    // This replaces setting the property (CanUndo) to evaluate this; call OnCanExecuteChanged() to re-evaluate
                        ExecuteDelegate = x => { selected_signal.trigger.Undo(); }
                    };
                }
                return trig_undo_cmd;
            }
        }
        // trigger redo for the selected signal
        public SimpleCommand trigger_redo_command
        {
            // Same pattern as trigger_undo_command, acting on the selected trigger's redo stack.
            get
            {
                if (AnalogSignals.Count == 0) return null;

                if (selected_signal == null) selected_signal = AnalogSignals[0];
                if (trig_redo_cmd == null)
                {
                    trig_redo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => selected_signal.trigger.CanRedo(),
                        ExecuteDelegate = x => { selected_signal.trigger.Redo(); }
                    };
                }
                return trig_redo_cmd;
            }
        }

        /// <summary>
        /// Showing help collapses the info panel; collapsing help leaves the info panel as it is.
        /// </summary>
        public Visibility help_panel
        {
            get { return fHelpPanel; }
            set
            {
                fHelpPanel = value;
                OnPropertyChanged("help_panel");
                if (fHelpPanel == Visibility.Visible)
                { info_panel = Visibility.Collapsed; }
            }
        }
        private SimpleCommand fHelpCommand;
        public SimpleCommand help_command
        {
            get
            {
                if(fHelpCommand == null)
                {
                    fHelpCommand = new SimpleCommand
                    {
                        ExecuteDelegate = x =>
                        {
                            help_panel = help_panel == Visibility.Collapsed ? Visibility.Visible : Visibility.Collapsed;
                        }
                    };
                }
                return fHelpCommand;
            }
        }

        /// <summary>
        /// Null until the first copy, which keeps paste disabled.
        /// </summary>
        private AnalogTrigger fTriggerClipboard = null;
        public AnalogTrigger trigger_clipboard
        {
            get
            {
                return fTriggerClipboard;
            }
            set
            {
                if (fTriggerClipboard == value) return;
                fTriggerClipboard = value;
                OnPropertyChanged("trigger_clipboard");
            }
        }

        private SimpleCommand fCopyCommand;
        public SimpleCommand copy_command
        {
            get
            {
                if (fCopyCommand == null)
                {
                    fCopyCommand = new SimpleCommand
                    {
                        CanExecuteDelegate = x => info_panel == Visibility.Visible,
                        ExecuteDelegate = x =>
                        {
                            // Stores a reference to the selected signal's trigger, not a snapshot,
                            // so edits made to that trigger before pasting are carried by the
                            // paste.
                            trigger_clipboard = selected_signal.trigger;
                            paste_command.OnCanExecuteChanged();  // Let any paste commands check clipboard value
                        }
                    };
                }
                return fCopyCommand;
            }
        }
        private SimpleCommand fPasteCommand;
        public SimpleCommand paste_command
        {
            get
            {
                if (fPasteCommand == null)
                {
                    fPasteCommand = new SimpleCommand
                    {
                        CanExecuteDelegate = x => trigger_clipboard != null,
                        ExecuteDelegate = x =>
                        {
                            bool had_error = false;  // flag to warn if some triggers got skipped
                            // The command parameter is cast to an IList of AnalogSignal, such as
                            // the grid's selected rows. Each target copies from the clipboard
                            // trigger; a false return marks an incompatible type, and one message
                            // is shown after every target has been tried instead of stopping at
                            // the first.
                            foreach (AnalogSignal s in (IList)x)
                            {
                                if (!(s.trigger.Copy(trigger_clipboard)))
                                    had_error = true;
                            }
                            if (had_error) MessageBox.Show("Skipped incompatible trigger types.", "Trigger Info Paste", MessageBoxButton.OK, MessageBoxImage.Information);
                        }
                    };
                }
                return fPasteCommand;
            }
        }

        // Show the Cycle Data Collection calc button and options
        public Visibility show_CDC
        {
            get
            {
                return (Properties.has_CDC)
                    ? Visibility.Visible
                    : Visibility.Collapsed;
            }
        }

        // Show the PMU calc button and options
        public Visibility show_PMU
        {
            get
            {
                return (Properties.has_PMU)
                    ? Visibility.Visible
                    : Visibility.Collapsed;
            }
        }

        // Show the PMU calc button and options; use factory mode to access while still unfinished.
        private bool initFactoryPMU = true;
        public Visibility show_factoryPMU
        {
            get
            {
                if(initFactoryPMU) // notify on first get since it takes a while to parse "params.ini" (FactoryMode model initalization)
                {
                    // Subscribed once, on the first read, so later changes to factory mode's
                    // Enabled raise a change for this property.
                    Factory.Mode.PropertyChanged += FactoryModePropertyChanged;
                    initFactoryPMU = false;
                }
                // Needs both factory mode enabled and PMU support; either one false hides it.
                return ((Factory.Mode.Enabled)&&(Properties.has_PMU))
                    ? Visibility.Visible
                    : Visibility.Collapsed;
            }
        }
        private void FactoryModePropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("Enabled"))
                OnPropertyChanged("show_factoryPMU");
        }

        // open a dialog that lets you add a CDC or PMU calculated signal 
        private SimpleCommand fAddCalcCommand;
        public SimpleCommand addcalc_command
        {
            get
            {
                if(fAddCalcCommand == null)
                {
                    fAddCalcCommand = new SimpleCommand
                    {
                        ExecuteDelegate = x =>
                        {
                            // The command parameter is taken as the list of selected grid rows.
                            AddCalcDialog((IList)x);
                        }
                    };
                }
                return fAddCalcCommand;
            }
        }
        // in Analog.cs, hooked to descriptor.cs
        public Action<Tuple<object, IList>> AddCalculation = null;
        public Predicate<int> IsCalcInCDC = null;
        public Predicate<int> IsCalcInPMU = null;
        /// <summary>
        /// Checks the selection, then opens the CDC dialog if the unit has CDC and the PMU dialog
        /// otherwise, passing the chosen calculation and the selection to AddCalculation. The
        /// parameter is the command argument and hides the view-model's selected_signals property
        /// inside this method.
        /// </summary>
        private void AddCalcDialog(IList selected_signals)
        {
            if(selected_signals.Count == 0)
            {
                MessageBox.Show("Select some signals first.", "Add DDR Calc", MessageBoxButton.OK, MessageBoxImage.Information);
                return;
            }
            // Every selected signal must share the first one's signal type; a single mismatch
            // shows a message and returns without changes.
            if(selected_signals.Count > 1)
            {
                for(int i = 1; i < selected_signals.Count; i++)
                {
                    if((selected_signals[i] as AnalogSignal).signalType != (selected_signals[0] as AnalogSignal).signalType)
                    {
                        MessageBox.Show("Cannot mix signal types. Must select signals of the same Signal Type. Nothing changed.", "Add DDR Calc", MessageBoxButton.OK, MessageBoxImage.Information);
                        return;
                    }
                }
            }
            if(Properties.has_PMU)
            {
                // Only a warning: a phase-to-phase selection still goes on to the dialog.
                if ((selected_signals[0] as AnalogSignal).signalType == SignalType.AC_Voltage_pp)
                {
                    MessageBox.Show("Calculations on Phase-to-Phase signals may be added, but they are not supported in the PMU stream.", "DDR/PMU Calculation", MessageBoxButton.OK, MessageBoxImage.Information);
                }
            }

            // The dialog's top-left corner is placed at the main window's centre. Example: Left
            // 100 and Width 800 give x = 500.
            double x = Application.Current.MainWindow.Left + (Application.Current.MainWindow.Width / 2);
            double y = Application.Current.MainWindow.Top + (Application.Current.MainWindow.Height / 2);

            // CDC takes precedence: when has_CDC is true the PMU dialog is not offered, even if
            // has_PMU is also true.
            if (Properties.has_CDC)
            {
                CDCCalc cdc_calc = new CDCCalc(selected_signals[0], AnalogSignals.ToList<AnalogSignal>()) {Left = x, Top = y};
                // ShowDialog returns a nullable bool; only a true result passes the calculation
                // on, and the null-conditional call does nothing if no handler was set.
                if (cdc_calc.ShowDialog().Value)
                {
                    Tuple<Object, IList> params1 = new Tuple<Object, IList>(cdc_calc.calculation, selected_signals);
                    AddCalculation?.Invoke(params1);
                }
            }
            else
            {
                PMUCalc pmu_calc = new PMUCalc((selected_signals[0] as AnalogSignal).signalType) {Left = x, Top = y};
                if (pmu_calc.ShowDialog().Value)
                {
                    Tuple<Object, IList> params1 = new Tuple<Object, IList>(pmu_calc.calculation, selected_signals);
                    AddCalculation?.Invoke(params1);
                }
            }
        }

        SimpleCommand undo_cmd;
        SimpleCommand redo_cmd;
        public SimpleCommand undo_command
        {
            get
            {
                if (undo_cmd == null)
                {
                    undo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => ViewModelStack.CanUndo(),
                        ExecuteDelegate = x => { ViewModelStack.Undo(); }
                    };
                }
                return undo_cmd;
            }
        }
        public SimpleCommand redo_command
        {
            get
            {
                if (redo_cmd == null)
                {
                    redo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => ViewModelStack.CanRedo(),
                        ExecuteDelegate = x => { ViewModelStack.Redo(); }
                    };
                }
                return redo_cmd;
            }
        }
        /// <summary>
        /// Recomputed by OnErrorsChanged, which raises the change after each scan.
        /// </summary>
        public bool has_errors { get; set; }

        /// <summary>
        /// Recomputes from scratch: true if any signal reports HasErrors, false for an empty or
        /// null list. The loop visits every signal even after finding an error.
        /// </summary>
        private void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e)
        {
            has_errors = false;
            if (null != AnalogSignals)
            {
                foreach (AnalogSignal x in AnalogSignals)
                {
                    if (x.HasErrors)
                    {
                        has_errors = true;
                    }
                }
            }
            OnPropertyChanged("has_errors");
        }

        /// <summary>
        /// The collection handler is attached before New fills the list, so the default signals get
        /// their subscriptions as they are added.
        /// </summary>
        public AnalogSignalViewModel()
        {
            ViewModelStack = new UndoableBaseModel();
            AnalogSignals = new ObservableCollection<AnalogSignal>();
            AnalogSignals.CollectionChanged += OnCollectionChanged;
            selected_signals = new List<AnalogSignal>();
            trigger_clipboard = null;

            New();
        }

        // instantiate a default setup; typically used with a new file
        // undoable, caller has to clear undo/redo
        public void New()
        {
            // Closing the info panel first returns the grid to editable multi-select before its
            // rows are replaced.
            info_panel = Visibility.Collapsed;
            // Next time CollectionChanged fires (if it does) it will remove these event handlers
            AnalogSignals.Clear(); // <-- needs to exist for Analog TTs!

            // A fresh SCF_File sized to the configured analog count supplies each channel's
            // defaults; ADC and timing fields start at 0, and each trigger is built from the
            // channel's secondary maximum.
            SCF_File scf = new SCF_File(Properties.number_of_analogs);

            foreach(SCF_ChannelDefinition ch in scf.analog_signals)
            {
                AnalogSignal signal = new AnalogSignal
                {
                    channel_number = ch.channel_number,
                    collection_order = ch.collection_order_index,
                    identifier = ch.identifier,
                    graph_label = ch.graph_label,
                    graph_units = ch.graph_units,
                    ctpt_ratio = ch.ctpt_ratio,
                    decimal_shift = ch.decimal_shift,
                    secondary_max_value = (float)ch.secondary_max_value,
                    time_delay = 0,
                    adc_scale = 0,
                    adc_offset = 0,
                    phase_angle_adj = 0,
                    signalType = (SignalType)ch.signal_type,
                    group = ch.group_number,
                    phase = ch.phase_char,
                    iv_pair = ch.iv_pair,
                    trigger = new AnalogTrigger(ch.secondary_max_value),
                };
                // Each signal's own stacks are cleared before being replaced by the shared ones,
                // and the shared history is cleared after the loop, so building the defaults
                // leaves the shared history empty.
                signal.ClearUndoRedo();
                signal.UndoStack = ViewModelStack.UndoStack;
                signal.RedoStack = ViewModelStack.RedoStack;
                AnalogSignals.Add(signal);
            }
            ViewModelStack.ClearUndoRedo();
        }

        // Undoable, caller has to clear undo/redo
        public void Load(List<DFRconfig_Analog_Signal> signal_list)
        {
            info_panel = Visibility.Collapsed;
            // Next time CollectionChanged fires (if it does) it will remove these event handlers
            AnalogSignals.Clear();

            foreach (DFRconfig_Analog_Signal signal in signal_list)
            {
                // Text fields are trimmed, and the trigger is restored from the saved trigger
                // record together with the channel's secondary maximum.
                AnalogSignal analog = new AnalogSignal
                {
                    channel_number = signal.channel_number,
                    identifier = signal.identifier.Trim(),
                    graph_label = signal.graph_label.Trim(),
                    graph_units = signal.graph_units.Trim(),
                    collection_order = signal.collection_order,
                    ctpt_ratio = signal.ctpt_ratio,
                    decimal_shift = signal.decimal_shift,
                    secondary_max_value = (float)signal.secondary_max_value,
                    time_delay = signal.time_delay,
                    adc_scale = signal.adc_scale,
                    adc_offset = signal.adc_offset,
                    phase_angle_adj = signal.phase_angle_adj,
                    signal_type = signal.signal_type,
                    group = signal.group,
                    phase = signal.phase,
                    iv_pair = signal.iv_pair,
                    trigger = new AnalogTrigger((double)signal.secondary_max_value, signal.trigger)
                };
                analog.ClearUndoRedo();
                analog.UndoStack = ViewModelStack.UndoStack;
                analog.RedoStack = ViewModelStack.RedoStack;
                AnalogSignals.Add(analog);
            }
            // The initializer sets each property before the signal joins the collection and gets
            // its handlers, so OnPropertyChanged never sees them. The uniqueness rules are
            // therefore applied here in one pass over both fields.
            foreach (AnalogSignal sig in AnalogSignals)
            {
                List<String> errors = new List<String>();
                List<String> errors2 = new List<String>();
                foreach (AnalogSignal s in AnalogSignals)
                {
                    if (s.channel_number != sig.channel_number)
                    {
                        if (s.identifier.Equals(sig.identifier))
                        {
                            errors.Add(String.Format("Descriptions must be unique, matches channel {0}", s.channel_number));
                        }
                        if (s.graph_label.Equals(sig.graph_label))
                        {
                            errors2.Add(String.Format("Graph Labels must be unique, matches channel {0}", s.channel_number));
                        }
                    }
                }
                sig.Validate(errors, "identifier");
                sig.Validate(errors2, "graph_label");
            }
            // Clears the shared history so that the load itself is not an undo step.
            ViewModelStack.ClearUndoRedo();
        }

        /// <summary>
        /// Writes each signal into the SCF channel with the same collection order index, replacing
        /// that channel's flags with the Analog flag alone.
        /// </summary>
        public void Export(SCF_File scf)
        {
            foreach(AnalogSignal signal in AnalogSignals)
            {
                SCF_ChannelDefinition ch = scf.GetSignalByCollectionOrderIndex(signal.collection_order);
                ch.flags = SCF_ChannelDefinition.FlagBits.Analog; // use NIDAQ
                ch.identifier = signal.identifier;
                ch.graph_label = signal.graph_label;
                ch.graph_units = signal.graph_units;
                ch.decimal_shift = (byte)signal.decimal_shift;
                ch.secondary_calibration = (float)signal.secondary_calibration;
                // Primary calibration is derived from the secondary one. Example:
                // secondary_calibration 2, secondary_turns 5, primary_turns 1000 and decimal_shift
                // 1 give 2 × 5 / (1000 × 10) = 0.001.
                ch.primary_calibration = (float)(signal.secondary_calibration * signal.secondary_turns / (signal.primary_turns * Math.Pow(10, signal.decimal_shift)));
                ch.iv_pair = signal.iv_pair;
                ch.ctpt_ratio = signal.ctpt_ratio;
                // The channel records a DC voltage trigger only when the trigger type is VOLTS_DC.
                ch.is_Vdc_trigger = (signal.trigger.triggerType == TriggerType.VOLTS_DC);
                ch.signal_type = (int)signal.signalType;
                ch.group_number = signal.group;
                ch.phase_char = signal.phase;
            }
        }

        /// <summary>
        /// Copies each signal's time delay, ADC scale, ADC offset and phase angle adjustment into
        /// the PMU program, addressed by the SCF channel with the matching collection order.
        /// </summary>
        public void Export(PMU_Program pmu, SCF_File scf)
        {
            foreach (AnalogSignal channel in AnalogSignals)
            {
                SCF_ChannelDefinition signal = scf.GetSignalByCollectionOrderIndex(channel.collection_order);
                pmu.SetADC(signal, channel.time_delay, channel.adc_scale, channel.adc_offset, channel.phase_angle_adj);
            }
        }
        /// <summary>
        /// For each fault program, takes the SCF channels that program uses. For analog ones it
        /// writes the trigger type, the operation limit and the settings for that type, each
        /// addressed by the channel's dispatch list index. Signals are matched to channels by
        /// collection order.
        /// </summary>
        public void Export(List<Fault_Program> fault_programs, SCF_File scf)
        {
            foreach (Fault_Program program in fault_programs)
            {
                List<SCF_ChannelDefinition> signals = scf.GetSignalListForProgram(program.index, true);

                foreach (SCF_ChannelDefinition channel in signals)
                {
                    if (channel.is_analog)
                    {
                        AnalogSignal signal = (from s in AnalogSignals where s.collection_order == channel.collection_order_index select s).FirstOrDefault();
                        // The type is written before the type-specific settings below, and the
                        // default case rewrites it as OFF.
                        program.SetTriggerType(channel.dispatch_list_index, (int)signal.trigger.triggerType, channel.channel_id);

                        double OL;
                        // Operation limit is 0 for a disabled trigger, Tmax when forced to
                        // maximum, and the entered op_limit otherwise. Example: enabled, not
                        // forced, with op_limit 5 gives 5; disabled gives 0 whatever op_limit
                        // holds.
                        if(!(signal.trigger.trigger_enabled))
                        { 
                            OL = 0; 
                        }
                        else if(signal.trigger.op_limit_force_max) 
                        { 
                            OL = signal.trigger.Tmax; 
                        }
                        else
                        {
                            OL = signal.trigger.op_limit;
                        }
                        program.SetOperationLimiter(channel.dispatch_list_index, OL);

                        // Threshold levels are passed with the channel's secondary calibration,
                        // and rate-of-change triggers with the line frequency; delays and time
                        // constants are passed as entered.
                        switch (signal.trigger.triggerType)
                        {
                            // OFF writes nothing beyond the type and operation limit already set
                            // above.
                            case TriggerType.OFF:
                                break;
                            case TriggerType.SP_TOT:
                                program.SetAmps1_OverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.over_trigger);
                                program.SetAmps1_OverTriggerDelay(channel.dispatch_list_index, signal.trigger.over_delay);
                                break;
                            case TriggerType.AMPS_3:
                                program.SetAmps3_NegSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.neg_seq_over_trigger);
                                program.SetAmps3_NegSeqOverTriggerDelay(channel.dispatch_list_index, signal.trigger.neg_seq_delay);
                                program.SetAmps3_ZeroSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.zero_seq_over_trigger);
                                program.SetAmps3_ZeroSeqOverTriggerDelay(channel.dispatch_list_index, signal.trigger.zero_seq_delay);
                                program.SetAmps3_PosSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.pos_seq_over_trigger);
                                program.SetAmps3_PosSeqOverTriggerDelay(channel.dispatch_list_index, signal.trigger.pos_seq_delay);
                                break;
                            case TriggerType.VOLTS_1:
                                program.SetVolts1_RecloseHoldOff(channel.dispatch_list_index, signal.trigger.reclose_holdoff);
                                program.SetVolts1_VoltageSmoothingTimeConstant(channel.dispatch_list_index, signal.trigger.v_smoothing_tc);
                                program.SetVolts1_DeadBandUpperLimit(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.dead_band_upper_limit);
                                program.SetVolts1_Hysteresis(channel.dispatch_list_index, signal.trigger.hysteresis);
                                program.SetVolts1_RateOfChangeTrigger(channel.dispatch_list_index, scf.collection_info.line_frequency, signal.trigger.delta_trigger);
                                program.SetVolts1_RateOfChangeTriggerDelay(channel.dispatch_list_index, signal.trigger.delta_delay);
                                program.SetVolts1_UnderTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.under_trigger);
                                program.SetVolts1_OverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.over_trigger);
                                program.SetVolts1_UnderTriggerDelay(channel.dispatch_list_index, signal.trigger.under_delay);
                                break;
                            case TriggerType.VOLTS_1X:
                                program.SetVolts1X_RecloseHoldOff(channel.dispatch_list_index, signal.trigger.reclose_holdoff);
                                program.SetVolts1X_VoltageSmoothingTimeConstant(channel.dispatch_list_index, signal.trigger.v_smoothing_tc);
                                program.SetVolts1X_DeadBandUpperLimit(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.dead_band_upper_limit);
                                program.SetVolts1X_UnderTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.under_trigger);
                                program.SetVolts1X_OverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.over_trigger);
                                program.SetVolts1X_UnderTriggerDelay(channel.dispatch_list_index, signal.trigger.under_delay);
                                break;
                            case TriggerType.VOLTS_3:
                                program.SetVolts3_RecloseHoldOff(channel.dispatch_list_index, signal.trigger.reclose_holdoff);
                                program.SetVolts3_VoltageSmoothingTimeConstant(channel.dispatch_list_index, signal.trigger.v_smoothing_tc);
                                program.SetVolts3_NegSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.neg_seq_over_trigger);
                                program.SetVolts3_NegSeqOverTriggerDelay(channel.dispatch_list_index, signal.trigger.neg_seq_delay);
                                program.SetVolts3_ZeroSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.zero_seq_over_trigger);
                                program.SetVolts3_ZeroSeqOverTriggerDelay(channel.dispatch_list_index, signal.trigger.zero_seq_delay);
                                program.SetVolts3_DeadBandUpperLimit(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.dead_band_upper_limit);
                                program.SetVolts3_Hysteresis(channel.dispatch_list_index, signal.trigger.hysteresis);
                                program.SetVolts3_RateOfChangeTrigger(channel.dispatch_list_index, scf.collection_info.line_frequency, signal.trigger.delta_trigger);
                                program.SetVolts3_RateOfChangeTriggerDelay(channel.dispatch_list_index, signal.trigger.delta_delay);
                                program.SetVolts3_PosSeqUnderTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.pos_seq_under_trigger);
                                program.SetVolts3_PosSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.pos_seq_over_trigger);
                                program.SetVolts3_PosSeqUnderTriggerDelay(channel.dispatch_list_index, signal.trigger.pos_seq_under_delay);
                                break;
                            case TriggerType.VOLTS_3X:
                                program.SetVolts3X_RecloseHoldOff(channel.dispatch_list_index, signal.trigger.reclose_holdoff);
                                program.SetVolts3X_VoltageSmoothingTimeConstant(channel.dispatch_list_index, signal.trigger.v_smoothing_tc);
                                program.SetVolts3X_NegSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.neg_seq_over_trigger);
                                program.SetVolts3X_NegSeqOverTriggerDelay(channel.dispatch_list_index, signal.trigger.neg_seq_delay);
                                program.SetVolts3X_ZeroSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.zero_seq_over_trigger);
                                program.SetVolts3X_ZeroSeqOverTriggerDelay(channel.dispatch_list_index, signal.trigger.zero_seq_delay);
                                program.SetVolts3X_DeadBandUpperLimit(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.dead_band_upper_limit);
                                program.SetVolts3X_PosSeqUnderTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.pos_seq_under_trigger);
                                program.SetVolts3X_PosSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.pos_seq_over_trigger);
                                program.SetVolts3X_PosSeqUnderTriggerDelay(channel.dispatch_list_index, signal.trigger.pos_seq_under_delay);
                                break;
                            case TriggerType.VOLTS_DC:
                                program.SetVoltsDC_VoltageSmoothingTimeConstant(channel.dispatch_list_index, signal.trigger.v_smoothing_tc);
                                program.SetVoltsDC_UnderTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.under_trigger);
                                program.SetVoltsDC_OverTrigger(channel.dispatch_list_index, channel.secondary_calibration, signal.trigger.over_trigger);
                                program.SetVoltsDC_UnderTriggerDelay(channel.dispatch_list_index, signal.trigger.under_delay);
                                program.SetVoltsDC_OverTriggerDelay(channel.dispatch_list_index, signal.trigger.over_delay);
                                break;
                            case TriggerType.LINE:
                                // A LINE trigger is tied to the phase C signal that has the same
                                // signal type and group. That signal's dispatch index within this
                                // program is passed along with this channel's phase.
                                AnalogSignal signal_c = (from s in AnalogSignals where s.signalType == signal.signalType && s.@group == signal.@group && s.phase.Equals('C') select s).FirstOrDefault();
                                SCF_ChannelDefinition sig = signals.Find(ch => ch.channel_number == signal_c.channel_number);
                                program.SetPhaseC(channel.dispatch_list_index, channel.phase, sig.dispatch_list_index);
                                break;
                            default:
                                // Any other trigger type value is written as OFF.
                                program.SetTriggerType(channel.dispatch_list_index, (int)TriggerType.OFF, channel.channel_id);
                                break;
                        }
                    }
                }
            }
        }

        // if there are extra elements in AnalogSignals, remove them
        // if there are missing elements in AnalogSignals, meaning it doesn't have enough elements to represent all channels, add more
        // do this if the number of analogs changes, from Analog.cs but effects all signal tabs
        public void SetNumberOfSignals()
        {
            // Removes signals from the end until the count matches, then appends default signals
            // from the SCF entry at the current count. Example: going from 8 to 12 appends entries
            // 8 to 11 of scf.analog_signals. RemoveAt reports the removed item, so its handlers
            // are detached.
            int number_of_analogs = Properties.number_of_analogs;
            SCF_File scf = new SCF_File(Properties.number_of_analogs);
            while (AnalogSignals.Count > number_of_analogs)
            {
                AnalogSignals.RemoveAt(AnalogSignals.Count - 1);
            }
            while (AnalogSignals.Count < number_of_analogs)
            {
                SCF_ChannelDefinition ch = scf.analog_signals[AnalogSignals.Count];
                AnalogSignal signal = new AnalogSignal
                {
                    channel_number = ch.channel_number,
                    collection_order = ch.collection_order_index,
                    identifier = ch.identifier,
                    graph_label = ch.graph_label,
                    graph_units = ch.graph_units,
                    ctpt_ratio = ch.ctpt_ratio,
                    decimal_shift = ch.decimal_shift,
                    secondary_max_value = (float)ch.secondary_max_value,
                    time_delay = 0,
                    adc_scale = 0,
                    adc_offset = 0,
                    phase_angle_adj = 0,
                    signalType = (SignalType)ch.signal_type,
                    group = ch.group_number,
                    phase = ch.phase_char,
                    iv_pair = ch.iv_pair,
                    trigger = new AnalogTrigger(ch.secondary_max_value),
                };
                signal.ClearUndoRedo();
                signal.UndoStack = ViewModelStack.UndoStack;
                signal.RedoStack = ViewModelStack.RedoStack;
                AnalogSignals.Add(signal);
            }
            // Collection order is then reassigned for every signal from the SCF entry at
            // channel_number - 1, so channel numbers are taken as 1-based positions in
            // scf.analog_signals.
            foreach (AnalogSignal signal in AnalogSignals)
            {
                signal.collection_order = scf.analog_signals[signal.channel_number - 1].collection_order_index;
            }
            // The added and removed signals are not kept as undo steps.
            ViewModelStack.ClearUndoRedo();
        }


        /// <summary>
        /// Rewrites one text column of every signal: 0 is identifier, 1 is graph_label and 2 is
        /// graph_units; any other column changes nothing. find is a regular expression, and the
        /// replacement is a Regex.Replace pattern, so $ sequences in it act as substitutions.
        /// </summary>
        public void FindAndReplace(int column, string find, string replace)
        {
            string s;

            // A trailing # asks for the channel number to be appended as at least two digits, and
            // TrimEnd strips every trailing #. Example: CH# on channel 7 gives CH07, and on
            // channel 12 gives CH12.
            bool add_nums = replace.EndsWith("#");

            if (add_nums)
            {
                replace = replace.TrimEnd('#');
            }

            foreach (AnalogSignal x in AnalogSignals)
            {
                if (add_nums)
                {
                    s = String.Format("{0}{1:00}", replace, x.channel_number);
                }
                else
                {
                    s = replace;
                }
                switch (column)
                {
                    case 0: //identifier
                        x.identifier = Regex.Replace(x.identifier, find, s);
                        break;
                    case 1: //graph_label
                        x.graph_label = Regex.Replace(x.graph_label, find, s);
                        break;
                    case 2: //graph_units
                        x.graph_units = Regex.Replace(x.graph_units, find, s);
                        break;
                }
            }
        }
    }
}
