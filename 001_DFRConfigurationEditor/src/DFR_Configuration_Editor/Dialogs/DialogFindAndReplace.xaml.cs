/*
 * Collects a find string, a replacement and a column index through bindings to the dialog itself,
 * and the caller reads find, replace and column after Replace All closes it with DialogResult
 * true. The option list gets one column label for the analog signal view and two for other views.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Input;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for FindAndReplace.xaml
    /// </summary>
    public partial class FindAndReplace : Window
    {
        public string find { get; set; } = ",";
        public string replace { get; set; } = "";
        public int column { get; set; }

        public FindAndReplace(bool AnalogSignalView, int init_column, string init_find)
        {
            column = init_column;
            // init_find replaces the comma default of find before any binding reads it.
            find = init_find;
            InitializeComponent();
            // DataContext is set only after column and find hold their initial values, so the
            // bindings show those values when the window opens.
            this.DataContext = this;
            if (AnalogSignalView)
            {
                OptionsList.Items.Add("Graph Units");
            }
            else
            {
                OptionsList.Items.Add("Group Label");
                OptionsList.Items.Add("Group Description");
            }
            Find.Focus();
        }
        
        private void ReplaceAll_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = true;
            Close();
        }

        private void Window_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Escape)
            {
                // Escape closes without setting DialogResult, so ShowDialog returns false and the
                // caller's replace step is skipped.
                Close();
            }
        }
    }
}
