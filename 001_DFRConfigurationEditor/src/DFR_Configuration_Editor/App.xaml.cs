using System.Windows;

namespace DFR_Configuration_Editor
{
    /// <summary>
    /// Interaction logic for App.xaml. The main window is opened through StartupUri, and the views
    /// read their help texts through GetResourceStream.
    /// </summary>
    public partial class App : Application
    {
    }
}
