using System.Windows;
using System.Windows.Input;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for about.xaml
    /// </summary>
    public partial class About : Window
    {
        public About(string ver, string copyrt)
        {
            InitializeComponent();

            version.Text = ver;
            copyright.Text = copyrt;
        }

        /// <summary>
        /// Escape closes the dialog.
        /// </summary>
        private void Window_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Escape)
                Close();
        }
    }
}
