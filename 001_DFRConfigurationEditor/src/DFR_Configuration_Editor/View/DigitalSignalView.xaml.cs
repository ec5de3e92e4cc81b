/*
 * Code-behind for a grid of digital signals. It loads Markdown help text, restores and saves the
 * grid's column layout through Metrics.Properties.DigitalsTable, and adds bulk editing on top of
 * the DataGrid. Ctrl+C/Ctrl+V copy and paste text of the current column for the selected rows. A
 * trailing '#' in Description or Graph Label numbers rows by channel. Right-click dialogs apply
 * one value to all selected rows. The loading field stops layout saving until UserControl_Loaded
 * has restored the stored layout.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using DFR_Configuration_Editor.Dialogs;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using MdXaml;

namespace DFR_Configuration_Editor.View
{
    /// <summary>
    /// Interaction logic for DigitalSignalView.xaml
    /// </summary>
    public partial class DigitalSignalView : UserControl
    {
        /// <summary>
        /// Stays true until UserControl_Loaded has copied the stored layout onto the columns. Width
        /// changes fired by the first layout pass are then ignored, so they cannot replace the
        /// saved layout with default widths.
        /// </summary>
        private bool loading = true;
        public DigitalSignalView()
        {
            InitializeComponent();

            // Reads the embedded help resource and passes it through MarkdownRegex.StripSlash.
            // MdXaml turns it into FlowDocument blocks, which are appended to HelpPanel.
            Uri resourceLocater = new Uri("Resources/helpDigitalInputs.md", UriKind.Relative);
            using (StreamReader sr = new StreamReader(Application.GetResourceStream(resourceLocater).Stream))
            {
                Markdown mdMarkdown = new Markdown();
                string content = sr.ReadToEnd();
                List<Block> blocks = mdMarkdown.Transform(MarkdownRegex.StripSlash(content)).Blocks.ToList();
                HelpPanel.Blocks.AddRange(blocks);
            }
            
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Stored columns are matched to live columns by header text. Stored entries with no
            // matching header are ignored, and live columns with no stored entry keep their XAML
            // order and width.
            foreach (DataGridColumn col in Metrics.Properties.DigitalsTable)
            {
                foreach (DataGridColumn t in lvDigitals.Columns)
                {
                    if (Equals(t.Header, col.Header))
                    {
                        t.DisplayIndex = col.DisplayIndex;
                        t.Width = col.Width;
                        break;
                    }
                }
            }
            Dirty.Flag.Enable();
            loading = false;
        }

        private void lvDigitals_ColumnWidthChanged(object sender, SizeChangedEventArgs e)
        {
            if (loading)
                return;
            // Replaces the whole stored layout with the current columns, so it always mirrors
            // every column in the grid.
            Metrics.Properties.DigitalsTable.Clear();
            foreach (DataGridColumn el in lvDigitals.Columns)
            {
                Metrics.Properties.DigitalsTable.Add(el);
            }
        }

        /// <summary>
        /// Saves the layout after a column is dragged to a new position. Unlike the width handler,
        /// it does not check the loading flag.
        /// </summary>
        private void lvDigitals_ColumnHeaderDragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e)
        {
            Metrics.Properties.DigitalsTable.Clear();
            foreach (DataGridColumn el in lvDigitals.Columns)
            {
                Metrics.Properties.DigitalsTable.Add(el);
            }
        }

        private void lvDigitals_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // Moves keyboard focus to the grid each time it becomes visible, so the Ctrl+C and
            // Ctrl+V handling below receives keys without a click first.
            if ((bool)e.NewValue == true)
            {
                lvDigitals.Focus();
            }
        }

        private void lvDigitals_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Copy and paste act only on selected rows. With no selection the key passes through
            // untouched.
            if (lvDigitals.SelectedItems.Count == 0)
            {
                return;
            }

            // While a cell is being edited in a TextBox, the TextBox keeps its own copy and paste.
            if (e.OriginalSource is TextBox)
            {
                return;
            }

            switch (e.Key)
            {
                case Key.C:
                    if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                    {
                        StringBuilder sb = new StringBuilder();
                        // The cases are chosen by header text, which holds a literal newline for
                        // two-line headers. A header renamed in XAML must also be renamed here and
                        // in the paste, edit and right-click switches.
                        switch (lvDigitals.CurrentColumn?.Header as string)
                        {
                            case "Description":
                                // Writes one line per selected row, in the order of SelectedItems.
                                foreach (DigitalSignal item in lvDigitals.SelectedItems)
                                {
                                    sb.AppendFormat("{0}{1}", item.identifier, Environment.NewLine);
                                }
                                break;

                            case "Graph\nLabel":
                                foreach (DigitalSignal item in lvDigitals.SelectedItems)
                                {
                                    sb.AppendFormat("{0}{1}", item.graph_label, Environment.NewLine);
                                }
                                break;

                            case "Group\nDescription":
                                // Group columns copy only the primary SelectedItem's group value,
                                // even when several rows are selected.
                                sb.AppendFormat("{0}{1}", (lvDigitals.SelectedItem as DigitalSignal).digital_group.identifier, Environment.NewLine);
                                break;

                            case "Group\nLabel":
                                sb.AppendFormat("{0}{1}", (lvDigitals.SelectedItem as DigitalSignal).digital_group.graph_label, Environment.NewLine);
                                break;
                        }

                        Clipboard.Clear();
                        Clipboard.SetText(sb.ToString());
                        e.Handled = true;
                    }
                    break;

                case Key.V:
                    if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                    {
                        if (Clipboard.ContainsText())
                        {
                            int index = 0;
                            // Splitting on both CR and LF with RemoveEmptyEntries drops blank
                            // lines. For example, "A\r\n\r\nB\r\n" becomes ["A", "B"].
                            string[] clips = Clipboard.GetText().Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                            if (clips.Length == 0)
                            {
                                break;
                            }
                            switch (lvDigitals.CurrentColumn?.Header as string)
                            {
                                case "Description":
                                    // With several rows selected, clips are handed out in turn and
                                    // wrap around. Three selected rows and two clips give A, B, A.
                                    if (lvDigitals.SelectedItems.Count > 1)
                                    {
                                        foreach (DigitalSignal digital in lvDigitals.SelectedItems)
                                        {
                                            digital.identifier = clips[index++].Trim();
                                            if (index == clips.Length)
                                            {
                                                index = 0;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // With one row selected, each clip fills the selected row
                                        // and then moves the selection down. Starting at row 5
                                        // with three clips, rows 5 to 7 are filled and the
                                        // selection ends on row 8. Clips left over at the last row
                                        // are dropped.
                                        foreach (string clip in clips)
                                        {
                                            (lvDigitals.SelectedItem as DigitalSignal).identifier = clip.Trim();
                                            if (lvDigitals.SelectedIndex == lvDigitals.Items.Count - 1) break;
                                            lvDigitals.SelectedIndex++;
                                        }
                                        // Moves the grid's current cell to the row the selection
                                        // ended on.
                                        lvDigitals.CurrentItem = lvDigitals.SelectedItem;
                                    }
                                    Dirty.Flag.Set();
                                    e.Handled = true;
                                    break;

                                case "Graph\nLabel":
                                    if (lvDigitals.SelectedItems.Count > 1)
                                    {
                                        foreach (DigitalSignal digital in lvDigitals.SelectedItems)
                                        {
                                            digital.graph_label = clips[index++].Trim();
                                            if (index == clips.Length)
                                            {
                                                index = 0;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        foreach (string clip in clips)
                                        {
                                            (lvDigitals.SelectedItem as DigitalSignal).graph_label = clip.Trim();
                                            if (lvDigitals.SelectedIndex == lvDigitals.Items.Count - 1) break;
                                            lvDigitals.SelectedIndex++;
                                        }
                                        lvDigitals.CurrentItem = lvDigitals.SelectedItem;
                                    }
                                    Dirty.Flag.Set();
                                    e.Handled = true;
                                    break;

                                case "Group\nDescription":
                                    (lvDigitals.SelectedItem as DigitalSignal).digital_group.identifier = clips[0].Trim();
                                    Dirty.Flag.Set();
                                    e.Handled = true;
                                    break;

                                case "Group\nLabel":
                                    (lvDigitals.SelectedItem as DigitalSignal).digital_group.graph_label = clips[0].Trim();
                                    Dirty.Flag.Set();
                                    e.Handled = true;
                                    break;
                            }
                        }
                    }
                    break;
            }
        }

        private void lvDigitals_PreparingCellForEdit(object sender, DataGridPreparingCellForEditEventArgs e)
        {
            // The cast assumes every column header is a string.
            string clip = (string)e.Column.Header;
            // For these two columns, the selection is replaced by all rows whose digital_group has
            // the same group_number as the edited row.
            if (clip.Equals("Operation\nLimiter (ms)") || clip.Equals("While Abn\nDelay (ms)"))
            {
                lvDigitals.SelectedItems.Clear();
                int group = (e.Row.DataContext as DigitalSignal).digital_group.group_number;
                foreach (var item in lvDigitals.Items)
                {
                    if ((item as DigitalSignal).digital_group.group_number == group)
                        lvDigitals.SelectedItems.Add(item);
                }
            }
        }

        private void lvDigitals_CellEditEnding(object sender, DataGridCellEditEndingEventArgs e)
        {
            if (e.EditAction.Equals(DataGridEditAction.Cancel))
                return;
            // The edit is applied to every selected row, not only the row being edited.
            if (lvDigitals.SelectedItems.Count < 1)        
                return;

            string str;
            string current = e.Column.Header as string;

            switch (current)
            {
                case "Description":
                    str = (e.EditingElement as TextBox).Text;
                    // TrimEnd removes every trailing '#', so "Breaker##" becomes "Breaker". The
                    // {1:00} format pads the channel to at least two digits: channel 7 gives
                    // "Breaker07" and channel 123 gives "Breaker123".
                    if (str.EndsWith("#"))
                    {
                        str = str.TrimEnd('#');
                        foreach (DigitalSignal digital in lvDigitals.SelectedItems)
                        {
                            digital.identifier = string.Format("{0}{1:00}", str, digital.channel_number);
                        }
                    }
                    else
                    {
                        foreach (object digital in lvDigitals.SelectedItems)
                        {
                            (digital as DigitalSignal).identifier = str;
                        }
                    }
                    break;

                case "Graph\nLabel":
                    str = (e.EditingElement as TextBox).Text;
                    if (str.EndsWith("#"))
                    {
                        str = str.TrimEnd('#');
                        // The prefix is cut to six characters before the channel is added.
                        // "Feeder1#" on channel 7 becomes "Feeder07".
                        if (str.Length > 6)
                        {
                            str = str.Substring(0, 6);
                        }
                        foreach (DigitalSignal digital in lvDigitals.SelectedItems)
                        {
                           digital.graph_label = string.Format("{0}{1:00}", str, digital.channel_number);
                        }
                    }
                    else
                    {
                        foreach (object digital in lvDigitals.SelectedItems)
                        {
                            (digital as DigitalSignal).graph_label = str;
                        }
                    }
                    break;
            }
        }

        private void lvDigitals_MouseRightClick(object sender, MouseButtonEventArgs e)
        {
            if (lvDigitals.IsReadOnly)
                return;
            DependencyObject obj = (DependencyObject)e.OriginalSource;

            // Walks up the visual tree from the clicked element until it reaches a DataGridCell. A
            // click on a header or empty space finds none and returns.
            while (obj != null && !(obj is DataGridCell))
            {
                obj = VisualTreeHelper.GetParent(obj);
            }
            if (obj == null)
            {
                return;
            }

            DataGridCell cell = obj as DataGridCell;
            // Places the dialog's top-left corner at the centre of the main window.
            double left = Application.Current.MainWindow.Left + Application.Current.MainWindow.Width / 2.0;
            double top = Application.Current.MainWindow.Top + Application.Current.MainWindow.Height / 2.0;

            switch (cell.Column.Header as string)
            {
                case "Normal State":
                    // The dialog starts with the clicked row's value. On OK, the chosen value goes
                    // to all selected rows, which may not include the clicked row.
                    NormalState normal = new NormalState((cell.DataContext as DigitalSignal).normalState);
                    normal.Left = left;
                    normal.Top = top;
                    bool? test = normal.ShowDialog();
                    if (test == true)
                    {
                        foreach (DigitalSignal digital in lvDigitals.SelectedItems)
                        {
                            digital.normalState = normal.normalState;
                        }
                    }
                    break;

                case "Trigger Type":
                    EventType type = new EventType((cell.DataContext as DigitalSignal).eventType);
                    type.Left = left;
                    type.Top = top;
                    test = type.ShowDialog();
                    if (test == true)
                    {
                        foreach (DigitalSignal digital in lvDigitals.SelectedItems)
                        {
                            digital.eventType = type.eventType;
                        }
                    }
                    break;
            }
            lvDigitals.Focus();
        }

        private void IRIGB_Changed(object sender, RoutedEventArgs e)
        {
            // The Dirty.Flag.Disable and Enable calls wrap the RefreshIRIGB call made on each row.
            Dirty.Flag.Disable();
            foreach (DigitalSignal digital in lvDigitals.Items)
            {
                digital.RefreshIRIGB();
            }
            Dirty.Flag.Enable();
        }

        private void textbox_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            // A Tag of "Group" means the box edits the selected signal's digital_group. Any other
            // tag means it edits the selected rows.
            if (Equals((sender as TextBox).Tag, "Group"))
            {
                (this.DataContext as DigitalSignalViewModel).selected_signal.digital_group.DisableUndoRedo();
            }
            else
            {
                // Undo/redo stays off on these rows while the box has keyboard focus.
                foreach (DigitalSignal digital in lvDigitals.SelectedItems)
                {
                    digital.DisableUndoRedo();
                }
            }
        }

        private void textbox_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            // This must mirror textbox_GotKeyboardFocus. It re-enables undo/redo on whatever rows
            // are selected when focus leaves.
            if (Equals((sender as TextBox).Tag, "Group"))
            {
                (this.DataContext as DigitalSignalViewModel).selected_signal.digital_group.EnableUndoRedo();
            }
            else
            {
                foreach (DigitalSignal digital in lvDigitals.SelectedItems)
                {
                    digital.EnableUndoRedo();
                }
            }
        }
    }
}
