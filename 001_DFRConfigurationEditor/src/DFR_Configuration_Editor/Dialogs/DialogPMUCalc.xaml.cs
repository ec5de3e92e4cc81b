/*
 * Offers PMU calculations that fit an analog signal type: AC gets only a phasor, DC gets only
 * direct current, and any other type can choose phasor alone or phasor with frequency. No button
 * starts checked, and a click stores the button's tag in calculation and closes with DialogResult
 * true.
 */
using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for DialogPMUCalc.xaml
    /// </summary>
    public partial class PMUCalc : Window
    {
        /// <summary>
        /// Stays undefined when the dialog closes without a click, which lets a caller tell a
        /// cancel from a choice.
        /// </summary>
        public Model.PMU.Calc calculation = Model.PMU.Calc.undefined;

        public PMUCalc(Model.Analog.SignalType signal_type)
        {
            InitializeComponent();
            panel.BeginInit();
            switch (signal_type)
            {
                case Model.Analog.SignalType.AC:
                    RadioButton rba = new RadioButton()
                    {
                        Content = "Phasor", Tag = Model.PMU.Calc.phasor,
                    };
                    rba.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rba);
                    break;
                case Model.Analog.SignalType.DC:
                    RadioButton rbd = new RadioButton()
                    {
                        Content = "Direct Current", Tag = Model.PMU.Calc.direct
                    };
                    rbd.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rbd);
                    break;
                // Any type other than AC or DC gets two buttons. The first one carries the same
                // Calc.phasor value as the AC button under a different label, and the second
                // carries Calc.frequency.
                default:
                    RadioButton rbo = new RadioButton()
                    {
                        Content = "Phasor Only", Tag = Model.PMU.Calc.phasor
                    };
                    rbo.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rbo);
                    RadioButton rbf = new RadioButton()
                    {
                        Content = "Phasor and Frequency", Tag = Model.PMU.Calc.frequency
                    };
                    rbf.Click += new RoutedEventHandler(rb_Click);
                    panel.Children.Add(rbf);
                    break;
            }
            panel.EndInit();
        }

        void rb_Click(object sender, RoutedEventArgs e)
        {
            calculation = (Model.PMU.Calc)(sender as RadioButton).Tag;
            DialogResult = true;
            Close();
        }
    }
}
