/*
 * Holds the editable lists of digital groups and digital signals behind the digital input grids,
 * and keeps them in step with validation, a global dirty flag and one shared undo/redo history.
 * New, Load and the SetNumberOf methods rebuild or resize the lists. Each of them gives every item
 * the view model's own undo and redo stacks before adding it, so the collection handlers subscribe
 * to those shared stacks and one undo/redo command pair serves every row. A property change on any
 * item marks the document dirty and reruns the uniqueness checks across the whole list. The two
 * Export methods copy names, normal states and event settings into a system configuration file and
 * its fault programs.
 */
using DFR_Configuration_Editor.Model;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using Trigger_Configuration_File;

namespace DFR_Configuration_Editor.ViewModel
{
    class DigitalSignalViewModel : BindableBase
    {
        // undo/redo stack object
        private UndoableBaseModel ViewModelStack;

        // this is the collection that gets data bound to the digital group data grid view
        public ObservableCollection<DigitalGroup> DigitalGroups { get; set; }

        /// <summary>
        /// Flat list of every digital input across all groups; each signal points back at its group
        /// through digital_group, and Export and FindAndReplace look signals up by channel_number.
        /// </summary>
        public ObservableCollection<DigitalSignal> DigitalSignals { get; set; }

        /// <summary>
        /// Set from the grid selection; AddEventDialog reads it and stops with a message while it
        /// is null.
        /// </summary>
        public DigitalSignal selected_signal { get; set; }

        public DataGridCellInfo current_cell { get; set; }

        /// <summary>
        /// Supplied from outside; the is_irigb branch of OnSignalPropertyChanged calls these
        /// without a null check, so each must be assigned before that property can change on a unit
        /// whose CDC or PMU flag is set.
        /// </summary>
        public Predicate<int> IsEventInCDC;
        public Predicate<int> IsEventInPMU;

        /// <summary>
        /// Attaches the undo/redo, property and error handlers to each added group and detaches
        /// them from each removed one. New, Load and SetNumberOfGroups assign the shared stacks
        /// before calling Add, so these subscriptions land on the shared stacks rather than on a
        /// group's private ones.
        /// </summary>
        private void OnGroupsChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // things to do when the collection of digital groups changes
            // add/remove attaching to event handlers that tell you when properties have changed, notify ui collection has changed

            // listen for changes to the undo/redo stack so you can enable and disable menu itesm for undo and redo
            // the view model shares the undo/redo stack object with its items

            if(e.NewItems != null)
            {
                foreach(DigitalGroup g in e.NewItems)
                {
                    g.UndoStack.CollectionChanged += UndoStackChanged;
                    g.RedoStack.CollectionChanged += RedoStackChanged;

                    g.PropertyChanged += OnGroupPropertyChanged;
                    g.ErrorsChanged += OnErrorsChanged;
                }
            }

            if(e.OldItems != null)
            {
                foreach (DigitalGroup g in e.OldItems)
                {
                    g.UndoStack.CollectionChanged -= UndoStackChanged;
                    g.RedoStack.CollectionChanged -= RedoStackChanged;

                    g.PropertyChanged -= OnGroupPropertyChanged;
                    g.ErrorsChanged -= OnErrorsChanged;
                }
            }

            // Recomputes the summary error flag after every change to the list, so removing the
            // only group with errors also clears has_errors.
            OnErrorsChanged(null, null);
        }

        /// <summary>
        /// Same wiring as OnGroupsChanged but for signals, whose property changes are routed to
        /// OnSignalPropertyChanged instead.
        /// </summary>
        private void OnSignalsChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // things to do when the collection of digital signals changes
            // add/remove attaching to event handlers that tell you when properties have changed, notify ui collection has changed

            if (e.NewItems != null)
            {
                foreach (DigitalSignal g in e.NewItems)
                {
                    g.UndoStack.CollectionChanged += UndoStackChanged;
                    g.RedoStack.CollectionChanged += RedoStackChanged;

                    g.PropertyChanged += OnSignalPropertyChanged;
                    g.ErrorsChanged += OnErrorsChanged;
                }
            }
            if (e.OldItems != null)
            {
                foreach (DigitalSignal g in e.OldItems)
                {
                    g.UndoStack.CollectionChanged -= UndoStackChanged;
                    g.RedoStack.CollectionChanged -= RedoStackChanged;

                    g.PropertyChanged -= OnSignalPropertyChanged;
                    g.ErrorsChanged -= OnErrorsChanged;
                }
            }

