/*
 * Restores the main window's position and size from Metrics.Properties.MainWindow on load. On
 * closing, it asks the view model whether to cancel, and it saves the geometry only when the close
 * goes ahead.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using DFR_Configuration_Editor.ViewModel;

namespace DFR_Configuration_Editor.View
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : Window
    {
        private string appData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        public MainWindow()
        {
            InitializeComponent();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            Top = Metrics.Properties.MainWindow["Top"];
            Left = Metrics.Properties.MainWindow["Left"];
            Width = Metrics.Properties.MainWindow["Width"];
            Height = Metrics.Properties.MainWindow["Height"];
        }

        private void menuExit_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            // OnClosing returning true keeps the window open. In that case nothing is saved.
            e.Cancel = (DataContext as MainWindowViewModel).OnClosing();
            if (!e.Cancel)
            {
                Metrics.Properties.MainWindow["Top"] = Top;
            Metrics.Properties.MainWindow["Left"] = Left;
            Metrics.Properties.MainWindow["Width"] = Width;
            Metrics.Properties.MainWindow["Height"] = Height;
            // Saves the stored metrics, including the four window values just set.
            Metrics.Properties.Save();
            }
        }
    }
}
