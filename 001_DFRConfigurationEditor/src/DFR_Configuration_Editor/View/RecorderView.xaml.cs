/*
 * Code-behind for the recorder settings view. The constructor fills the help panel from
 * helpRecorder.md through MarkdownRegex.StripSlash, and Loaded switches on dirty tracking. The
 * focus handlers work as a pair: they turn off undo and redo on the view model's information
 * object while a text box wired to them holds keyboard focus, and turn it back on when focus
 * leaves.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;

namespace DFR_Configuration_Editor.View {
    /// <summary>
    /// Interaction logic for RecorderView.xaml
    /// </summary>
    public partial class RecorderView : UserControl {
        public RecorderView() {
            // RecorderView
            InitializeComponent();

            using (StreamReader reader = new StreamReader(Application.GetResourceStream(new Uri(@"Resources/helpRecorder.md", UriKind.Relative)).Stream))
            {
                string text = reader.ReadToEnd();
                HelpPanel.Markdown = MarkdownRegex.StripSlash(text);
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e) {
            Dirty.Flag.Enable();
        }

        /// <summary>
        /// Requires DataContext to be a RecorderViewModel. LostKeyboardFocus must follow, or undo
        /// and redo stay off.
        /// </summary>
        private void textbox_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e) {
            (DataContext as RecorderViewModel).information.DisableUndoRedo();
        }

        /// <summary>
        /// Restores the undo and redo that the GotKeyboardFocus handler turned off.
        /// </summary>
        private void textbox_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e) {
            (DataContext as RecorderViewModel).information.EnableUndoRedo();
        }
    }
}
