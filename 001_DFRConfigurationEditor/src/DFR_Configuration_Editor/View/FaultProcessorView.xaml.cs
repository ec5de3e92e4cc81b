/*
 * Shows help text loaded from an embedded Markdown resource and calls Dirty.Flag.Enable once the
 * control has loaded.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using MdXaml;
using System.IO;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;

namespace DFR_Configuration_Editor.View
{
    /// <summary>
    /// Interaction logic for FaultProcessorView.xaml
    /// </summary>
    public partial class FaultProcessorView : UserControl
    {
        public FaultProcessorView()
        {
            InitializeComponent();

            Uri resourceLocater = new Uri("Resources/helpFrequencyTrigger.md", UriKind.Relative);
            using (StreamReader sr = new StreamReader(Application.GetResourceStream(resourceLocater).Stream))
            {
                string content = sr.ReadToEnd();
                // The stripped Markdown text is set on HelpPanel.Markdown, and HelpPanel renders
                // it.
                HelpPanel.Markdown = MarkdownRegex.StripSlash(content);
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            Dirty.Flag.Enable();
        }
    }
}
