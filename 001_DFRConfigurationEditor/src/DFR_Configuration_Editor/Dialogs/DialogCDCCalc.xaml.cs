/*
 * Shows the calculation choices that fit one analog signal and returns the one the user picks. The
 * constructor reads the selected signal and the full signal list, then adds one radio button per
 * option for the signal's type. Options that need related signals are checked by one of the Find
 * methods against the list: if the check passes, the button gets a click handler; if not, the
 * button is disabled and the method stores the reason in its tooltip. Clicking an enabled option
 * stores its Tag in calculation, sets DialogResult to true and closes the window. The caller reads
 * calculation, which stays undefined unless an option was clicked.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using DFR_Configuration_Editor.Model;

namespace DFR_Configuration_Editor.Dialogs
{
    public partial class CDCCalc : Window
    {
        /// <summary>
        /// The signal being configured, whose signalType, phase, group and iv_pair every Find
        /// method compares against.
        /// </summary>
        private AnalogSignal signal;
        /// <summary>
        /// All signals searched by the Find methods; it also holds the selected signal, so the
        /// selected signal counts as a member of each matching set.
        /// </summary>
        private List<AnalogSignal> AnalogSignals;
        /// <summary>
        /// Written only by rb_Click, so it keeps undefined if the window closes without a choice.
        /// </summary>
        public Model.CDC.Calc calculation = Model.CDC.Calc.undefined;
        
        /// <summary>
        /// Both arguments are cast directly, so an argument of another type throws
        /// InvalidCastException before any button is built.
        /// </summary>
        public CDCCalc(Object selected_signal, Object signal_list)
        {
            signal = (Model.AnalogSignal)selected_signal;
            AnalogSignals = (List<AnalogSignal>)signal_list;
            // Must run before panel is used, because panel is created by the XAML loaded here.
            InitializeComponent();
            panel.BeginInit();
            // rb3 is declared in the first case section, but a switch block shares one scope, so
            // the later sections reuse the same variable.
            switch (signal.signalType)
            {
                case Analog.SignalType.AC_Current:
                    RadioButton rb3 = new RadioButton { Content = "Phasor", Tag = Model.CDC.Calc.phasor };
                    rb3.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "1-phase Magnitude", Tag = Model.CDC.Calc.magnitude };
                    rb3.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "1-phase Power", Tag = Model.CDC.Calc.power };
                    // Power on one phase needs a matching voltage, so this option is enabled only
                    // when FindVoltageByIVPairAndPhase succeeds; otherwise that method has already
                    // put the reason in the tooltip.
                    if (FindVoltageByIVPairAndPhase(rb3))
                    {
                        rb3.Click += new RoutedEventHandler(rb_Click);
                    }
                    else
                    {
                        rb3.IsEnabled = false;
                    }
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "Positive Sequence", Tag = Model.CDC.Calc.positive_sequence };
                    // The same group check runs again for the 3-phase Magnitude button below,
                    // because each call writes its failure message to its own button.
                    if (Find3PhaseByGroup(rb3))
                    {
                        rb3.Click += new RoutedEventHandler(rb_Click);
                    }
                    else
                    {
                        rb3.IsEnabled = false;
                    }
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "3-phase Magnitude", Tag = Model.CDC.Calc.magnitude3 };
                    if (Find3PhaseByGroup(rb3))
                    {
                        rb3.Click += new RoutedEventHandler(rb_Click);
                    }
                    else
                    {
                        rb3.IsEnabled = false;
                    }
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "3-phase Power", Tag = Model.CDC.Calc.power3 };
                    // Three-phase power needs complete current and voltage sets, so it uses the
                    // stricter check that tests both IV Pair and Group.
                    if (Find3PhaseByGroupAndIVPair(rb3))
                    {
                        rb3.Click += new RoutedEventHandler(rb_Click);
                    }
                    else
                    {
                        rb3.IsEnabled = false;
                    }
                    panel.Children.Add(rb3);
                    break;
                // Phase-to-neutral voltages offer frequency options in place of power; their
                // three-phase options need only the group check.
                case Analog.SignalType.AC_Voltage_pn:
                    rb3 = new RadioButton { Content = "Phasor", Tag = Model.CDC.Calc.phasor };
                    rb3.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "1-phase Magnitude", Tag = Model.CDC.Calc.magnitude };
                    rb3.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "1-phase Frequency", Tag = Model.CDC.Calc.frequency };
                    rb3.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "Positive Sequence", Tag = Model.CDC.Calc.positive_sequence };
                    if (Find3PhaseByGroup(rb3))
                    {
                        rb3.Click += new RoutedEventHandler(rb_Click);
                    }
                    else
                    {
                        rb3.IsEnabled = false;
                    }
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "3-phase Magnitude", Tag = Model.CDC.Calc.magnitude3 };
                    if (Find3PhaseByGroup(rb3))
                    {
                        rb3.Click += new RoutedEventHandler(rb_Click);
                    }
                    else
                    {
                        rb3.IsEnabled = false;
                    }
                    panel.Children.Add(rb3);
                    rb3 = new RadioButton { Content = "3-phase Frequency", Tag = Model.CDC.Calc.frequency3 };
                    if (Find3PhaseByGroup(rb3))
                    {
                        rb3.Click += new RoutedEventHandler(rb_Click);
                    }
                    else
                    {
                        rb3.IsEnabled = false;
                    }
                    panel.Children.Add(rb3);
                    break;
                case Analog.SignalType.DC:
                    rb3 = new RadioButton { Content = "Direct Current", Tag = Model.CDC.Calc.direct_current };
                    rb3.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rb3);
                    break;
                default:
                    // This button has no Tag and no click handler, so rb_Click can never see it.
                    rb3 = new RadioButton { Content = "Phase-to-Phase signal not supported" };
                    rb3.IsEnabled = false;
                    panel.Children.Add(rb3);
                    break;
            } 
            panel.EndInit();
        }

        private void rb_Click(object sender, RoutedEventArgs e)
        {
            // Only buttons whose Tag is set to a Calc value get this handler, so the unboxing cast
            // gets a valid value. Setting DialogResult works only when the window was opened with
            // ShowDialog.
            calculation = (Model.CDC.Calc)(sender as RadioButton).Tag;
            this.DialogResult = true;
            this.Close();
        }

        /// <summary>
        /// Example: a current with phase 'B' and iv_pair 2 passes only if exactly one AC_Voltage_pn
        /// signal has iv_pair 2 and phase 'B'. An iv_pair of 0 counts as not set.
        /// </summary>
        private bool FindVoltageByIVPairAndPhase(RadioButton btn)
        {
            if (signal.iv_pair == 0)
            {
                btn.ToolTip = "IV Pair not set. Set same IV Pair on Current and Voltage signals.";
                return false;
            }
            // The query is deferred, so each Count call below enumerates AnalogSignals again.
            IEnumerable<AnalogSignal> set = AnalogSignals.Where(x => x.signalType == Analog.SignalType.AC_Voltage_pn && x.iv_pair == signal.iv_pair && x.phase == signal.phase);
            if (set.Count() == 0)
            {
                btn.ToolTip = "No matching voltage. Match Voltage with Current by IV Pair and Phase. (Phase may be 'None')";
                return false;
            }
            if (set.Count() > 1)
            {
                btn.ToolTip = "There must be exactly one matching voltage. Match Voltage with Current by IV Pair and Phase. (Phase may be 'None')";
                return false;
            }
            return true;
        }

        /// <summary>
        /// Three-phase options are set on the phase A signal; its group must hold three or four
        /// signals of the same type. Example: current A in group 5, plus group-5 currents B, C and
        /// one with phase ' ' gives four signals and passes. With only A, B and ' ', the count is
        /// three but the phase C check fails.
        /// </summary>
        private bool Find3PhaseByGroup(RadioButton btn)
        {
            if (signal.phase != 'A')
            {
                btn.ToolTip = "Must set three-phase calculations on phase A.";
                return false;
            }
            if (signal.group == 0)
            {
                btn.ToolTip = "Group not set. Set matching Group on three signals of the same Signal Type.";
                return false;
            }
            // The selected signal matches its own filter, so it supplies phase A and only B and C
            // are looked up.
            IEnumerable<AnalogSignal> set = AnalogSignals.Where(x => x.signalType == signal.signalType && x.group == signal.group);
            if (set.Count() < 3)
            {
                btn.ToolTip = "Need three phases. Set matching Group on three signals of the same Signal Type.";
                return false;
            }
            if (set.Count() > 4)
            {
                btn.ToolTip = "Group contains more than four signals. Group can contain three phases and a neutral.";
                return false;
            }
            if (set.Where(x => x.phase == 'B').Count() == 0)
            {
                btn.ToolTip = "Could not find phase B. Set matching Group on three signals of the same Signal Type.";
                return false;
            }
            if (set.Where(x => x.phase == 'C').Count() == 0)
            {
                btn.ToolTip = "Could not find phase C. Set matching Group on three signals of the same Signal Type.";
                return false;
            }
            // A fourth signal is allowed only if some member has phase ' ', which the tooltips
            // call 'None'.
            if (set.Count() == 4)
            {
                if (set.Where(x => x.phase == ' ').Count() == 0)
                {
                    btn.ToolTip = "Fourth signal must have Phase set to 'None'.";
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Checks four sets in turn: currents by IV Pair (exactly three), currents by Group (three
        /// or four), voltages by IV Pair (exactly three), and voltages by the phase A voltage's
        /// Group (three or four). The two sets of each kind must agree. The first failing test sets
        /// the tooltip and returns false.
        /// </summary>
        private bool Find3PhaseByGroupAndIVPair(RadioButton btn)
        {
            if (signal.phase != 'A')
            {
                btn.ToolTip = "Must set three-phase calculations on phase A.";
                return false;
            }
            if (signal.group == 0)
            {
                btn.ToolTip = "Group not set. Set same Group number on three Current signals.";
                return false;
            }
            if (signal.iv_pair == 0)
            {
                btn.ToolTip = "IV Pair not set. Set same IV Pair on all six Current and Voltage signals.";
                return false;
            }
            // The selected phase A current is in this set, so three members with B and C present
            // means one current per phase.
            IEnumerable<AnalogSignal> set = AnalogSignals.Where(x => x.signalType == Analog.SignalType.AC_Current && x.iv_pair == signal.iv_pair);
            if (set.Count() != 3)
            {
                btn.ToolTip = "Must have exactly three AC Current signals with matching IV Pair.";
                return false;
            }
            if (set.Where(x => x.phase == 'B').Count() == 0)
            {
                btn.ToolTip = "IV Pair missing AC Current phase B.";
                return false;
            }
            if (set.Where(x => x.phase == 'C').Count() == 0)
            {
                btn.ToolTip = "IV Pair missing AC Current phase C.";
                return false;
            }
            IEnumerable<AnalogSignal> set2 = AnalogSignals.Where(x => x.signalType == Analog.SignalType.AC_Current && x.group == signal.group);
            if (set2.Count() < 3 || set2.Count() > 4)
            {
                btn.ToolTip = "Must have three or four AC Current signals with matching Group number.";
                return false;
            }
            if (set2.Where(x => x.phase == 'B').Count() == 0)
            {
                btn.ToolTip = "Group missing AC Current phase B.";
                return false;
            }
            if (set2.Where(x => x.phase == 'C').Count() == 0)
            {
                btn.ToolTip = "Group missing AC Current phase C.";
                return false;
            }
            if (set2.Count() == 4)
            {
                if (set2.Where(x => x.phase == ' ').Count() == 0)
                {
                    btn.ToolTip = "Fourth AC Current in a Group must be set to phase 'None'.";
                    return false;
                }
            }
            // Every current paired by IV Pair must also be in the current group, so a B or C
            // current in another group fails here. Contains uses the default equality of
            // AnalogSignal.
            if (!set.All(phase => set2.Contains(phase)))
            {
                btn.ToolTip = "All three AC Current signals must have the same Group number and IV Pair.";
                return false;
            }
            // Unlike the currents, all three phases are tested here, because the selected signal
            // is not a voltage.
            IEnumerable<AnalogSignal> set3 = AnalogSignals.Where(x => x.signalType == Analog.SignalType.AC_Voltage_pn && x.iv_pair == signal.iv_pair);
            if (set3.Count() != 3)
            {
                btn.ToolTip = "Must have exactly three AC Voltage signals with matching IV Pair.";
                return false;
            }
            IEnumerable<AnalogSignal> set3_phase_a = set3.Where(x => x.phase == 'A');
            if (set3_phase_a.Count() == 0)
            {
                btn.ToolTip = "IV Pair missing AC Voltage phase A.";
                return false;
            }
            if (set3.Where(x => x.phase == 'B').Count() == 0)
            {
                btn.ToolTip = "IV Pair missing AC Voltage phase B.";
                return false;
            }
            if (set3.Where(x => x.phase == 'C').Count() == 0)
            {
                btn.ToolTip = "IV Pair missing AC Voltage phase C.";
                return false;
            }
            // The voltage group comes from the phase A voltage, not from the current's group. The
            // voltage and current groups may differ. set3 has exactly three members and holds A, B
            // and C, so each phase occurs once and First returns the only phase A voltage.
            IEnumerable<AnalogSignal> set4 = AnalogSignals.Where(x => x.signalType == Analog.SignalType.AC_Voltage_pn && x.group == set3_phase_a.First().group);
            if (set4.Count() < 3 || set4.Count() > 4)
            {
                btn.ToolTip = "Must have three or four AC Voltage signals with matching Group number.";
                return false;
            }
            if (set4.Where(x => x.phase == 'B').Count() == 0)
            {
                btn.ToolTip = "Group missing AC Voltage phase B.";
                return false;
            }
            if (set4.Where(x => x.phase == 'C').Count() == 0)
            {
                btn.ToolTip = "Group missing AC Voltage phase C.";
                return false;
            }
            if (set4.Count() == 4)
            {
                if (set4.Where(x => x.phase == ' ').Count() == 0)
                {
                    btn.ToolTip = "Fourth AC Voltage in a Group must be set to phase 'None'.";
                    return false;
                }
            }
            // Same containment rule as for the currents: each voltage paired by IV Pair must
            // belong to that voltage group.
            if (!set3.All(phase => set4.Contains(phase)))
            {
                btn.ToolTip = "All three AC Voltage signals must have the same Group number and IV Pair.";
                return false;
            }

            // Reached only when both the current and voltage triples are complete and consistent;
            // the tooltip is left unset.
            return true;
        }


    }
}
