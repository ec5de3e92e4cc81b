/*
 * Maintains the PMU output list: analog calculations tied to signals, and digital events tied to
 * groups. Each sits in an observable collection whose change handler attaches per-item listeners,
 * marks the document dirty, recomputes the output width and re-aggregates errors. Descriptions are
 * checked for duplicates within each list after loads, after adds and after description edits, and
 * a width above 100 also counts as an error. Load rebuilds a list from a parsed configuration, and
 * Add appends an entry or selects an existing one with the same id. Export writes key parameters
 * and then phasor, direct, event and frequency entries into the calculation configuration file,
 * while setting options on the PMU program.
 */
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.View;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using static DFR_Configuration_Editor.Model.PMU;

namespace DFR_Configuration_Editor.ViewModel
{
    class PMUCalculationViewModel : BindableBase
    {
        public ObservableCollection<PMUCalculation> PMUCalculations { get; set; }
        public ObservableCollection<PMUDigitalEvent> PMUDigitalEvents { get; set; }
        /// <summary>
        /// Add appends here, both for a new entry and for one already present. No change handler is
        /// attached to these two selection collections.
        /// </summary>
        public ObservableCollection<PMUCalculation> SelectedCalculations { get; set; }
        public ObservableCollection<PMUDigitalEvent> SelectedEvents { get; set; }
        /// <summary>
        /// Attaches property and error handlers to added calculations and detaches them from
        /// removed ones. It then marks dirty, recomputes the width and recomputes has_errors.
        /// Passing nulls is fine because OnErrorsChanged ignores its arguments.
        /// </summary>
        private void OnCalculationsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (e.NewItems != null)
                foreach (PMUCalculation calc in e.NewItems)
                {
                    calc.PropertyChanged += OnCalcPropertyChanged;
                    calc.ErrorsChanged += OnErrorsChanged;
                }
            if (e.OldItems != null)
                foreach (PMUCalculation calc in e.OldItems)
                {
                    calc.PropertyChanged -= OnCalcPropertyChanged;
                    calc.ErrorsChanged -= OnErrorsChanged;
                }
            Dirty.Flag.Set();
            UpdateOutputWidth();
            OnErrorsChanged(null, null);
        }
        private void OnEventsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (e.NewItems != null)
                foreach (PMUDigitalEvent evt in e.NewItems)
                {
                    evt.PropertyChanged += OnEventPropertyChanged;
                    evt.ErrorsChanged += OnErrorsChanged;
                }
            if (e.OldItems != null)
                foreach (PMUDigitalEvent evt in e.OldItems)
                {
                    evt.PropertyChanged -= OnEventPropertyChanged;
                    evt.ErrorsChanged -= OnErrorsChanged;
                }
            // Keeps Information's is_GroupInDDR true only while the IRIG-B group number appears
            // among the events. It is recomputed on every change to the event list.
            Information.Properties.is_GroupInDDR = IsEventInPMU(Information.Properties.irigb_group);
            Dirty.Flag.Set();
            UpdateOutputWidth();
            OnErrorsChanged(null, null);
        }
        /// <summary>
        /// Any calculation property change marks dirty. A description change re-checks every
        /// calculation against every other, because renaming one can create or remove a duplicate
        /// on another. String.Equals here is ordinal and case-sensitive. Example: descriptions A,
        /// B, A give item 1 the message naming calculation 3, item 3 the message naming calculation
        /// 1, and item 2 an empty list.
        /// </summary>
        private void OnCalcPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Dirty.Flag.Set();
            if (e.PropertyName == "description")
            {
                for (int host = 0; host < PMUCalculations.Count; host++)
                {
                    List<string> dupErrors = new List<string>();
                    for (int dup = 0; dup < PMUCalculations.Count; dup++)
                    {
                        if (host != dup && String.Equals(PMUCalculations[dup].description, PMUCalculations[host].description))
                        {
                            dupErrors.Add(String.Format("PMU Descriptions must be unique, matches calculation {0}", dup + 1));
                        }
                    }
                    PMUCalculations[host].ValidateDescription(dupErrors);
                }
            }
        }
        /// <summary>
        /// Runs the same duplicate check over the digital events, with each message naming the
        /// other event's 1-based position.
        /// </summary>
        private void OnEventPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Dirty.Flag.Set();
            if (e.PropertyName == "description")
            {
                for (int host = 0; host < PMUDigitalEvents.Count; host++)
                {
                    List<string> dupErrors = new List<string>();
                    for (int dup = 0; dup < PMUDigitalEvents.Count; dup++)
                    {
                        if (host != dup && String.Equals(PMUDigitalEvents[dup].description, PMUDigitalEvents[host].description))
                        {
                            dupErrors.Add(String.Format("PMU Descriptions must be unique, matches event {0}", dup + 1));
                        }
                    }
                    PMUDigitalEvents[host].ValidateDescription(dupErrors);
                }
            }
        }
        /// <summary>
        /// Percentage of PMU output capacity in use. It stays 0 until either list changes.
        /// </summary>
        private int fOutputWidth = 0;
        public int output_width
        {
            get { return fOutputWidth; }
            set
            {
                // Returning early on an unchanged value avoids redundant notifications. A real
                // change also refreshes progress_color, which derives from the width, and
                // has_errors, which counts a width above 100.
                if (fOutputWidth == value) return;
                fOutputWidth = value;
                OnPropertyChanged("output_width");
                OnPropertyChanged("progress_color");
                OnErrorsChanged(null, null);
            }
        }
        public void UpdateOutputWidth()
        {
            // Counts each calculation and event as 200/124 percent, rounded up. For example, 48
            // entries give 78, 49 give 80, 62 give exactly 100, and 63 give 102.
            output_width = (int)Math.Ceiling(200 * (PMUCalculations.Count + PMUDigitalEvents.Count) / 124.0);
        }
        public Brush progress_color
        {
            get
            {
                // Below 80 shows green, 80 to 100 shows yellow, and above 100, where has_errors is
                // also set, shows orange-red.
                if (output_width < 80)
                    return Brushes.LightGreen;
                else if (output_width < 101)
                    return Brushes.Yellow;
                else
                    return Brushes.OrangeRed;
            }
        }
        public int output_rate
        {
            // A fast_phasor_rate below 3 multiplies the line frequency directly, and any higher
            // rate counts as 4. With rate 5 at 60 Hz the result is 240; with rate 2 at 50 Hz it is
            // 100.
            get { return ((PMUProcessor.Properties.fast_phasor_rate < 3) ? PMUProcessor.Properties.fast_phasor_rate : 4) * Memory.Properties.line_frequency; }
        }

        #region Validation Methods
        private Visibility fHelpPanel = Visibility.Collapsed;
        public Visibility help_panel
        {
            get { return fHelpPanel; }
            set { fHelpPanel = value; OnPropertyChanged("help_panel"); }
        }
        private SimpleCommand fHelpCommand;
        /// <summary>
        /// Created on first read and then reused. Each execution toggles the help panel.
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
                            help_panel = (help_panel == Visibility.Collapsed) ? Visibility.Visible : Visibility.Collapsed;
                        }
                    };
                }
                return fHelpCommand;
            }
        }
        public bool has_errors { get; set; }
        /// <summary>
        /// Recomputes the aggregate from scratch on every call, so the arguments are unused and
        /// callers pass nulls. An error on any calculation or event, or a width over 100, sets
        /// has_errors, and the change is announced every time.
        /// </summary>
        private void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e)
        {
            has_errors = false;
            foreach (PMUCalculation calc in PMUCalculations)
            {
                if (calc.HasErrors)
                    has_errors = true;
            }
            foreach (PMUDigitalEvent devt in PMUDigitalEvents)
            {
                if(devt.HasErrors) 
                    has_errors = true;
            }
            if (output_width > 100) has_errors = true;
            OnPropertyChanged("has_errors");
        }
        #endregion
        public PMUCalculationViewModel()
		{
            // All four collections exist and both handlers are attached before New runs, so its
            // Clear calls pass through OnCalculationsChanged and OnEventsChanged. Those handlers
            // read both lists when they recompute width and errors.
            PMUCalculations = new ObservableCollection<PMUCalculation>();
            PMUCalculations.CollectionChanged += OnCalculationsChanged;
            SelectedCalculations = new ObservableCollection<PMUCalculation>();
            PMUDigitalEvents = new ObservableCollection<PMUDigitalEvent>();
            PMUDigitalEvents.CollectionChanged += OnEventsChanged;
            SelectedEvents = new ObservableCollection<PMUDigitalEvent>();
            New();
        }
        public void New()
        {
            PMUCalculations.Clear();
            PMUDigitalEvents.Clear();
            // The clears have already recomputed the width as 0, so this assignment only matters
            // if it was not; the setter ignores an unchanged value.
            output_width = 0;
        }
        public void Load(List<DFRconfig_PMU_Analog_Calc> calc_list, ObservableCollection<AnalogSignal> signals)
        {
            PMUCalculations.Clear();
            // Clearing first means a null list leaves no calculations rather than the previous
            // ones.
            if (calc_list == null) return;
            // Sorts the caller's own list in place by calculation_id, so entries are added in id
            // order.
            calc_list.Sort(delegate (DFRconfig_PMU_Analog_Calc x, DFRconfig_PMU_Analog_Calc y) {
                return x.calculation_id.CompareTo(y.calculation_id);
            });
            // A calculation whose channel matches no analog signal is left out.
            foreach (DFRconfig_PMU_Analog_Calc calc in calc_list.Where(x => signals.Any(s => s.channel_number == x.channel_number)))
            {
                // Description and calculation text are trimmed of surrounding whitespace. Each Add
                // raises OnCalculationsChanged, which marks dirty and recomputes the width once
                // per item.
                PMUCalculation anlgCalc = new PMUCalculation
                {
                    signal = signals.FirstOrDefault(x => x.channel_number == calc.channel_number),
                    calculation_id = calc.calculation_id,
                    description = calc.description.Trim(), 
                    calculation = calc.calculation.Trim()
                };
                PMUCalculations.Add(anlgCalc);
            }
            // The handlers re-check duplicates only on description edits, not on adds. The loaded
            // list is therefore checked once here, after every item is in.
            for (int host = 0; host < PMUCalculations.Count; host++)
            {
                List<string> dupErrors = new List<string>();
                for (int dup = 0; dup < PMUCalculations.Count; dup++)
                {
                    if (host != dup && String.Equals(PMUCalculations[dup].description, PMUCalculations[host].description))
                    {
                        dupErrors.Add(String.Format("PMU Descriptions must be unique, matches calculation {0}", dup + 1));
                    }
                }
                PMUCalculations[host].ValidateDescription(dupErrors);
            }
        }
        public void Load(List<DFRconfig_PMU_Digital_Event> event_list, ObservableCollection<DigitalGroup> groups)
        {
			PMUDigitalEvents.Clear();
            if (event_list == null) return;
            // Events are sorted in place by digital group number, not by event_id.
            event_list.Sort(delegate (DFRconfig_PMU_Digital_Event x, DFRconfig_PMU_Digital_Event y) {
                return x.digital_group.CompareTo(y.digital_group);
            });
            foreach (DFRconfig_PMU_Digital_Event digital_event in event_list)
            {
                PMUDigitalEvent outputEvent = new PMUDigitalEvent
                {
                    digital_group = groups.FirstOrDefault(x => x.group_number == digital_event.digital_group),
                    event_id = digital_event.event_id,
                    description = digital_event.description.Trim()
                };
                PMUDigitalEvents.Add(outputEvent);
            }
            for (int host = 0; host < PMUDigitalEvents.Count; host++)
            {
                List<string> dupErrors = new List<string>();
                for (int dup = 0; dup < PMUDigitalEvents.Count; dup++)
                {
                    if (host != dup && String.Equals(PMUDigitalEvents[dup].description, PMUDigitalEvents[host].description))
                    {
                        dupErrors.Add(String.Format("PMU Descriptions must be unique, matches event {0}", dup + 1));
                    }
                }
                PMUDigitalEvents[host].ValidateDescription(dupErrors);
            }
        }
        public void Add(AnalogSignal sig, Calc pmu_calc)
        {
            // The id is the calc enum's numeric value plus the signal's collection order.
            PMUCalculation newCalc = new PMUCalculation
            {
                signal = sig,
                calculation_id = (int)pmu_calc + sig.collection_order,
                description = sig.identifier,
                calc = pmu_calc
            };
            // If an entry with the same id exists, it is selected and the method returns without
            // adding anything or re-validating.
            foreach (PMUCalculation calc in PMUCalculations)
            {
                if (calc.calculation_id == newCalc.calculation_id)
                {
                    SelectedCalculations.Add(calc);
                    return;
                }
            }
            PMUCalculations.Add(newCalc);
            SelectedCalculations.Add(newCalc);
            // The new entry's default description is the signal identifier, which may already be
            // in use, so every calculation is re-checked.
            for (int host = 0; host < PMUCalculations.Count; host++)
            {
                List<string> dupErrors = new List<string>();
                for (int dup = 0; dup < PMUCalculations.Count; dup++)
                {
                    if (host != dup && String.Equals(PMUCalculations[dup].description, PMUCalculations[host].description))
                    {
                        dupErrors.Add(String.Format("PMU Descriptions must be unique, matches calculation {0}", dup + 1));
                    }
                }
                PMUCalculations[host].ValidateDescription(dupErrors);
            }
        }
        public void Add(DigitalGroup group)
        {
            // Event ids equal the group's collection order, so adding the same group again only
            // selects its existing event.
            PMUDigitalEvent newEvent = new PMUDigitalEvent
            {
                digital_group = group,
                event_id = group.collection_order,
                description = group.identifier
            };
            foreach (PMUDigitalEvent evt in PMUDigitalEvents)
            {
                if (evt.event_id == newEvent.event_id)
                {
                    SelectedEvents.Add(evt);
                    return;
                }
            }
            PMUDigitalEvents.Add(newEvent);
            SelectedEvents.Add(newEvent);
            // The group identifier used as the description may duplicate another event's, so the
            // whole list is re-checked.
            for (int host = 0; host < PMUDigitalEvents.Count; host++)
            {
                List<string> dupErrors = new List<string>();
                for (int dup = 0; dup < PMUDigitalEvents.Count; dup++)
                {
                    if (host != dup && String.Equals(PMUDigitalEvents[dup].description, PMUDigitalEvents[host].description))
                    {
                        dupErrors.Add(String.Format("PMU Descriptions must be unique, matches event {0}", dup + 1));
                    }
                }
                PMUDigitalEvents[host].ValidateDescription(dupErrors);
            }
        }
        /// <summary>
        /// Linear scan that returns true at the first calculation on that channel, and false for an
        /// empty list.
        /// </summary>
        public bool IsCalcInPMU(int channel_number)
        {
            foreach (PMUCalculation calc in PMUCalculations)
            {
                if (calc.channel_number == channel_number)
                    return true;
            }
            return false;
        }
        /// <summary>
        /// Same scan over the events by group number. OnEventsChanged uses it for the IRIG-B group.
        /// </summary>
        public bool IsEventInPMU(int group_number)
        {
            foreach (PMUDigitalEvent evt in PMUDigitalEvents)
            {
                if (evt.group_number == group_number)
                    return true;
            }
            return false;
        }
        public void Export(Trigger_Configuration_File.PMU_Program pmu, System_Configuration_File.SCF_File scf, System_Configuration_File.CCF_File ccf)
        {
            // Timing fields are copied from the scf, except irigb_mask, which is forced to 0.
            ccf.configuration_info.timestamp = scf.configuration_info.timestamp;
            ccf.configuration_info.irigb_offset = scf.configuration_info.irigb_offset;
            ccf.configuration_info.irigb_mask = 0;
            ccf.configuration_info.irigb_inverted = scf.configuration_info.irigb_inverted;
            // The ccf is cleared and rebuilt. Six fixed key parameters take indexes 0 to 5, then
            // ccf_idx rises by one per AddCalculation in this order: phasors, direct values,
            // digital events, frequencies.
            ccf.Clear();
            ccf.AddKeyParameter(0, 255, 16, "key_word", "");
            ccf.AddKeyParameter(1, 127, 16, "kcounter", "");
            ccf.AddKeyParameter(2, 125, 12, "TimeQual", "Time Quality Value");
            ccf.AddKeyParameter(3, 124, 2, "SAM_C", "16 Bit Sample Counter");
            ccf.AddKeyParameter(4, 123, 6, "32B_HW", "32Bit Secs Counter HW");
            ccf.AddKeyParameter(5, 122, 4, "32B_LW", "32Bit Secs Counter LW");
            int ccf_idx = 6;
            // The frequency and phasor lists are each sorted by calculation_id before the
            // reordering below.
            List<PMUCalculation> pmu_freq = PMUCalculations.Where(x => x.calc == Calc.frequency).ToList();
            pmu_freq.Sort(delegate (PMUCalculation x, PMUCalculation y) {
                return x.calculation_id.CompareTo(y.calculation_id);
            });
            List<PMUCalculation> pmu_phasor = PMUCalculations.Where(x => x.calc == Calc.phasor).ToList();
            pmu_phasor.Sort(delegate (PMUCalculation x, PMUCalculation y) {
                return x.calculation_id.CompareTo(y.calculation_id);
            });
            int i = 0;
            // Moves each frequency calculation's phasor on the same channel to the front, in
            // frequency order. FindIndex returns -1 when no phasor exists for that channel, and
            // that frequency calculation is then left out of the reordering.
            foreach (PMUCalculation freq in pmu_freq)
            {
                int j = pmu_phasor.FindIndex(phasor => phasor.channel_number == freq.channel_number);
                if (j < 0) continue;
                // Example: frequencies on channels 5 then 2, and phasors on channels 1, 2, 5, 7,
                // give 5, 1, 2, 7 after the first pass and 5, 2, 1, 7 after the second. Inserting
                // at i, ahead of j, shifts the original to j + 1, which is then removed.
                pmu_phasor.Insert(i++, pmu_phasor[j]);
                pmu_phasor.RemoveAt(j + 1);
            }
            // Each phasor yields two entries from a copy of its source channel, with
            // calc_and_ivpair raised by 64. The real part goes under calculation_id and the
            // imaginary part under calculation_id OR PMU.Imaginary, with r/i label suffixes and
            // -R/-I identifier suffixes.
            foreach (PMUCalculation calc in pmu_phasor)
            {
                System_Configuration_File.SCF_ChannelDefinition chnl = scf.GetSignalByCollectionOrderIndex(calc.signal.collection_order);
                pmu.SetOutputOption(chnl, 1);
                System_Configuration_File.SCF_ChannelDefinition pmu_chnl = new System_Configuration_File.SCF_ChannelDefinition(chnl);
                pmu_chnl.calc_and_ivpair += 64;
                pmu_chnl.graph_label = chnl.graph_label + "r";
                pmu_chnl.identifier = calc.description + "-R";
                ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, pmu_chnl);
                // The same pmu_chnl object is relabelled and passed again for the imaginary entry.
                pmu_chnl.graph_label = chnl.graph_label + "i";
                pmu_chnl.identifier = calc.description + "-I";
                ccf.AddCalculation(ccf_idx++, (ushort)(calc.calculation_id | PMU.Imaginary), pmu_chnl);
            }
            // Direct values follow in calculation_id order, one entry each, with graph units
            // cleared and d/-D suffixes.
            List<PMUCalculation> pmu_direct = PMUCalculations.Where(x => x.calc == Calc.direct).ToList();
            pmu_direct.Sort(delegate (PMUCalculation x, PMUCalculation y) {
                return x.calculation_id.CompareTo(y.calculation_id);
            });
            foreach (PMUCalculation calc in pmu_direct)
            {
                System_Configuration_File.SCF_ChannelDefinition chnl = scf.GetSignalByCollectionOrderIndex(calc.signal.collection_order);
                pmu.SetOutputOption(chnl, 2);
                System_Configuration_File.SCF_ChannelDefinition pmu_chnl = new System_Configuration_File.SCF_ChannelDefinition(chnl);
                pmu_chnl.graph_units = "";
                pmu_chnl.graph_label = chnl.graph_label + "d";
                pmu_chnl.identifier = calc.description + "-D";
                ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, pmu_chnl);
            }
            // Events are exported in event_id order, unlike Load, which sorts them by group. Each
            // gives two entries with e/-E and t/-T suffixes.
            List<PMUDigitalEvent> orderEvents = PMUDigitalEvents.ToList();
            orderEvents.Sort(delegate (PMUDigitalEvent x, PMUDigitalEvent y) {
                return x.event_id.CompareTo(y.event_id);
            });
            foreach (PMUDigitalEvent evt in orderEvents)
            {
                System_Configuration_File.SCF_ChannelDefinition evtdef = scf.GetSignalByCollectionOrderIndex(evt.digital_group.collection_order);
                pmu.SetDigitalEvent(evtdef);
                System_Configuration_File.SCF_ChannelDefinition pmu_evtdef = new System_Configuration_File.SCF_ChannelDefinition(evtdef);
                pmu_evtdef.graph_label = evtdef.graph_label + "e";
                pmu_evtdef.identifier = evt.description + "-E";
                ccf.AddCalculation(ccf_idx++, (ushort)evt.event_id, pmu_evtdef);
                pmu_evtdef.graph_label = evtdef.graph_label + "t";
                pmu_evtdef.identifier = evt.description + "-T";
                ccf.AddCalculation(ccf_idx++, (ushort)(evt.event_id | PMU.Imaginary), pmu_evtdef);
                // The group channel's discrete digital inputs are then recorded under the event
                // id.
                ccf.AddDiscreteDigitals((ushort)evt.event_id, scf.GetDiscreteDigitalInputs(evtdef.channel_id));
            }
            // Frequencies come last, in calculation_id order, unaffected by the phasor reordering
            // above. Each channel copy gets calc_and_ivpair raised by 128 and 1:1 windings.
            foreach (PMUCalculation calc in pmu_freq)
            {
                System_Configuration_File.SCF_ChannelDefinition chnl = scf.GetSignalByCollectionOrderIndex(calc.signal.collection_order);
                pmu.SetOutputOption(chnl, 48);
                System_Configuration_File.SCF_ChannelDefinition pmu_chnl = new System_Configuration_File.SCF_ChannelDefinition(chnl);
                pmu_chnl.calc_and_ivpair += 128;
                pmu_chnl.primary_windings = 1;
                pmu_chnl.secondary_windings = 1;
                pmu_chnl.primary_calibration = 0.00061035156f;
                pmu_chnl.secondary_calibration = 0.00061035156f; //mHz
                // The first entry is in mHz and labelled w/-W. The second, under the imaginary id,
                // is in Hz/Sec and labelled d/-D.
                pmu_chnl.graph_units = "mHz";
                pmu_chnl.graph_label = chnl.graph_label + "w";
                pmu_chnl.identifier = calc.description + "-W";
                ccf.AddCalculation(ccf_idx++, (ushort)calc.calculation_id, pmu_chnl);
                pmu_chnl.primary_calibration = 0.12207404f;
                pmu_chnl.secondary_calibration = 0.12207404f; //Hz/Sec
                pmu_chnl.graph_units = "Hz/Sec";
                pmu_chnl.graph_label = chnl.graph_label + "d";
                pmu_chnl.identifier = calc.description + "-D";
                ccf.AddCalculation(ccf_idx++, (ushort)(calc.calculation_id | PMU.Imaginary), pmu_chnl);
            }
        }
    }
}