            OnErrorsChanged(null, null);
        }


        /// <summary>
        /// Every group property change marks the document dirty. Changes to identifier or
        /// graph_label then recheck that value against all groups, because editing one group can
        /// create or remove a clash on another group.
        /// </summary>
        private void OnGroupPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            Dirty.Flag.Set();
            // things to do when a group property has changed

            if (e.PropertyName == "identifier")
            {
                // group descriptions must be unique

                foreach (DigitalGroup g in DigitalGroups)
                {
                    // Built fresh for each group, so a group with no clash is passed an empty list
                    // for that property.
                    List<String> errors = new List<string>();
                    foreach (DigitalGroup a in DigitalGroups)
                    {
                        // Groups are told apart by group_number, not by reference, and
                        // string.Equals compares ordinally and case-sensitively. Example:
                        // identifiers "Bus A", "Bus A", "bus a" on groups 1, 2, 3 give group 1
                        // "matches group 2", group 2 "matches group 1", and group 3 an empty list.
                        if (a.group_number != g.group_number && string.Equals(a.identifier, g.identifier))
                        {
                            errors.Add(string.Format("Group Descriptions must be unique, matches group {0}", a.group_number));
                        }
                    }

                    g.Validate(errors, "identifier");
                }
                // An identifier change cannot create a label clash, so the label pass is skipped.
                return;
            }

            if(e.PropertyName == "graph_label")
            {
                // group labels must be unique

                foreach (DigitalGroup g in DigitalGroups)
                {
                    List<String> errors = new List<string>();
                    foreach (DigitalGroup a in DigitalGroups)
                    {
                        if (a.group_number != g.group_number && string.Equals(a.graph_label, g.graph_label))
                        {
                            errors.Add(string.Format("Group Labels must be unique, matches group {0}", a.group_number));
                        }
                    }

                    g.Validate(errors, "graph_label");
                }
            }
        }

        /// <summary>
        /// Signal counterpart of OnGroupPropertyChanged, telling signals apart by channel_number;
        /// it also refreshes the DDR flag for the IRIG-B group when is_irigb changes.
        /// </summary>
        private void OnSignalPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            Dirty.Flag.Set();
            // things to do when a signal property changes

            if (e.PropertyName == "identifier")
            {
                // descriptions must be unique

                foreach (DigitalSignal s in DigitalSignals)
                {
                    List<String> errors = new List<string>();
                    foreach (DigitalSignal a in DigitalSignals)
                    {
                        if (a.channel_number != s.channel_number && string.Equals(a.identifier, s.identifier))
                        {
                            errors.Add(string.Format("Descriptions must be unique, matches channel {0}", a.channel_number));
                        }
                    }

                    s.Validate(errors, "identifier");
                }
                return;
            }

            if (e.PropertyName == "graph_label")
            {
                // labels must be unique

                foreach (DigitalSignal s in DigitalSignals)
                {
                    List<String> errors = new List<string>();
                    foreach (DigitalSignal a in DigitalSignals)
                    {
                        if (a.channel_number != s.channel_number && string.Equals(a.graph_label, s.graph_label))
                        {
                            errors.Add(string.Format("Group Labels must be unique, matches channel {0}", a.channel_number));
                        }
                    }

                    s.Validate(errors, "graph_label");
                }
            }

            // The graph_label branch above has no return, but this test simply fails for it.
            if(e.PropertyName == "is_irigb")
            {
                // When both CDC and PMU are present, the PMU check runs second and its result
                // overwrites the CDC result. Both checks use the irigb_group held in the shared
                // properties, not the signal that changed.
                if(Information.Properties.has_CDC)
                {
                    Information.Properties.is_GroupInDDR = IsEventInCDC(Information.Properties.irigb_group);
                }
                if(Information.Properties.has_PMU)
                {
                    Information.Properties.is_GroupInDDR = IsEventInPMU(Information.Properties.irigb_group);
                }
            }
        }

        /// <summary>
        /// Passes the request on to every group in the list.
        /// </summary>
        public void UpdateTmax()
        {
            foreach(DigitalGroup g in DigitalGroups)
            {
                g.UpdateTmax();
            }
        }

        /// <summary>
        /// Fires whenever the shared undo stack changes, so the undo button's enabled state follows
        /// CanUndo.
        /// </summary>
        private void UndoStackChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // notifies undo/redo menu item to update
            undo_command.OnCanExecuteChanged();
        }

        private void RedoStackChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // notifies undo/redo menu item to update
            redo_command.OnCanExecuteChanged();
        }
        /// <summary>
        /// Computed on each read; nothing here raises a change notification for these, so bindings
        /// pick up a new value only when they read again.
        /// </summary>
        public Visibility show_CDC => Information.Properties.has_CDC ? Visibility.Visible : Visibility.Collapsed;
        public Visibility show_PMU => Information.Properties.has_PMU ? Visibility.Visible : Visibility.Collapsed;

        private Visibility fHelpPanel = Visibility.Collapsed;
        /// <summary>
        /// Raises its own change notification so the bound panel shows or hides as soon as
        /// help_command flips it.
        /// </summary>
        public Visibility help_panel
        {
            get => fHelpPanel;
            set
            {
                fHelpPanel = value;
                OnPropertyChanged("help_panel");
            }
        }
        private SimpleCommand fHelpCommand;
        /// <summary>
        /// Created on first read and reused afterwards; each execution toggles help_panel between
        /// Visible and Collapsed.
        /// </summary>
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
                            help_panel = help_panel == Visibility.Collapsed ? Visibility.Visible : Visibility.Collapsed;
                        }
                    };
                }
                return fHelpCommand;
            }
        }
        

        private SimpleCommand undo_cmd;
        /// <summary>
        /// Created on first read. CanExecute asks the shared stack, and UndoStackChanged prompts
        /// the UI to ask again whenever that stack changes.
        /// </summary>
        public SimpleCommand undo_command
        {
            get
            {
                if (undo_cmd == null)
                {
                    undo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => ViewModelStack.CanUndo(),
                        ExecuteDelegate = x => ViewModelStack.Undo()
                    };
                }
                return undo_cmd;
            }
        }

        private SimpleCommand redo_cmd;
        /// <summary>
        /// Redo counterpart of undo_command, refreshed through RedoStackChanged.
        /// </summary>
        public SimpleCommand redo_command
        {
            get
            {
                if (redo_cmd == null)
                {
                    redo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => ViewModelStack.CanRedo(),
                        ExecuteDelegate = x => ViewModelStack.Redo()
                    };
                }
                return redo_cmd;
            }
        }

        /// <summary>
        /// Maintained by OnErrorsChanged; the auto-property setter raises no notification, so a
        /// direct assignment from outside is not seen by bindings.
        /// </summary>
        public bool has_errors { get; set; }

        /// <summary>
        /// Ignores its arguments and rescans all groups and signals, so it works both as an
        /// ErrorsChanged handler and as a plain recompute call with nulls. A single item with
        /// errors is enough to set has_errors to true.
        /// </summary>
        private void OnErrorsChanged(object sender, System.ComponentModel.DataErrorsChangedEventArgs e)
        {
            has_errors = false;
            foreach (DigitalGroup g in DigitalGroups)
            {
                if (g.HasErrors)
                {
                    has_errors = true;
                }
            }
            foreach (DigitalSignal s in DigitalSignals)
            {
                if (s.HasErrors)
                {
                    has_errors = true;
                }
            }
            OnPropertyChanged("has_errors");
        }

        private SimpleCommand fAddEventCommand;
        /// <summary>
        /// Hook for opening the add-event flow, assigned from outside and called with the selected
        /// signal's group.
        /// </summary>
        public Action<DigitalGroup> AddEvent;
        public SimpleCommand addevent_command
        {
            get
            {
                if (fAddEventCommand == null)
                {
                    fAddEventCommand = new SimpleCommand
                    {
                        ExecuteDelegate = x => AddEventDialog()
                    };
                }
                return fAddEventCommand;
            }
        }

        /// <summary>
        /// Needs a selected signal; without one it shows a message and returns. If AddEvent was
        /// never assigned, the null-conditional call makes the command do nothing.
        /// </summary>
        private void AddEventDialog()
        {
            if(selected_signal == null)
            {
                MessageBox.Show("Select a digital input first.", "Add DDR Digital Group", MessageBoxButton.OK);
                return;
            }
            AddEvent?.Invoke(selected_signal.digital_group);

        }

        /// <summary>
        /// The collection handlers are attached before New runs, so the default items New adds are
        /// wired to the shared stacks and error tracking from the start.
        /// </summary>
        public DigitalSignalViewModel()
        {
            ViewModelStack = new UndoableBaseModel();
            DigitalGroups = new ObservableCollection<DigitalGroup>();
            DigitalGroups.CollectionChanged += OnGroupsChanged;

            DigitalSignals = new ObservableCollection<DigitalSignal>();
            DigitalSignals.CollectionChanged += OnSignalsChanged;

            // put straight into new so the defaults show up
            New();
        }

        /// <summary>
        /// Rebuilds both lists as defaults from a fresh system configuration file sized by
        /// number_of_analogs: one group per digital group definition, then 16 signals per group.
        /// </summary>
        public void New()
        {
            DigitalGroups.Clear();

            DigitalSignals.Clear();

            System_Configuration_File.SCF_File scf = new System_Configuration_File.SCF_File(Information.Properties.number_of_analogs);
            foreach (System_Configuration_File.SCF_ChannelDefinition d in scf.digital_groups)
            {
                DigitalGroup g = new DigitalGroup
                {
                    group_number = d.group_number,
                    collection_order = d.collection_order_index,
                    channel_id = d.channel_id,
                    identifier = d.identifier,
                    graph_label = d.graph_label,
                    abnormal_delay = 0,
                    op_limit = Customer.Preferences.digital_op_limit
                };

                // Runs while the group still holds its own stacks, before they are swapped for the
                // shared ones; the swap comes before Add so OnGroupsChanged subscribes to the
                // shared stacks.
                g.ClearUndoRedo();
                g.UndoStack = ViewModelStack.UndoStack;
                g.RedoStack = ViewModelStack.RedoStack;
                DigitalGroups.Add(g);
            }

            // Numbering runs on across groups: with two groups, the first gets channels 1 to 16
            // and the second 17 to 32. Labels are padded to two digits, so channel 7 becomes "D07"
            // and channel 17 "D17", while channel 100 would give "D100".
            int channel_number = 0;
            foreach (DigitalGroup g in DigitalGroups)
            {
                for (int i = 0; i < 16; i++)
                {
                    channel_number++;
                    DigitalSignal s = new DigitalSignal
                    {
                        digital_group = g,
                        channel_number = channel_number,
                        identifier = string.Format("Digital Input {0}", channel_number),
                        graph_label = string.Format("D{0:00}", channel_number),
                        normalState = Model.Digital.NormalState.Open_0,
                        eventType = Model.Digital.EventType.None
                    };

                    s.ClearUndoRedo();
                    s.UndoStack = ViewModelStack.UndoStack;
                    s.RedoStack = ViewModelStack.RedoStack;
                    DigitalSignals.Add(s);
                }
            }

            // Clears the history so the default build itself cannot be undone.
            ViewModelStack.ClearUndoRedo();
        }

        /// <summary>
        /// Replaces both lists with loaded configuration data; identifier and graph_label must not
        /// be null, since they are trimmed. Items get their values in the initializer before Add,
        /// while no handlers are attached, so the uniqueness checks run explicitly here rather than
        /// through the property handlers.
        /// </summary>
        public void Load(List<DFRconfig_Digital_Group> group_list, List<DFRconfig_Digital_Signal> signal_list)
        {
            DigitalGroups.Clear();
            DigitalSignals.Clear();

            foreach (DFRconfig_Digital_Group config_group in group_list)
            {
                DigitalGroup g = new DigitalGroup
                {
                    group_number = config_group.group_number,
                    collection_order = config_group.collection_order,
                    channel_id = config_group.channel_id,
                    identifier = config_group.identifier.Trim(),
                    graph_label = config_group.graph_label.Trim(),
                    abnormal_delay = config_group.abnormal_delay,
                    op_limit = config_group.op_limit
                };
                g.ClearUndoRedo();
                g.UndoStack = ViewModelStack.UndoStack;
                g.RedoStack = ViewModelStack.RedoStack;
                DigitalGroups.Add(g);
            }

            // do validation for groups here since we just loaded the data

            foreach(DigitalGroup g in DigitalGroups)
            {
                // Description and label clashes are gathered in one pass, and each group receives
                // both lists, empty when nothing matches.
                List<string> description_errors = new List<string>();
                List<string> graph_errors = new List<string>();
                foreach(DigitalGroup check in DigitalGroups)
                {
                    if(check.group_number != g.group_number)
                    {
                        if(string.Equals(check.identifier, g.identifier))
                        {
                            description_errors.Add(string.Format("Group Descriptions must be unique, matches group {0}", check.group_number));
                        }
                        if (string.Equals(check.graph_label, g.graph_label))
                        {
                            graph_errors.Add(string.Format("Group Labels must be unique, matches group {0}", check.group_number));
                        }
                    }
                }
                g.Validate(description_errors, "identifier");
                g.Validate(graph_errors, "graph_label");
            }

            foreach (DFRconfig_Digital_Signal channel in signal_list)
            {
                // The group is matched by group_number with FirstOrDefault, so a signal whose
                // group is absent from group_list gets a null digital_group. Normal state and
                // event type are converted through the Digital helpers.
                DigitalSignal s = new DigitalSignal
                {
                    // the group corresponding to the signal
                    digital_group = DigitalGroups.FirstOrDefault(x => x.group_number == channel.digital_group),
                    channel_number = channel.channel_number,
                    identifier = channel.identifier.Trim(),
                    graph_label = channel.graph_label.Trim(),
                    normalState = Digital.GetNormalState(channel.normal_state),
                    eventType = Digital.GetEventType(channel.event_type)
                };

                s.ClearUndoRedo();
                s.UndoStack = ViewModelStack.UndoStack;
                s.RedoStack = ViewModelStack.RedoStack;

                DigitalSignals.Add(s);
            }

            // do validation for signals here since we just loaded the data
            foreach (DigitalSignal signal in DigitalSignals)
            {
                // Same pairwise check as the group pass, but comparing signals by channel_number.
                List<String> descriptionerrors = new List<string>();
                List<String> grapherrors = new List<string>();
                foreach (DigitalSignal channel in DigitalSignals)
                {
                    if (channel.channel_number != signal.channel_number)
                    {
                        if (string.Equals(channel.identifier, signal.identifier))
                        {
                            descriptionerrors.Add(string.Format("Descriptions must be unique, matches channel {0}", channel.channel_number));
                        }

                        if (string.Equals(channel.graph_label, signal.graph_label))
                        {
                            grapherrors.Add(string.Format("Graph Labels must be unique, matches channel {0}", channel.channel_number));
                        }
                    }


                }

                signal.Validate(descriptionerrors, "identifier");
                signal.Validate(grapherrors, "graph_label");
            }

            // Clearing here keeps undo from stepping back into the previously open data.
            ViewModelStack.ClearUndoRedo();
        }

        /// <summary>
        /// Writes group names, signal names and signal normal states into scf. Each group's
        /// definition is found by channel_id, and each of its 16 bits maps to one input definition;
        /// the signal whose channel_number equals that definition's supplies the values. First
        /// throws if no such signal exists, so every input of every present group needs a signal.
        /// Event types are not written here; the fault program Export handles them.
        /// </summary>
        public void Export(System_Configuration_File.SCF_File scf)
        {
            foreach (DigitalGroup group in DigitalGroups)
            {
                // get the channel scf definition that matches the group channel id
                System_Configuration_File.SCF_ChannelDefinition channel = scf.GetSignalByChannelID(group.channel_id);
                // After the names, the loop below walks mask from 0x8000 down to 0x0001, halving
                // each step, so it visits all 16 bits highest first and ends when the shift
                // reaches 0.
                channel.identifier = group.identifier;
                channel.graph_label = group.graph_label;

                // loop through all 16bits of the digital word
                for (ushort mask = 0x8000; mask > 0; mask >>= 1)
                {
                    // get the scf configuration data to modify
                    System_Configuration_File.SCF_DigitalInputDefinition digital_input = scf.GetDiscreteDigitalInput(channel.channel_id, mask);
                    // find the corresponding ignalviewmodel we need to pull this data from
                    DigitalSignal signal = DigitalSignals.First(d => d.channel_number == digital_input.channel_number);

                    digital_input.identifier = signal.identifier;
                    digital_input.graph_label = signal.graph_label;
                    digital_input.normal_state = (int)Model.Digital.GetNormalState(signal.normal_state);
                }
            }
        }

        /// <summary>
        /// Writes trigger settings for every digital channel of every fault program. The group is
        /// matched by collection_order, which is why SetNumberOfGroups resyncs that value; if no
        /// group matches, group is null and reading op_limit throws.
        /// </summary>
        public void Export(List<Fault_Program> fault_programs, System_Configuration_File.SCF_File scf)
        {
            foreach (Fault_Program fault_program in fault_programs)
            {
                foreach (System_Configuration_File.SCF_ChannelDefinition channel in scf.GetSignalListForProgram(fault_program.index, true))
                {
                    if (channel.is_digital)
                    {
                        DigitalGroup group = DigitalGroups.FirstOrDefault(g => g.collection_order == channel.collection_order_index);

                        fault_program.SetTriggerType(channel.dispatch_list_index, 297, channel.channel_id);

                        fault_program.SetOperationLimiter(channel.dispatch_list_index, group.op_limit);
                        fault_program.SetDigital_WhileAbnormalTimer(channel.dispatch_list_index, group.abnormal_delay);

                        for (ushort mask = 0x8000; mask > 0; mask >>= 1)
                        {
                            System_Configuration_File.SCF_DigitalInputDefinition signal = scf.GetDiscreteDigitalInput(channel.channel_id, mask);
                            DigitalSignal s = DigitalSignals.First(d => d.channel_number == signal.channel_number);

                            // The normal bit comes from the scf input definition, not from the
                            // DigitalSignal, so it reflects whatever Export(scf) last wrote into
                            // the same scf object; running that export first carries edited normal
                            // states through. Only bit 0 of normal_state counts.
                            fault_program.SetDigital_Normal(channel.dispatch_list_index, mask, (signal.normal_state & 0x01) > 0);

                            // Each event type sets exactly one of the three trigger flags and
                            // clears the other two, while None or any other value clears all
                            // three, so no earlier setting for the bit survives.
                            switch (s.eventType)
                            {
                                case Digital.EventType.While_Abnormal:
                                    fault_program.SetDigital_WhileAbnormal(channel.dispatch_list_index, mask, true);
                                    fault_program.SetDigital_ToAbnormal(channel.dispatch_list_index, mask, false);
                                    fault_program.SetDigital_AnyChange(channel.dispatch_list_index, mask, false);
                                    break;
                                case Digital.EventType.To_Abnormal:
                                    fault_program.SetDigital_WhileAbnormal(channel.dispatch_list_index, mask, false);
                                    fault_program.SetDigital_ToAbnormal(channel.dispatch_list_index, mask, true);
                                    fault_program.SetDigital_AnyChange(channel.dispatch_list_index, mask, false);
                                    break;
                                case Digital.EventType.Any_Change:
                                    fault_program.SetDigital_WhileAbnormal(channel.dispatch_list_index, mask, false);
                                    fault_program.SetDigital_ToAbnormal(channel.dispatch_list_index, mask, false);
                                    fault_program.SetDigital_AnyChange(channel.dispatch_list_index, mask, true);
                                    break;
                                default: // None
                                    fault_program.SetDigital_WhileAbnormal(channel.dispatch_list_index, mask, false);
                                    fault_program.SetDigital_ToAbnormal(channel.dispatch_list_index, mask, false);
                                    fault_program.SetDigital_AnyChange(channel.dispatch_list_index, mask, false);
                                    break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Resizes the group list to two groups per DCM; for example, 3 DCMs give 6 groups. Surplus
        /// groups are removed from the end, and missing ones are created from a fresh scf's
        /// digital_groups at the current count, so with 4 groups present entries 4 and 5 are added.
        /// </summary>
        public void SetNumberOfGroups()
        {
            int number_of_groups = 2 * Information.Properties.number_of_DCMs;

            // if we need to hide some groups because the numebr is deacreasing
            if (DigitalGroups.Count > number_of_groups)
            {
                while (DigitalGroups.Count > number_of_groups)
                {
                    DigitalGroups.RemoveAt(DigitalGroups.Count - 1);
                }
            }
            // if we need to un hide groups because the number is increasing; either way the groups
            // take their collection order from the new file
            System_Configuration_File.SCF_File scf = new System_Configuration_File.SCF_File(Information.Properties.number_of_analogs);
            while (DigitalGroups.Count < number_of_groups)
            {
                // digital_groups must hold at least number_of_groups entries, or this index
                // throws.
                System_Configuration_File.SCF_ChannelDefinition d = scf.digital_groups[DigitalGroups.Count];
                DigitalGroup g = new DigitalGroup
                {
                    group_number = d.group_number,
                    collection_order = d.collection_order_index,
                    channel_id = d.channel_id,
                    identifier = d.identifier,
                    graph_label = d.graph_label,
                    abnormal_delay = 0,
                    op_limit = Customer.Preferences.digital_op_limit
                };

                g.ClearUndoRedo();
                g.UndoStack = ViewModelStack.UndoStack;
                g.RedoStack = ViewModelStack.RedoStack;

                DigitalGroups.Add(g);
            }

            // Adding or removing groups can shift the collection order of existing ones, so
            // every group is resynced to the new file.
            foreach (DigitalGroup g in DigitalGroups)
            {
                // GetSignalByChannelID has to find every remaining group's channel_id in the newly
                // built file.
                g.collection_order = scf.GetSignalByChannelID(g.channel_id).collection_order_index;
            }

            // Resizing is not an undoable step, so the history is cleared.
            ViewModelStack.ClearUndoRedo();
        }

        /// <summary>
        /// Resizes the signal list to number_of_digitals, removing from the end or adding from a
        /// fresh scf's digital_inputs at the current count.
        /// </summary>
        public void SetNumberOfSignals()
        {
            int number_of_signals = Information.Properties.number_of_digitals;

            // if we need to hide some signals because the numebr is deacreasing
            if (DigitalSignals.Count > number_of_signals)
            {
                while (DigitalSignals.Count > number_of_signals)
                {
                    DigitalSignals.RemoveAt(DigitalSignals.Count - 1);
                }
                // This return leaves the method before the undo/redo clear at the end, which runs
                // only when the list grows or already has the right size.
                return;
            }
            // else if we need to un hide signals because the number is increasing
            else
            {
                System_Configuration_File.SCF_File scf = new System_Configuration_File.SCF_File(Information.Properties.number_of_analogs);
                while (DigitalSignals.Count < number_of_signals)
                {
                    System_Configuration_File.SCF_DigitalInputDefinition d = scf.digital_inputs[DigitalSignals.Count];

                    // First throws unless a group with the input's channel_id exists, so the
                    // groups must be resized before the signals.
                    DigitalGroup group = DigitalGroups.First(g => g.channel_id == d.channel_id);

                    // Unlike New, names come from the definition, and the normal state is a direct
                    // cast of the definition's integer.
                    DigitalSignal s = new DigitalSignal
                    {
                        digital_group = group,
                        channel_number = d.channel_number,
                        identifier = d.identifier,
                        graph_label = d.graph_label,
                        normalState = (Digital.NormalState)d.normal_state,
                        eventType = Digital.EventType.None
                    };

                    s.ClearUndoRedo();
                    s.UndoStack = ViewModelStack.UndoStack;
                    s.RedoStack = ViewModelStack.RedoStack;
                    DigitalSignals.Add(s);
                }
            }
            ViewModelStack.ClearUndoRedo();
        }

        /// <summary>
        /// Applies a regular-expression replace to one column of every signal or every group. find
        /// is a regex pattern, and the replacement follows Regex.Replace substitution rules. A
        /// trailing "#" (all trailing ones are trimmed) asks for each row's number padded to two
        /// digits: "Bay#" gives "Bay07" on channel 7 and "Bay123" on channel 123.
        /// </summary>
        public void FindAndReplace(int column, string find, string replace)
        {
            // when the replace string ends with # it is appended with the channel number flag
            bool append_number = replace.EndsWith("#");
            if (append_number)
            {
                replace = replace.TrimEnd(new[] { '#' });
            }

            // 0 = description
            // 1 = label
            if (column < 2)
            {
                foreach (DigitalSignal s in DigitalSignals)
                {
                    string replace2 = append_number ? string.Format("{0}{1:00}", replace, s.channel_number) : replace;
                    // A negative column also reaches this switch and changes nothing.
                    switch (column)
                    {
                        case 0: s.identifier = Regex.Replace(s.identifier, find, replace2); break;
                        case 1: s.graph_label = Regex.Replace(s.graph_label, find, replace2); break;
                    }
                }
            }
            // 2 = group labels
            // 3 = group descriptions
            else
            {
                foreach (DigitalGroup g in DigitalGroups)
                {
                    string replace2 = append_number ? string.Format("{0}{1:00}", replace, g.group_number) : replace;
                    // Any column above 3 matches no case, so nothing changes.
                    switch (column)
                    {
                        case 2: g.graph_label = Regex.Replace(g.graph_label, find, replace2); break;
                        case 3: g.identifier = Regex.Replace(g.identifier, find, replace2); break;
                    }
                }
            }
        }
    }
}
