/*
 * Keeps the editable lists of CDC analog calculations and digital events, checks whether they fit
 * the output frame, and turns them into dispatch tables and CCF channel definitions. Both
 * observable collections hook the change and error events of each item they gain, so an edit marks
 * the configuration dirty, re-estimates output_width and recomputes has_errors. Load fills the
 * lists from stored configuration records, Add appends items the user picks, and New empties both.
 * Export walks the lists twice: first it gives each input channel a dispatch action and a block at
 * a growing word address, then it emits output actions, parameter blocks and CCF entries that
 * point into a copy of those input blocks.
 */
using DFR_Configuration_Editor.Model;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Media;
using Trigger_Configuration_File;
using System_Configuration_File;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// View model behind the CDC calculation editor. Collection changes, item edits and width
    /// changes all feed OnErrorsChanged, which is the one place has_errors is derived.
    /// </summary>
    class CDCCalculationViewModel : BindableBase
    {
        /// <summary>
        /// Lowest output_width, in percent, that is not flagged. Both progress_color and
        /// OnErrorsChanged test against it.
        /// </summary>
        private readonly int minOutputWidth = 11;

        /// <summary>
        /// The change handlers are attached before New runs. New's Clear calls raise them, so
        /// constructing the view model already sets the dirty flag.
        /// </summary>
        public CDCCalculationViewModel() {
            CDCCalculations = new ObservableCollection<CDCCalculation>();
            CDCCalculations.CollectionChanged += OnCalculationsChanged;
            SelectedCalculations = new ObservableCollection<CDCCalculation>();
            CDCDigitalEvents = new ObservableCollection<CDCDigitalEvent>();
            CDCDigitalEvents.CollectionChanged += OnEventsChanged;
            SelectedEvents = new ObservableCollection<CDCDigitalEvent>();
            New();
        }

        /// <summary>
        /// The Selected collections are only appended to by the Add overloads, which put either the
        /// new item or the existing duplicate there.
        /// </summary>
        public ObservableCollection<CDCCalculation> CDCCalculations { get; set; }
        public ObservableCollection<CDCDigitalEvent> CDCDigitalEvents { get; set; }
        public ObservableCollection<CDCCalculation> SelectedCalculations { get; set; }
        public ObservableCollection<CDCDigitalEvent> SelectedEvents { get; set; }

        /// <summary>
        /// Each calculation added to the list gets its PropertyChanged and ErrorsChanged hooked,
        /// and each removed one gets them unhooked, so only listed items drive validation. Any
        /// change to the list, including Clear, marks the file dirty and re-derives the width and
        /// the error state.
        /// </summary>
        private void OnCalculationsChanged(object sender, NotifyCollectionChangedEventArgs e) {
            if (e.NewItems != null) {
                foreach (CDCCalculation new_calc in e.NewItems) {
                    new_calc.PropertyChanged += OnCalcPropertyChanged;
                    new_calc.ErrorsChanged += OnErrorsChanged;
                }
            }
            if (e.OldItems != null) {
                foreach (CDCCalculation old_calc in e.OldItems) {
                    old_calc.PropertyChanged -= OnCalcPropertyChanged;
                    old_calc.ErrorsChanged -= OnErrorsChanged;
                }
            }
            Dirty.Flag.Set();
            UpdateOutputWidth();
            // Called with null arguments because OnErrorsChanged ignores them and rescans every
            // item.
            OnErrorsChanged(null, null);
        }

        /// <summary>
        /// Mirrors OnCalculationsChanged for digital events. It also records whether the IRIG-B
        /// group is among the events, because Export depends on it.
        /// </summary>
        private void OnEventsChanged(object sender, NotifyCollectionChangedEventArgs e) {
            if (e.NewItems != null) {
                foreach (CDCDigitalEvent new_event in e.NewItems) {
                    new_event.PropertyChanged += OnEventPropertyChanged;
                    new_event.ErrorsChanged += OnErrorsChanged;
                }
            }
            if (e.OldItems != null) {
                foreach (CDCDigitalEvent old_event in e.OldItems) {
                    old_event.PropertyChanged -= OnEventPropertyChanged;
                    old_event.ErrorsChanged -= OnErrorsChanged;
                }
            }
            // Export throws if the IRIG-B group has no event, so this flag lets other views show
            // that state before export.
            Information.Properties.is_GroupInDDR = IsEventInCDC(Information.Properties.irigb_group);
            Dirty.Flag.Set();
            UpdateOutputWidth();
            OnErrorsChanged(null, null);
        }

        /// <summary>
        /// Any property edit marks the file dirty. A description edit triggers a full re-check,
        /// because renaming one item can create or clear a duplicate on a different item.
        /// </summary>
        private void OnCalcPropertyChanged(object sender, PropertyChangedEventArgs e) {
            Dirty.Flag.Set();
            if (e.PropertyName == "description") {
                for (int i = 0; i < CDCCalculations.Count; ++i) {
                    List<string> errors = new List<string>();
                    for (int j = 0; j < CDCCalculations.Count; ++j) {
                        // string.Equals here is ordinal and case-sensitive. For descriptions A, B,
                        // A, item 1 gets "matches calculation 3", item 3 gets "matches calculation
                        // 1", and item 2 gets an empty list, which ValidateDescription receives as
                        // "no duplicates".
                        if (i != j && string.Equals(CDCCalculations[j].description, CDCCalculations[i].description)) {
                            errors.Add(string.Format("CDC Descriptions must be unique, matches calculation {0}", j + 1));
                        }
                    }
                    CDCCalculations[i].ValidateDescription(errors);
                }
            }
        }

        /// <summary>
        /// Same uniqueness pass as OnCalcPropertyChanged, applied to the event list with 1-based
        /// event numbers in the messages.
        /// </summary>
        private void OnEventPropertyChanged(object sender, PropertyChangedEventArgs e) {
            Dirty.Flag.Set();
            if (e.PropertyName == "description") {
                for (int i = 0; i < CDCDigitalEvents.Count; ++i) {
                    List<string> errors = new List<string>();
                    for (int j = 0; j < CDCDigitalEvents.Count; ++j) {
                        if (i != j && string.Equals(CDCDigitalEvents[j].description, CDCDigitalEvents[i].description)) {
                            errors.Add(string.Format("CDC Descriptions must be unique, matches event {0}", j + 1));
                        }
                    }
                    CDCDigitalEvents[i].ValidateDescription(errors);
                }
            }
        }

        /// <summary>
        /// Estimated number of CCF entries Export will write. The 3 covers the two key parameters
        /// and the TIMEWORD entry. The phasor, positive-sequence, power and three-phase power
        /// kinds, which Export writes as a real and an imaginary entry, are counted a second time.
        /// Events add two per event after the first, and 2 when there are zero or one.
        /// </summary>
        public int number_of_ccf_entries {
            get {
                // Example: two magnitudes, one phasor and three events give 3 + 3 + 2*(3-1) + 1 =
                // 11 entries.
                return CDCCalculations.Count +
                    3 +
                    (CDCDigitalEvents.Count > 1 ? 2 * (CDCDigitalEvents.Count - 1) : 2) +
                    CDCCalculations.Where(x => x.calc == CDC.Calc.phasor).Count() +
                    CDCCalculations.Where(x => x.calc == CDC.Calc.positive_sequence).Count() +
                    CDCCalculations.Where(x => x.calc == CDC.Calc.power).Count() +
                    CDCCalculations.Where(x => x.calc == CDC.Calc.power3).Count() +
                    CDCCalculations.Where(x => x.calc == CDC.Calc.power3EQ).Count();
            }
        }

        private int fOutputWidth = 0;
        /// <summary>
        /// The setter raises notifications only when the value really changes. It also raises
        /// progress_color, which is derived from the width, and recomputes errors, because a width
        /// outside 11–100 counts as an error.
        /// </summary>
        public int output_width {
            get { return fOutputWidth; }
            set {
                if (fOutputWidth != value) {
                    fOutputWidth = value;
                    OnPropertyChanged("output_width");
                    OnPropertyChanged("progress_color");
                    OnErrorsChanged(null, null);
                }
            }
        }

        public void UpdateOutputWidth() {
            // Percentage of a 124-entry frame, truncated by the int cast. Example: 11 entries give
            // (int)(1100/124.0) = 8. That is below minOutputWidth, so the bar is orange-red and
            // has_errors is set. 124 entries give exactly 100.
            output_width = (int)(100.0 * number_of_ccf_entries / 124.0);
        }

        /// <summary>
        /// Colour bands are: below 11 orange-red, 11 to 79 light green, 80 to 100 yellow, and above
        /// 100 orange-red. The orange-red bands are the same ranges OnErrorsChanged flags as
        /// errors.
        /// </summary>
        public Brush progress_color {
            get {
                if (output_width < minOutputWidth) {
                    return Brushes.OrangeRed;
                } else if (output_width < 80) {
                    return Brushes.LightGreen;
                } else if (output_width < 101) {
                    return Brushes.Yellow;
                } else {
                    return Brushes.OrangeRed;
                }
            }
        }

        /// <summary>
        /// Fixed output rate. Export writes the same 60 to the CCF and divides the SCF output rate
        /// by 60 to get ticks per cycle.
        /// </summary>
        public int output_rate { get { return 60; } }

        private Visibility fHelpPanel = Visibility.Collapsed;
        public Visibility help_panel {
            get {
                return fHelpPanel;
            }
            set {
                fHelpPanel = value;
                OnPropertyChanged("help_panel");
            }
        }

        SimpleCommand fHelpCommand = null;
        /// <summary>
        /// The command is created lazily on first access and then reused. Executing it toggles
        /// help_panel between Collapsed and Visible, ignoring its parameter.
        /// </summary>
        public SimpleCommand help_command {
            get {
                if (fHelpCommand == null) {
                    fHelpCommand = new SimpleCommand {
                        ExecuteDelegate = (x) => {
                            help_panel = help_panel == Visibility.Collapsed ? Visibility.Visible : Visibility.Collapsed;
                        }
                    };
                }
                return fHelpCommand;
            }
        }

        /// <summary>
        /// The setter raises no notification. OnErrorsChanged raises "has_errors" itself after
        /// recomputing it.
        /// </summary>
        public bool has_errors { get; set; }

        /// <summary>
        /// Rebuilds has_errors from scratch each time rather than tracking individual changes.
        /// Sender and arguments are unused, which is why other handlers call it with nulls.
        /// </summary>
        private void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e) {
            has_errors = false;
            foreach (CDCCalculation cdc_calc in CDCCalculations) {
                if (cdc_calc.HasErrors) has_errors = true;
            }
            foreach (CDCDigitalEvent cdc_event in CDCDigitalEvents) {
                if (cdc_event.HasErrors) has_errors = true;
            }
            // An empty or over-full frame is an error even when every item validates. Example: New
            // leaves the width at 0, which stays flagged until entries are added.
            if (output_width > 100) has_errors = true;
            if (output_width < minOutputWidth) has_errors = true;
            OnPropertyChanged("has_errors");
        }

        /// <summary>
        /// Clearing raises the collection handlers, which set the dirty flag and compute a width of
        /// 4 from the five fixed entries. The explicit assignment then forces the width back to 0.
        /// </summary>
        public void New() {
            CDCCalculations.Clear();
            CDCDigitalEvents.Clear();
            output_width = 0;
        }

        /// <summary>
        /// Replaces the calculation list from stored records, matching each record to an analog
        /// signal by channel number. A null list leaves the collection empty. The Selected
        /// collections are left untouched.
        /// </summary>
        public void Load(List<DFRconfig_CDC_Analog_Calc> calc_list, ObservableCollection<AnalogSignal> signals) {
            CDCCalculations.Clear();
            if (calc_list == null) {
                return;
            }
            // Sorts the caller's list in place by calculation_id, so the collection order and the
            // numbers in the duplicate messages follow id order.
            calc_list.Sort((x, y) => x.calculation_id.CompareTo(y.calculation_id));
            // A calculation whose channel matches no analog signal is left out.
            foreach (DFRconfig_CDC_Analog_Calc calc in calc_list.Where(x => signals.Any(s => s.channel_number == x.channel_number))) {
                CDCCalculation cdc_calc = new CDCCalculation {
                    signal = signals.FirstOrDefault(x => x.channel_number == calc.channel_number),
                    calculation_id = calc.calculation_id,
                    description = calc.description.Trim(),
                    calculation = calc.calculation.Trim()
                };
                CDCCalculations.Add(cdc_calc);
            }
            // The duplicate check is run once here because the items were added before any
            // description change could trigger OnCalcPropertyChanged.
            for (int i = 0; i < CDCCalculations.Count; ++i) {
                List<string> errors = new List<string>();
                for (int j = 0; j < CDCCalculations.Count; ++j) {
                    if (i != j && string.Equals(CDCCalculations[j].description, CDCCalculations[i].description)) {
                        errors.Add(string.Format("CDC Descriptions must be unique, matches calculation {0}", j + 1));
                    }
                }
                CDCCalculations[i].ValidateDescription(errors);
            }
        }

        /// <summary>
        /// Replaces the event list from stored records, looking up each record's digital group by
        /// group number. Unlike the analog Load, records are not filtered by whether a group
        /// matches.
        /// </summary>
        public void Load(List<DFRconfig_CDC_Digital_Event> event_list, ObservableCollection<DigitalGroup> groups) {
            CDCDigitalEvents.Clear();
            if (event_list == null) {
                return;
            }
            // Sorts the caller's list in place by digital group number, so events appear in group
            // order.
            event_list.Sort((x, y) => x.digital_group.CompareTo(y.digital_group));
            foreach (DFRconfig_CDC_Digital_Event digital_event in event_list) {
                CDCDigitalEvent cdc_event = new CDCDigitalEvent {
                    digital_group = groups.FirstOrDefault(x => x.group_number == digital_event.digital_group),
                    event_id = digital_event.event_id,
                    description = digital_event.description.Trim()
                };
                CDCDigitalEvents.Add(cdc_event);
            }
            for (int i = 0; i < CDCDigitalEvents.Count; ++i) {
                List<string> errors = new List<string>();
                for (int j = 0; j < CDCDigitalEvents.Count; ++j) {
                    if (i != j && string.Equals(CDCDigitalEvents[j].description, CDCDigitalEvents[i].description)) {
                        errors.Add(string.Format("CDC Descriptions must be unique, matches event {0}", j + 1));
                    }
                }
                CDCDigitalEvents[i].ValidateDescription(errors);
            }
        }

        /// <summary>
        /// The id is the calculation kind's enum value plus the signal's collection order, so
        /// asking twice for the same kind on the same signal yields the same id. In that case the
        /// existing item is selected instead of adding a duplicate.
        /// </summary>
        public void Add(AnalogSignal sig, CDC.Calc cdc_calc) {
            CDCCalculation calc = new CDCCalculation {
                signal = sig,
                calculation_id = (int)cdc_calc + sig.collection_order,
                description = sig.identifier,
                calc = cdc_calc
            };
            foreach (CDCCalculation existing_calc in CDCCalculations) {
                if (existing_calc.calculation_id == calc.calculation_id) {
                    SelectedCalculations.Add(existing_calc);
                    return;
                }
            }
            CDCCalculations.Add(calc);
            SelectedCalculations.Add(calc);
        }

        /// <summary>
        /// The event id is the group's collection order, so adding the same group again only
        /// re-selects the existing event.
        /// </summary>
        public void Add(DigitalGroup group) {
            CDCDigitalEvent cdc_event = new CDCDigitalEvent {
                digital_group = group,
                event_id = group.collection_order,
                description = group.identifier
            };
            foreach (CDCDigitalEvent existing_event in CDCDigitalEvents) {
                if (existing_event.event_id == cdc_event.event_id) {
                    SelectedEvents.Add(existing_event);
                    return;
                }
            }
            CDCDigitalEvents.Add(cdc_event);
            SelectedEvents.Add(cdc_event);
        }

        /// <summary>
        /// Linear scan for any calculation on the given channel, whatever its kind.
        /// </summary>
        public bool IsCalcInCDC(int channel_number) {
            foreach (CDCCalculation calc in CDCCalculations) {
                if (calc.channel_number == channel_number) {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Linear scan for any event on the given digital group number. OnEventsChanged uses it to
        /// track the IRIG-B group.
        /// </summary>
        public bool IsEventInCDC(int group_number) {
            foreach (CDCDigitalEvent cdc_event in CDCDigitalEvents) {
                if (cdc_event.group_number == group_number) {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Rebuilds the input dispatch list, fills the output dispatch and data lists, and writes
        /// the CCF definitions. Word addresses start at 1024 for input blocks. A copy region starts
        /// eventsSize words later, and parameter blocks follow that copy. An unhandled calculation
        /// kind, a missing IRIG-B event, or overruns of the address limits raise exceptions.
        /// </summary>
        public void Export(CDC_Program cdc, SCF_File scf, CCF_File ccf, byte software_divisor) {
            List<CDCCalculation> calcs = CDCCalculations.ToList();
            List<CDCDigitalEvent> events = CDCDigitalEvents.ToList();
            // Only dispatch_in is cleared here. dispatch_out and dispatch_data are only appended
            // to.
            cdc.dispatch_in.Clear();
            cdc_action_t nop = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_todo_5s, data_ptr = 0 };
            // Every input slot first gets the no-op action. This makes the list channel_count + 2
            // long and lets the slots be indexed by collection order. The first slot is removed
            // before writing.
            while (cdc.dispatch_in.Count() < scf.collection_info.channel_count)
                cdc.dispatch_in.Add(nop);
            cdc.dispatch_in.Add(nop);
            cdc.dispatch_in.Add(new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_no_data_out, data_ptr = 0 });
            // Next free word address for input blocks. Sizes come from Marshal.SizeOf divided by
            // 2, so every block size and address is counted in 16-bit words.
            ushort data_ptr = 1024;
            ushort phasor_size = (ushort)(Marshal.SizeOf(typeof(cdc_phasor_t)) / 2);
            foreach (CDCCalculation calc in calcs) {
                switch (calc.calc) {
                    // Each case sets the dispatch action of every input channel the calculation
                    // reads and gives it a phasor-sized block. The shared increment after the
                    // switch covers the last channel of each case.
                    case CDC.Calc.direct_current:
                        cdc.dispatch_in[calc.signal.collection_order] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sSum, data_ptr = data_ptr };
                        break;

                    case CDC.Calc.magnitude:
                    case CDC.Calc.phasor:
                    case CDC.Calc.frequency:
                        cdc.dispatch_in[calc.signal.collection_order] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                        break;

                    // Single-phase power reads the current on the calculation's own signal and the
                    // phase-to-neutral voltage with the same IV pair and phase. That voltage gets
                    // the next block.
                    case CDC.Calc.power:
                        cdc.dispatch_in[calc.signal.collection_order] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                        data_ptr += phasor_size;
                        SCF_ChannelDefinition signal = scf.GetSignalByIVPairAndPhase(SCF_ChannelDefinition.PowerFlagBits.VoltsPN, calc.signal.iv_pair, calc.phase);
                        cdc.dispatch_in[signal.collection_order_index] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                        break;

                    // Three-phase kinds take phase A from the calculation's own signal and look up
                    // phases B and C in the same signal group. The group type passed is 0 when
                    // signalType is 0, otherwise 4.
                    case CDC.Calc.magnitude3:
                    case CDC.Calc.positive_sequence:
                    case CDC.Calc.frequency3: {
                            cdc.dispatch_in[calc.signal.collection_order] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                            data_ptr += phasor_size;
                            int signal_group_type = (int)calc.signal.signalType == 0 ? 0 : 4;
                            signal = scf.GetSignalByGroupAndPhase(signal_group_type, calc.signal_group, 'B');
                            cdc.dispatch_in[signal.collection_order_index] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                            data_ptr += phasor_size;
                            signal = scf.GetSignalByGroupAndPhase(signal_group_type, calc.signal_group, 'C');
                            cdc.dispatch_in[signal.collection_order_index] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                        }
                        break;

                    // Three-phase power fills six consecutive blocks: current A, voltage A,
                    // current B, voltage B, current C and voltage C. Each voltage is found from
                    // the IV pair of the current before it, except phase A, which uses the
                    // calculation signal's IV pair.
                    case CDC.Calc.power3: {
                            cdc.dispatch_in[calc.signal.collection_order] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                            data_ptr += phasor_size;
                            SCF_ChannelDefinition voltage = scf.GetSignalByIVPairAndPhase(SCF_ChannelDefinition.PowerFlagBits.VoltsPN, calc.signal.iv_pair, 'A');
                            cdc.dispatch_in[voltage.collection_order_index] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                            data_ptr += phasor_size;
                            SCF_ChannelDefinition current = scf.GetSignalByGroupAndPhase(SCF_ChannelDefinition.PowerFlagBits.AmpsAC, calc.signal_group, 'B');
                            cdc.dispatch_in[current.collection_order_index] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                            data_ptr += phasor_size;
                            voltage = scf.GetSignalByIVPairAndPhase(SCF_ChannelDefinition.PowerFlagBits.VoltsPN, current.iv_pair, 'B');
                            cdc.dispatch_in[voltage.collection_order_index] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                            data_ptr += phasor_size;
                            current = scf.GetSignalByGroupAndPhase(SCF_ChannelDefinition.PowerFlagBits.AmpsAC, calc.signal_group, 'C');
                            cdc.dispatch_in[current.collection_order_index] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                            data_ptr += phasor_size;
                            voltage = scf.GetSignalByIVPairAndPhase(SCF_ChannelDefinition.PowerFlagBits.VoltsPN, current.iv_pair, 'C');
                            cdc.dispatch_in[voltage.collection_order_index] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_sPositive_60, data_ptr = data_ptr };
                        }
                        break;

                    default:
                        throw new Exception("CDCCalculationViewModel.Export() found an unhandled CDC calculation.");
                }
                // Advances past the block of the last channel set in the case above. Example:
                // magnitude uses one block, single-phase power two, a three-phase magnitude three,
                // and three-phase power six.
                data_ptr += phasor_size;
            }
            // Digital event blocks start right after the last analog block.
            cdc.cdc_dseg.DIGITAL_ADDRESS = (Int16)data_ptr;

            ushort digital_size = (ushort)(Marshal.SizeOf(typeof(cdc_digital_t)) / 2);
            // Each event's group slot gets the event action and one digital block. The IRIG-B
            // check below relies on this action value.
            foreach (CDCDigitalEvent cdc_event in events) {
                cdc.dispatch_in[cdc_event.digital_group.collection_order] = new cdc_action_t { action = (ushort)cdc_completion_t.FREQ_no_error_code_out, data_ptr = data_ptr };
                data_ptr += digital_size;
            }
            // The IRIG-B input must already carry the event action from the loop above. Otherwise
            // its group has no event and export stops. Its action is then changed to the IRIG-B
            // code-out action.
            SCF_ChannelDefinition irigb = scf.GetSignalByChannelID(scf.GetDiscreteDigitalInput(Information.Properties.irigb_channel).channel_id);
            cdc_action_t irigb_action = cdc.dispatch_in[irigb.collection_order_index];
            if (irigb_action.action != (ushort)cdc_completion_t.FREQ_no_error_code_out) {
                throw new Exception("CDCCalculationViewModel.Export() IRIG-B group not found in Events list");
            }
            irigb_action.action = (ushort)cdc_completion_t.FREQ_no_digital_code_out;
            cdc.dispatch_in[irigb.collection_order_index] = irigb_action;

            // At this point data_ptr is the end of every analog and digital input block.
            // eventsSize is therefore the total input size in words, not just the event part, and
            // it is the offset used to reach the copy region.
            cdc.cdc_dseg.SEQUESTER_ADDRESS = (Int16)data_ptr;
            ushort eventsSize = (ushort)(data_ptr - 1024);
            cdc.cdc_dseg.NO_TO_XFER = (Int16)(eventsSize - 1);
            // Both counts are stored minus one. With no events NO_TO_CLEAR becomes -1.
            cdc.cdc_dseg.NO_TO_CLEAR = (Int16)(events.Count() - 1);

            // Copies the timestamp, IRIG-B inversion and rates from the SCF into the CCF header
            // before Clear empties the CCF entries. Indices 0 and 1 are taken by the two key
            // parameters, so calculations start at index 2.
            ccf.configuration_info.timestamp = scf.configuration_info.timestamp;
            ccf.configuration_info.irigb_mask = 0;
            ccf.configuration_info.irigb_inverted = scf.configuration_info.irigb_inverted;
            ccf.collection_info.input_rate = scf.collection_info.output_rate;
            ccf.collection_info.output_rate = 60;
            ccf.collection_info.line_frequency = (ushort)Memory.Properties.line_frequency;
            ccf.Clear();
            ccf.AddKeyParameter(0, 255, 16, "key word", "");
            ccf.AddKeyParameter(1, 127, 16, "kcounter", "");
            // Parameter and result blocks are taken from just past the copy region: 1024 +
            // 2*eventsSize words.
            ushort data_ptr1 = (ushort)(data_ptr + eventsSize);

            // Divides the ticks in one 60 Hz output cycle among all calculations and events.
            // Example: an output rate of 1920 gives 32 ticks. With 5 items each share is 6, and
            // the residue is 6 + 32 - 30 = 8, so the last split timestamp also absorbs the
            // remainder. Zero items makes the division throw.
            int tickspercycle = (int)((double)scf.collection_info.output_rate / 60.0);
            int channel_count = CDCCalculations.Count() + CDCDigitalEvents.Count();
            ushort tickcounts = (ushort)(tickspercycle / channel_count);
            ushort residueCounts = (ushort)(tickcounts + tickspercycle - channel_count * tickcounts);
            int ccf_idx = 2;
            // Output order is by descending calculation kind, then descending channel number. CCF
            // indices are handed out in this order. Each calculation is preceded by a
            // split-timestamp action carrying one tick share.
            foreach (CDCCalculation calc in calcs.OrderByDescending(x => x.calc).ThenByDescending(x => x.signal.channel_number)) {
                cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sSplitTimeStamp, data_ptr = tickcounts });
                // Every dispatch_out entry added here gets exactly one matching dispatch_data
                // entry, null when the action needs no parameter block, so the two lists stay
                // index-aligned.
                cdc.dispatch_data.Add(null);
                SCF_ChannelDefinition signal = scf.GetSignalByCollectionOrderIndex(calc.signal.collection_order);
                SCF_ChannelDefinition destination = new SCF_ChannelDefinition(signal);
                // Output routines read from the copy of the input data that sits eventsSize words
                // past the original block. This is measured from the data pointer of the
                // calculation's own input dispatch entry.
                data_ptr = (ushort)(cdc.dispatch_in[calc.signal.collection_order].data_ptr + eventsSize);
                switch (calc.calc) {
                    case CDC.Calc.direct_current:
                        destination.flags = SCF_ChannelDefinition.FlagBits.Magnitude;
                        destination.graph_label = "d" + signal.graph_label;
                        destination.identifier = "D-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sSum, data_ptr = data_ptr });
                        cdc.dispatch_data.Add(null);
                        break;

                    case CDC.Calc.magnitude:
                        destination.flags = SCF_ChannelDefinition.FlagBits.Magnitude;
                        destination.graph_label = "~" + signal.graph_label;
                        destination.identifier = "^-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sPositive_Magnitude, data_ptr = data_ptr });
                        cdc.dispatch_data.Add(null);
                        break;

                    // Phasor and positive-sequence kinds write two CCF entries: the real part
                    // under calculation_id and the imaginary part under calculation_id with
                    // PMU.Imaginary set. Both entries share the destination copy, with labels
                    // changed between the two calls.
                    case CDC.Calc.phasor:
                        destination.calc_and_ivpair += 64;
                        destination.graph_label = "r" + signal.graph_label;
                        destination.identifier = "R-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        destination.graph_label = "i" + signal.graph_label;
                        destination.identifier = "I-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)(calc.calculation_id | PMU.Imaginary), destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sPositive_Phasor, data_ptr = data_ptr });
                        cdc.dispatch_data.Add(null);
                        break;

                    case CDC.Calc.frequency:
                        destination.calc_and_ivpair += 0x80;
                        destination.graph_units = "mHz";
                        destination.graph_label = "w" + signal.graph_label;
                        destination.identifier = "W-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sPositive_Frequency, data_ptr = data_ptr });
                        // Frequency gets a parameter block that reads the copied input and writes
                        // to the next Xfreq-sized result block. The dead band and holdoff values
                        // are passed through as shown.
                        cdc_freq_t freqData = new cdc_freq_t {
                            aData = data_ptr,
                            atXfreq = data_ptr1,
                            dead_band = 1311,
                            holdoff = cdc.cdc_dseg.FREQ_HOLD_OFF
                        };
                        data_ptr1 += (ushort)(Marshal.SizeOf(typeof(cdc_Xfreq_t)) / 2);
                        cdc.dispatch_data.Add(freqData);
                        break;

                    case CDC.Calc.power:
                        destination.calc_and_ivpair += 0xC0;
                        destination.graph_units = "MWatts";
                        destination.graph_label = "p" + signal.graph_label;
                        destination.identifier = "P-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        destination.graph_units = "MVars";
                        destination.graph_label = "q" + signal.graph_label;
                        destination.identifier = "Q-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)(calc.calculation_id | PMU.Imaginary), destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = cdc_action_t.PMU_PROCESS_PQ, data_ptr = data_ptr });
                        SCF_ChannelDefinition channelDefinition1 = scf.GetSignalByIVPairAndPhase(SCF_ChannelDefinition.PowerFlagBits.VoltsPN, calc.iv_pair, calc.phase);
                        // The angle is proportional to how many channel positions separate the
                        // voltage channel from the IRIG-B channel, scaled by line frequency over
                        // output rate and the software divisor. Example: if they are the same
                        // channel the angle is 0, cosine rounds to 32768 and is clamped to 32767,
                        // and sine is 0.
                        double angle = (double)(irigb.channel_number - channelDefinition1.channel_number) * 2.0 * Math.PI * (double)scf.collection_info.line_frequency / (double)scf.collection_info.output_rate / (double)software_divisor;
                        ushort cosine = (ushort)(32768.0 * Math.Cos(angle) + 0.5);
                        ushort sine = (ushort)(32768.0 * Math.Sin(angle) + 0.5);
                        // 32768 is replaced by 32767, the largest positive signed 16-bit value,
                        // and the other term is zeroed.
                        if ((int)cosine == 32768) {
                            cosine = 32767;
                            sine = 0;
                        }
                        if ((int)sine == 32768) {
                            sine = 32767;
                            cosine = 0;
                        }
                        // The current pointer is this calculation's copied input. The voltage
                        // pointer is the voltage channel's input pointer moved into the copy
                        // region by eventsSize.
                        cdc_power_t powerData = new cdc_power_t {
                            dsp_atI = data_ptr,
                            dsp_atV = (ushort)((int)cdc.dispatch_in[channelDefinition1.collection_order_index].data_ptr + (int)eventsSize),
                            cosine = cosine,
                            sine = sine,
                            dsp_atXpower = data_ptr1
                        };
                        data_ptr1 += (ushort)(Marshal.SizeOf(typeof(cdc_Xpower_t)) / 2);
                        cdc.dispatch_data.Add(powerData);
                        break;

                    // Three-phase magnitude and positive sequence hand the routine the copied raw
                    // phase-A data and a phasor-sized result block for the combined phasor.
                    case CDC.Calc.magnitude3:
                        destination.flags = SCF_ChannelDefinition.FlagBits.Magnitude;
                        destination.graph_label = "~" + signal.graph_label;
                        destination.identifier = "^-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = cdc_action_t.PMU_PROCESS_M3, data_ptr = data_ptr });
                        cdc_sPositive_t sPositiveData = new cdc_sPositive_t { dsp_aRawData = data_ptr, PPhasor = data_ptr1 };
                        data_ptr1 += phasor_size;
                        cdc.dispatch_data.Add(sPositiveData);
                        break;

                    case CDC.Calc.positive_sequence:
                        destination.calc_and_ivpair += 64;
                        destination.graph_label = "r" + signal.graph_label;
                        destination.identifier = "R-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        destination.graph_label = "i" + signal.graph_label;
                        destination.identifier = "I-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)(calc.calculation_id | PMU.Imaginary), destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = cdc_action_t.PMU_PROCESS_P3, data_ptr = data_ptr });
                        cdc_sPositive_t sPositiveData2 = new cdc_sPositive_t { dsp_aRawData = data_ptr, PPhasor = data_ptr1 };
                        data_ptr1 += phasor_size;
                        cdc.dispatch_data.Add(sPositiveData2);
                        break;

                    case CDC.Calc.frequency3:
                        destination.calc_and_ivpair += 0x80;
                        destination.graph_units = "mHz";
                        destination.graph_label = "w" + signal.graph_label;
                        destination.identifier = "W-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = cdc_action_t.PMU_PROCESS_Freq3, data_ptr = data_ptr });
                        // Three-phase frequency needs two result blocks in sequence: a phasor
                        // block that feeds the frequency stage, then an Xfreq block for its
                        // result.
                        cdc_freq3_t frequency3Data = new cdc_freq3_t { dsp_aRawData = data_ptr };
                        frequency3Data.freq.aData = data_ptr1;
                        data_ptr1 += phasor_size;
                        frequency3Data.freq.atXfreq = data_ptr1;
                        data_ptr1 += (ushort)(Marshal.SizeOf(typeof(cdc_Xfreq_t)) / 2);
                        frequency3Data.freq.dead_band = 1311;
                        frequency3Data.freq.holdoff = cdc.cdc_dseg.FREQ_HOLD_OFF;
                        cdc.dispatch_data.Add(frequency3Data);
                        break;

                    case CDC.Calc.power3:
                        destination.calc_and_ivpair += 0xC0;
                        destination.graph_units = "MWatts";
                        destination.graph_label = "p" + signal.graph_label;
                        destination.identifier = "P-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, destination);
                        destination.graph_units = "MVars";
                        destination.graph_label = "q" + signal.graph_label;
                        destination.identifier = "Q-" + calc.description;
                        ccf.AddCalculation(ccf_idx++, (ushort)(calc.calculation_id | PMU.Imaginary), destination);
                        cdc.dispatch_out.Add(new cdc_action_t { action = cdc_action_t.PMU_PROCESS_P33, data_ptr = data_ptr });
                        SCF_ChannelDefinition channelDefinition2 = scf.GetSignalByIVPairAndPhase(SCF_ChannelDefinition.PowerFlagBits.VoltsPN, calc.iv_pair, 'A');
                        double angle3 = (double)(irigb.channel_number - channelDefinition2.channel_number) * 2.0 * Math.PI * (double)scf.collection_info.line_frequency / (double)scf.collection_info.output_rate / (double)software_divisor;
                        ushort cosine3 = (ushort)(32768.0 * Math.Cos(angle3) + 0.5);
                        ushort sine3 = (ushort)(32768.0 * Math.Sin(angle3) + 0.5);
                        if ((int)cosine3 == 32768) {
                            cosine3 = 32767;
                            sine3 = 0;
                        }
                        if ((int)sine3 == 32768) {
                            sine3 = 32767;
                            cosine3 = 0;
                        }
                        // Three-phase power chains two stages. The three-phase voltage stage reads
                        // the copied phase-A voltage and writes a voltage phasor. The current
                        // stage writes a current phasor. The power stage multiplies the two, so
                        // dsp_atV must reuse the voltage stage's PPhasor.
                        cdc_power33_t PI33Data = new cdc_power33_t();
                        PI33Data.dsp_aVolts3.dsp_aRawData = (ushort)((int)cdc.dispatch_in[channelDefinition2.collection_order_index].data_ptr + (int)eventsSize);
                        PI33Data.dsp_aVolts3.PPhasor = data_ptr1;
                        data_ptr1 += phasor_size;
                        PI33Data.power3.dsp_aRawData = data_ptr;
                        PI33Data.power3.power.dsp_atI = data_ptr1;
                        data_ptr1 += phasor_size;
                        PI33Data.power3.power.dsp_atV = PI33Data.dsp_aVolts3.PPhasor;
                        PI33Data.power3.power.cosine = cosine3;
                        PI33Data.power3.power.sine = sine3;
                        PI33Data.power3.power.dsp_atXpower = data_ptr1;
                        data_ptr1 += (ushort)(Marshal.SizeOf(typeof(cdc_Xpower_t)) / 2);
                        cdc.dispatch_data.Add(PI33Data);
                        break;

                    default:
                        throw new Exception("CDCCalculationViewModel.Export() found an undefined CDC calculation.");
                }
            }

            // Restarts at the copy of the first event block. The pointer advances for every event,
            // including skipped ones, so it stays aligned with the input layout.
            data_ptr = (ushort)(cdc.cdc_dseg.DIGITAL_ADDRESS + eventsSize);
            foreach (CDCDigitalEvent evt in events) {
                // When there are several events the IRIG-B group's event gets no output. It is
                // carried by the TIMEWORD entry instead. A single event is always output, even if
                // it is the IRIG-B group.
                if (events.Count <= 1 || evt.group_number != Information.Properties.irigb_group) {
                    SCF_ChannelDefinition signal = scf.GetSignalByCollectionOrderIndex(evt.digital_group.collection_order);
                    SCF_ChannelDefinition destination = new SCF_ChannelDefinition(signal);
                    destination.graph_label = "e" + signal.graph_label;
                    destination.identifier = "E-" + evt.description;
                    // Each event writes two CCF entries, under event_id and under event_id with
                    // PMU.Imaginary, and registers its discrete digital inputs under event_id.
                    ccf.AddCalculation(ccf_idx++, (ushort)evt.event_id, destination);
                    destination.graph_label = "t" + signal.graph_label;
                    destination.identifier = "T-" + evt.description;
                    ccf.AddCalculation(ccf_idx++, (ushort)(evt.event_id | PMU.Imaginary), destination);
                    ccf.AddDiscreteDigitals((ushort)evt.event_id, scf.GetDiscreteDigitalInputs(signal.channel_id));
                    cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sSplitTimeStamp, data_ptr = tickcounts });
                    cdc.dispatch_data.Add(null);
                    cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.DIGITAL_FILTER, data_ptr = data_ptr });
                    cdc.dispatch_data.Add(null);
                }
                data_ptr += digital_size;
            }
            // TIMEWORD takes the next free index, and irigb_offset is set to twice that index. The
            // channel count adds 2 to the calculation and event count.
            ccf.AddKeyParameter(ccf_idx, 126, 16, "TIMEWORD", "Condensed IRIG Signal");
            ccf.configuration_info.irigb_offset = (ushort)(2 * ccf_idx);
            ccf.collection_info.channel_count = (ushort)(channel_count + 2);
            // The final split timestamp uses residueCounts so the remainder of the tick division
            // is spent. The return action jumps back to the main dispatch start.
            cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.sSplitTimeStamp, data_ptr = residueCounts });
            cdc.dispatch_data.Add(null);
            cdc.dispatch_out.Add(new cdc_action_t { action = (ushort)cdc_subroutine_t.return_to_main, data_ptr = cdc.tcf_prog.program.gseg.disp_start });
            cdc.dispatch_data.Add(null);
            // Drops the leading slot so the remaining entries each move down one position before
            // the list is written.
            cdc.dispatch_in.RemoveAt(0);
            cdc.WriteDispatchListsToXSEG();
            // Both limit checks run after WriteDispatchListsToXSEG. When one throws, cdc has
            // already been rewritten. The YSEG check uses the pointer left after the last event
            // block in the copy region.
            if (data_ptr > 1536) throw new Exception("CDCCalculationViewModel.Export() YSEG overrun");
            ushort action_size = (ushort)(Marshal.SizeOf(typeof(cdc_action_t)) / 2);
            // The XSEG limit is tested with one action per calculation and event, starting at
            // disp_start.
            if ((int)cdc.tcf_prog.program.gseg.disp_start + (int)action_size * channel_count > 2048) throw new Exception("CDCCalculationViewModel.Export() XSEG overrun");
        }
    }
}
