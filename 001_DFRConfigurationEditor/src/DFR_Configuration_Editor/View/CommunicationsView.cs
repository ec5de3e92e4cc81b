using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MdXaml;

using DFR_Configuration_Editor.ViewModel;

namespace DFR_Configuration_Editor.View
{
    /// <summary>
    /// Interaction logic for CommunicationsView.xaml
    /// </summary>
    public partial class CommunicationsView : UserControl
    {
        public CommunicationsView()
        {
            InitializeComponent();

            using (var str = new StreamReader(App.GetResourceStream(new Uri("Resources/helpCommunications.md", UriKind.Relative)).Stream))
            {
                string help = str.ReadToEnd();
                // The help is loaded at construction, so it is ready before the view is shown.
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
            // Enabled after load so that initial bindings do not set the dirty flag.
            Dirty.Flag.Enable();
        }

        /// <summary>
        /// Workaround handling of undo/redo command bindings within text boxes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textbox_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            (DataContext as CommunicationsViewModel).communications.DisableUndoRedo();
        }

        /// <summary>
        /// Workaround handling of undo/redo command bindings outside text boxes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textbox_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            (DataContext as CommunicationsViewModel).communications.EnableUndoRedo();
        }

    }
}
