/*
 * Offers only the trigger types that Model.Analog.SelectableTriggers lists for the selected
 * signal's type, and checks the signal's current trigger. The three-phase choices stay clickable
 * only when the signal list forms a grouped A/B/C set as tested by Find3PhaseByGroup; otherwise
 * they are disabled, and their tooltip names the first rule that failed. A click stores the chosen
 * type in triggerType and closes with DialogResult true, and Help opens a separate help window
 * beside the main window.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using DFR_Configuration_Editor.Model;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for DialogTriggerType.xaml
    /// </summary>
    public partial class TriggerType : Window
    {
        AnalogSignal signal;
        /// <summary>
        /// Copied from the IList during construction, and every item must be an AnalogSignal or
        /// Cast throws.
        /// </summary>
        List<AnalogSignal> AnalogSignals;
        public Model.Analog.TriggerType triggerType;

        /// <summary>
        /// selected_signal must be an AnalogSignal, since anything else leaves signal null and
        /// reading its trigger throws.
        /// </summary>
        public TriggerType(object selected_signal, IList signal_list)
        {
            signal = selected_signal as AnalogSignal;
            AnalogSignals = signal_list.Cast<AnalogSignal>().ToList();
            InitializeComponent();

            triggerType = signal.trigger.triggerType;
            panel.BeginInit();
            foreach (Model.Analog.TriggerType tt in Model.Analog.SelectableTriggers[signal.signalType])
            {
                RadioButton rb = new RadioButton()
                {
                    Content = Model.Analog.TriggerTypes[tt], Tag = tt
                };
                if (tt == triggerType)
                {
                    rb.IsChecked = true;
                }
                switch (tt)
                {
                    case Model.Analog.TriggerType.VOLTS_3:
                    case Model.Analog.TriggerType.AMPS_3:
                    case Model.Analog.TriggerType.VOLTS_3X:
                        // The check runs once for each three-phase button, so each disabled button
                        // gets its own tooltip, and disabled buttons get no click handler.
                        if (Find3PhaseByGroup(rb))
                        {
                            rb.Click += new RoutedEventHandler(rb_Click);
                        }
                        else
                        {
                            rb.IsEnabled = false;
                        }
                        break;
                    default:
                        rb.Click += new RoutedEventHandler(rb_Click);
                        break;
                }
                panel.Children.Add(rb);
            }
            panel.EndInit();
        }

        void rb_Click(object sender, RoutedEventArgs e)
        {
            triggerType = (Model.Analog.TriggerType)(sender as RadioButton).Tag;
            DialogResult = true;
            Close();
        }

        /// <summary>
        /// Rules run in order and stop at the first failure. For example, three signals of one
        /// type, all in group 2, with phases A, B and C and the C signal selected, pass every rule;
        /// a group of 0 fails at the third rule.
        /// </summary>
        bool Find3PhaseByGroup(RadioButton btn)
        {
            if (AnalogSignals.Count != 3)
            {
                btn.ToolTip = "Must select exactly three signals to set three-phase triggers.";
                return false;
            }
            if (signal.phase != 'C')
            {
                btn.ToolTip = "Must set three-phase triggers on phase C.";
                return false;
            }
            if (signal.group == 0)
            {
                btn.ToolTip = "Group not set. Set matching Group on three signals of the same Signal Type.";
                return false;
            }

            // The list already holds exactly three signals, so this demands that all three share
            // the selected signal's type and group.
            IEnumerable<AnalogSignal> a3s = AnalogSignals.Where(x => x.signalType == signal.signalType && x.group == signal.group);
            if (a3s.Count() != 3)
            {
                btn.ToolTip = "Set matching Group on three signals of the same Signal Type.";
                return false;
            }
            // Only the presence of an A and a B among the three is tested, and the selected signal
            // supplies the C requirement.
            if (a3s.Where(x => x.phase == 'A').Count() == 0)
            {
                btn.ToolTip = "Could not find phase A. Set matching Group on three signals of the same Signal Type.";
                return false;
            }
            if (a3s.Where(x => x.phase == 'B').Count() == 0)
            {
                btn.ToolTip = "Could not find phase B. Set matching Group on three signals of the same Signal Type.";
                return false;
            }
            return true;
        }

        void Help_Click(object sender, RoutedEventArgs e)
        {
            // Puts the help window 220 units right of and above the main window's center. A main
            // window at (100, 100) sized 1000 by 800 gives left 820 and top 280.
            double left = Application.Current.MainWindow.Left + Application.Current.MainWindow.Width/2 + 220;
            double top = Application.Current.MainWindow.Top + Application.Current.MainWindow.Height / 2 - 220;
            TriggerTypeHelp dialog = new TriggerTypeHelp
            {
                Left = left,
                Top = top
            };
            dialog.ShowDialog();
        }
    }
}
