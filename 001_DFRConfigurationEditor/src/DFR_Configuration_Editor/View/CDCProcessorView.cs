using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using MdXaml;

using DFR_Configuration_Editor.ViewModel;

namespace DFR_Configuration_Editor.View
{
    /// <summary>
    /// Interaction logic for CDCProcessorView.xaml
    /// </summary>
    public partial class CDCProcessorView : UserControl
    {
        public CDCProcessorView()
        {
            InitializeComponent();

            using (var str = new StreamReader(App.GetResourceStream(new Uri("Resources/helpCDCProcessor.md", UriKind.Relative)).Stream))
            {
                string help = str.ReadToEnd();
                // The help markdown is passed through StripSlash before it is shown.
                HelpPanel.Markdown = Model.MarkdownRegex.StripSlash(help);
            }
        }

        /// <summary>
        /// Initialize the View once the UI is loaded
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Dirty tracking starts only after loading, so that building the view does not mark
            // the configuration as changed.
            Dirty.Flag.Enable();
        }  
    }
}
