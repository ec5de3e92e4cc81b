/*
 * Shows Markdown help for memory settings and calls Dirty.Flag.Enable once loaded. Undo/redo on
 * the view model's memory object is turned off for as long as a slider holds mouse capture.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using MdXaml;

namespace DFR_Configuration_Editor.View
{
    /// <summary>
    /// Interaction logic for MemoryView.xaml
    /// </summary>
    public partial class MemoryView : UserControl
    {
        public MemoryView()
        {
            InitializeComponent();

            Uri resourceLocater = new Uri("Resources/helpMemory.md", UriKind.Relative);
            using (StreamReader sr = new StreamReader(Application.GetResourceStream(resourceLocater).Stream))
            {
                string content = sr.ReadToEnd();
                HelpPanel.Markdown = MarkdownRegex.StripSlash(content);
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            Dirty.Flag.Enable();
        }

        /// <summary>
        /// Capture begins when a slider drag starts. Undo/redo on memory stays off until capture is
        /// released.
        /// </summary>
        private void Slider_GotMouseCapture(object sender, MouseEventArgs e)
        {
            (DataContext as MemoryViewModel).memory.DisableUndoRedo();
        }

        /// <summary>
        /// This must pair with Slider_GotMouseCapture, so that releasing the slider turns undo/redo
        /// back on.
        /// </summary>
        private void Slider_LostMouseCapture(object sender, MouseEventArgs e)
        {
            (DataContext as MemoryViewModel).memory.EnableUndoRedo();
        }
    }
}
