/*
 * Lets the user pick a phase letter from radio buttons declared in the window's markup, each with
 * a string Tag whose first character is the phase. The button matching the passed letter starts
 * checked, and a click stores the clicked letter and closes with DialogResult true.
 */
using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for DialogPhase.xaml
    /// </summary>
    public partial class Phase : Window
    {
        public char phase;

        public Phase(char p)
        {
            InitializeComponent();

            phase = p;
            // Every child of panel must be a RadioButton with a non-empty string Tag, or the cast
            // or the indexing throws.
            foreach(RadioButton rb in panel.Children)
            {
                if((rb.Tag as string)[0] == phase)
                {
                    rb.IsChecked = true;
                }
            }
        }

        void rb_Click(object sender, RoutedEventArgs e)
        {
            phase = ((sender as RadioButton).Tag as string)[0];
            DialogResult = true;
            Close();
        }
    }
}
