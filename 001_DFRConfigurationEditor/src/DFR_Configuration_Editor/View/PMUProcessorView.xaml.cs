/*
 * Code-behind for the PMU processor settings view. The constructor loads helpPMUProcessor.md from
 * the application resources into the help panel, after MarkdownRegex.StripSlash, and the Loaded
 * handler switches on dirty tracking.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;

namespace DFR_Configuration_Editor.View {
    /// <summary>
    /// Interaction logic for PMUProcessorView.xaml
    /// </summary>
    public partial class PMUProcessorView : UserControl {
        /// <summary>
        /// Shows the processor settings beside their help text.
        /// </summary>
        public PMUProcessorView() {
            InitializeComponent();

            using (StreamReader reader = new StreamReader(Application.GetResourceStream(new Uri(@"Resources/helpPMUProcessor.md", UriKind.Relative)).Stream))
            {
                string text = reader.ReadToEnd();
                HelpPanel.Markdown = MarkdownRegex.StripSlash(text);
            }
        }

        /// <summary>
        /// WPF raises Loaded each time the control joins the visual tree, so Enable can run more
        /// than once.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e) {
            Dirty.Flag.Enable();
        }
    }
}
