/*
 * Drives the editable grid of analog input signals, with its help text, saved column layout,
 * clipboard shortcuts, bulk cell edits and right-click dialogs. On load it restores column order
 * and width from Metrics.Properties.AnalogsTable, and it writes the table back whenever a column
 * is resized or dragged. Most handlers act on every row in lvAnalogs.SelectedItems, not only the
 * clicked row, so a single edit or dialog result fans out across the selection. Trigger changes
 * for three-phase types span several rows: the phase C signal carries the real trigger and its A
 * and B partners in the same signal type and group are marked LINE. The trigger-info panel shows a
 * help title and text for whichever named control receives keyboard focus, and clears them when
 * focus leaves.
 */
namespace DFR_Configuration_Editor.View 
{
    using System;
    using System.Data;
    using System.Linq;
    using System.Windows;
    using System.Windows.Input;
    using System.Windows.Media;
    using System.Windows.Shapes;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.IO;
    using System.Windows.Documents;
    using System.Collections.Generic;
    using DFR_Configuration_Editor.ViewModel;
    using DFR_Configuration_Editor.Model;
    using static DFR_Configuration_Editor.Model.Analog;
    using MdXaml;
    using System.Text;

    /// <summary>
    /// Interaction logic for AnalogSignalView.xaml
    /// </summary>
    public partial class AnalogSignalView : UserControl
    {        
        /// <summary>
        /// Builds the XAML tree, then loads the analog-inputs help page from the application's
        /// resources and renders it as Markdown into HelpPanel.
        /// </summary>
        public AnalogSignalView()
        {
            InitializeComponent();
            // The resource is addressed by a relative pack URI, so the file must be compiled into
            // the application as a resource under Resources; the reader disposes the stream when
            // the block ends.
            using (StreamReader sr = new StreamReader(Application.GetResourceStream(new Uri("Resources/helpAnalogInputs.md", UriKind.Relative)).Stream))
            {
                Markdown markdown = new Markdown();
                string text = sr.ReadToEnd();
                // The Markdown text is transformed into a flow document, and its top-level blocks
                // are copied into a list before they are added to the help panel.
                List<System.Windows.Documents.Block> docBlocks = markdown.Transform(MarkdownRegex.StripSlash(text)).Blocks.ToList();
                HelpPanel.Blocks.AddRange(docBlocks);
            }
        }

        /// <summary>
        /// Stays true until UserControl_Loaded has applied the saved layout, so the width handler
        /// ignores size changes raised while columns are first laid out and cannot overwrite the
        /// saved metrics with default widths.
        /// </summary>
        private bool loading = true;
        /// <summary>
        /// Restores the saved column layout and then marks the view as loaded, which lets
        /// column-width events start saving again.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Each saved entry is matched to a live column by header text; entries with no
            // matching header are ignored.
            foreach (var header in Metrics.Properties.AnalogsTable)
            {
                // A saved display index at or beyond the current column count cannot be applied,
                // so that entry is skipped rather than assigned.
                if (header.DisplayIndex < lvAnalogs.Columns.Count)
                {
                    foreach (var column in lvAnalogs.Columns)
                    {
                        // Header is typed as object, so the static Equals is used to compare
                        // values: two header strings with the same text match even when they are
                        // different instances.
                        if (Equals(column.Header, header.Header))           // oddly enough 'column.Header == header.Header' doesn't work!
                        {
                            column.DisplayIndex = header.DisplayIndex;
                            column.Width = header.Width;
                            break;
                        }
                    }
                }
            }
            // The dirty flag is enabled only after the saved layout has been applied.
            Dirty.Flag.Enable();
            loading = false;
        }

        /// <summary>
        /// Rebuilds the saved layout from the live columns each time any column changes size, once
        /// loading has finished.
        /// </summary>
        private void lvAnalogs_ColumnWidthChanged(object sender, SizeChangedEventArgs e)
        {
            if (!loading)
            {
                // The table is cleared and refilled in Columns order, so it always holds exactly
                // one entry per current column and never piles up duplicates.
                Metrics.Properties.AnalogsTable.Clear();
                foreach (var column in lvAnalogs.Columns)
                {
                    Metrics.Properties.AnalogsTable.Add(column);
                }
            }
        }

        /// <summary>
        /// Saves the layout after a header is dragged to a new position; unlike the width handler
        /// it has no loading check, since a drag only comes from the user.
        /// </summary>
        private void lvAnalogs_ColumnHeaderDragCompleted(object sender, DragCompletedEventArgs e)
        {
            Metrics.Properties.AnalogsTable.Clear();
            foreach (var column in lvAnalogs.Columns)
            {
                Metrics.Properties.AnalogsTable.Add(column);
            }
        }

        /// <summary>
        /// Mirrors the grid selection into the view model's selected_signals list, replacing its
        /// contents each time so the list never keeps rows that are no longer selected.
        /// </summary>
        private void lvAnalogs_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // With no view model attached the selection is not copied anywhere.
            if (DataContext != null)            // used by Dialogs
            {
                (DataContext as AnalogSignalViewModel).selected_signals.Clear();
                (DataContext as AnalogSignalViewModel).selected_signals.AddRange(lvAnalogs.SelectedItems.OfType<AnalogSignal>());
            }
        }

        /// <summary>
        /// Gives the grid keyboard focus whenever it becomes visible, so the Ctrl+C and Ctrl+V
        /// handling in lvAnalogs_PreviewKeyDown receives keys without an extra click.
        /// </summary>
        private void lvAnalogs_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if ((bool)e.NewValue == true)
            {
                lvAnalogs.Focus();
            }
        }

        // needed to disable the undo/redo so the keyboard sees these
        // keystrokes in the textboxes properly
        private void textbox_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            // Undo and redo are turned off for every selected signal, not only the row being
            // edited, and lvAnalogs_LostKeyboardFocus turns them back on for the selection at that
            // time.
            foreach (var item in lvAnalogs.SelectedItems)
            {
                (item as AnalogSignal).DisableUndoRedo();
            }
        }

        /// <summary>
        /// Pairs with textbox_GotKeyboardFocus: undo and redo are enabled again on the selected
        /// signals once the text box gives up keyboard focus.
        /// </summary>
        private void textbox_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            foreach (var item in lvAnalogs.SelectedItems)
            {
                (item as AnalogSignal).EnableUndoRedo();
            }
        }

        /// <summary>
        /// Handles Ctrl+C and Ctrl+V for the Description, Graph Label and Graph Units columns so
        /// several rows can be copied or pasted as one block of lines.
        /// </summary>
        private void lvAnalogs_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // With nothing selected there are no rows to copy from or paste into.
            if (lvAnalogs.SelectedItems.Count == 0)
            {
                return;
            }

            // Keys typed inside an open cell editor are left to the text box, so ordinary copy and
            // paste within one cell still behave as usual.
            if (e.OriginalSource is TextBox)
            {
                return;
            }

            switch (e.Key)
            {
                // Ctrl+C writes one line per selected row, holding the value of the current
                // column's property, in SelectedItems order.
                case Key.C:
                    // lets you select multiple cells and copy all of them to the clipboard
                    if ((Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)))
                    {
                        StringBuilder sb = new StringBuilder();
                        // Headers are matched as exact strings, including the embedded newline of
                        // the two-line headers; a column with no header text gives null and
                        // matches no case.
                        string header = lvAnalogs.CurrentColumn?.Header as string;
                        // Only these three columns add text; for any other current column the
                        // builder stays empty.
                        switch (header)
                        {
                            case "Description":
                                foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                                {
                                    sb.AppendFormat("{0}{1}", signal.identifier, Environment.NewLine);
                                }
                                break;

                            case "Graph\nLabel":
                                foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                                {
                                    sb.AppendFormat("{0}{1}", signal.graph_label, Environment.NewLine);
                                }
                                break;

                            case "Graph\nUnits":
                                foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                                {
                                    sb.AppendFormat("{0}{1}", signal.graph_units, Environment.NewLine);
                                }
                                break;
                        }
                        // The clipboard is cleared and replaced and the key is marked handled, so
                        // the grid's own copy command does not also run.
                        Clipboard.Clear();
                        Clipboard.SetText(sb.ToString());
                        e.Handled = true;
                    }
                    break;

                // Ctrl+V spreads clipboard lines across rows of the current column, but only when
                // the clipboard holds text.
                case Key.V:
                    if ((Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)))
                        if (Clipboard.ContainsText())
                        {
                            int index = 0;
                            // Splitting on both CR and LF with empty entries removed drops blank
                            // lines, so "a\r\n\r\nb" gives two values, "a" and "b".
                            string[] strings = Clipboard.GetText().Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                            // A clipboard of only line breaks gives no values, and the paste stops
                            // without touching any row.
                            if (strings.Length == 0)
                            {
                                break;
                            }
                            string header = lvAnalogs.CurrentColumn?.Header as string;
                            switch (header)
                            {
                                case "Description":
                                    if (lvAnalogs.SelectedItems.Count > 1)
                                    {
                                        foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                                        {
                                            signal.identifier = strings[index++].Trim();
                                            if (index == strings.Length)
                                            {
                                                index = 0;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // With one row selected, each line goes to the selected
                                        // row and the selection then moves down one row, so three
                                        // lines fill that row and the two below it.
                                        foreach (var str in strings)
                                        {
                                            (lvAnalogs.SelectedItem as AnalogSignal).identifier = str.Trim();
                                            // Stops at the last row, so extra lines past the end
                                            // of the grid are dropped.
                                            if (lvAnalogs.SelectedIndex == lvAnalogs.Items.Count - 1)
                                            {
                                                break;
                                            }
                                            lvAnalogs.SelectedIndex++;
                                        }
                                        // Moves the grid's current cell to the row where the paste
                                        // stopped.
                                        lvAnalogs.CurrentItem = lvAnalogs.SelectedItem;
                                    }
                                    // Pasted values are assigned straight to the signal
                                    // properties, so the document is marked changed here; the key
                                    // is then marked handled so the grid's own paste does not run.
                                    Dirty.Flag.Set();
                                    e.Handled = true;
                                    break;

                                // Same two paste modes as Description, applied to graph_label;
                                // lines are trimmed but not shortened.
                                case "Graph\nLabel":
                                    if (lvAnalogs.SelectedItems.Count > 1)
                                    {
                                        foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                                        {
                                            signal.graph_label = strings[index++].Trim();
                                            if (index == strings.Length)
                                            {
                                                index = 0;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        foreach (var str in strings)
                                        {
                                            (lvAnalogs.SelectedItem as AnalogSignal).graph_label = str.Trim();
                                            if (lvAnalogs.SelectedIndex == lvAnalogs.Items.Count - 1)
                                            {
                                                break;
                                            }
                                            lvAnalogs.SelectedIndex++;
                                        }
                                        lvAnalogs.CurrentItem = lvAnalogs.SelectedItem;
                                    }
                                    Dirty.Flag.Set();
                                    e.Handled = true;
                                    break;

                                // Same two paste modes as Description, applied to graph_units.
                                case "Graph\nUnits":
                                    if (lvAnalogs.SelectedItems.Count > 1)
                                    {
                                        foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                                        {
                                            signal.graph_units = strings[index++].Trim();
                                            if (index == strings.Length)
                                            {
                                                index = 0;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        foreach (var str in strings)
                                        {
                                            (lvAnalogs.SelectedItem as AnalogSignal).graph_units = str.Trim();
                                            if (lvAnalogs.SelectedIndex == lvAnalogs.Items.Count - 1)
                                            {
                                                break;
                                            }
                                            lvAnalogs.SelectedIndex++;
                                        }
                                        lvAnalogs.CurrentItem = lvAnalogs.SelectedItem;
                                    }
                                    Dirty.Flag.Set();
                                    e.Handled = true;
                                    break;
                            }
                        }
                    // For any other current column the key is left unhandled and the grid
                    // processes it as normal.
                    break;
            }
        }

        /// <summary>
        /// Warns before a Description edit starts when any selected signal is in use by a CDC or
        /// PMU calculation; the edit itself is never cancelled.
        /// </summary>
        private void lvAnalogs_BeginningEdit(object sender, DataGridBeginningEditEventArgs e)
        {
            if (lvAnalogs.SelectedItems.Count < 1)
            {
                return;
            }

            // Only the Description column is checked; edits in every other column start without a
            // warning.
            if (!Equals(e.Column.Header, "Description"))
            {
                return;
            }

            bool calc = false;
            // The search stops at the first selected signal found in either output, so one warning
            // is shown however many signals match.
            foreach (AnalogSignal item in lvAnalogs.SelectedItems)
            {
                // is this in the CDC? If so, there's a bit of a problem
                if ((DataContext as AnalogSignalViewModel).IsCalcInCDC(item.channel_number))
                {
                    calc = true;
                    break;
                }
                // is this in the PMU? If so, there's a bit of a problem
                if ((DataContext as AnalogSignalViewModel).IsCalcInPMU(item.channel_number))
                {
                    calc = true;
                    break;
                }
            }
            if (calc)
            {
                MessageBox.Show("Caution, one or more signals are in the DDR output stream.", "Description Change", MessageBoxButton.OK, MessageBoxImage.Exclamation);
            }
        }

        /// <summary>
        /// Applies the text committed in one cell to the same property of every selected signal, so
        /// a single edit updates the whole selection.
        /// </summary>
        private void lvAnalogs_CellEditEnding(object sender, DataGridCellEditEndingEventArgs e)
        {
            // A cancelled edit (for example Escape) leaves every signal as it was.
            if (e.EditAction.Equals(DataGridEditAction.Cancel))
            {
                return;
            }
            if (lvAnalogs.SelectedItems.Count < 1)
            {
                return;
            }
            string description;
            string label;
            string units;
            string ratio;
            int shift;
            int group;
            char phase;
            int pair;
            string header = e.Column.Header as string;
            // Each case reads the editor as a TextBox, so these columns must use text editing
            // elements.
            switch (header)
            {
                case "Description":
                    description = (e.EditingElement as TextBox).Text;
                    // A trailing '#' numbers the description per signal: "Feeder#" on channels 7
                    // and 123 gives "Feeder07" and "Feeder123", because the 00 format pads to at
                    // least two digits.
                    if (description.EndsWith("#"))
                    {
                        // TrimEnd removes every trailing '#', so "Feeder##" also becomes "Feeder"
                        // before numbering.
                        description = description.TrimEnd(new char[] { '#' });
                        foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                        {
                            signal.identifier = String.Format("{0}{1:00}", description, signal.channel_number);
                        }
                    }
                    else if (description.EndsWith("*"))
                    {
                        description = description.TrimEnd(new char[] { '*' });
                        foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                        {
                            string desc = description + (signal.signalType == SignalType.CURRENT ? "I" : "V");
                            // phase is a char, so it is appended as a single character; a blank
                            // phase adds a space.
                            desc += signal.phase;
                            signal.identifier = desc;
                        }
                    }
                    else
                    {
                        // Without a marker suffix, every selected signal receives the same
                        // description text.
                        foreach (var item in lvAnalogs.SelectedItems)
                        {
                            (item as AnalogSignal).identifier = description;
                        }
                    }
                    break;

                case "Graph\nLabel":
                    label = (e.EditingElement as TextBox).Text;
                    // A trailing '#' numbers the label like the description, after cutting the
                    // prefix to six characters: "Transformer#" on channel 3 gives "Transf03".
                    if (label.EndsWith("#"))
                    {
                        label = label.TrimEnd(new char[] { '#' });
                        if (label.Length > 6)
                        {
                            label = label.Substring(0, 6);
                        }
                        foreach (AnalogSignal signal in lvAnalogs.SelectedItems)
                        {
                            signal.graph_label = String.Format("{0}{1:00}", label, signal.channel_number);

                        }
                    }
                    else
                    {
                        foreach (var item in lvAnalogs.SelectedItems)
                        {
                            (item as AnalogSignal).graph_label = label;
                        }
                    }
                    break;

                case "Graph\nUnits":
                    // Units are copied unchanged to every selected signal, with no marker
                    // handling.
                    units = (e.EditingElement as TextBox).Text;
                    foreach (var item in lvAnalogs.SelectedItems)
                    {
                        (item as AnalogSignal).graph_units = units;
                    }
                    break;

                case "CT/PT\nRatio":
                    // The ratio is stored as the raw text, with no parsing at this point.
                    ratio = (e.EditingElement as TextBox).Text;
                    foreach (var item in lvAnalogs.SelectedItems)
                    {
                        (item as AnalogSignal).ctpt_ratio = ratio;
                    }
                    break;

                case "Dec\nShift":
                    // TryParse sets the out value to 0 when the text is not a whole number, so
                    // "abc" or an empty cell sets the shift of every selected signal to 0.
                    int.TryParse((e.EditingElement as TextBox).Text, out shift);
                    foreach (var item in lvAnalogs.SelectedItems)
                    {
                        (item as AnalogSignal).decimal_shift = shift;
                    }

                    break;

                case "Group":
                    // As with the shift, text that does not parse sets the group to 0 on every
                    // selected signal.
                    int.TryParse((e.EditingElement as TextBox).Text, out group);
                    foreach (var item in lvAnalogs.SelectedItems)
                    {
                        (item as AnalogSignal).group = group;
                    }
                    break;

                case "Phase":
                    // Only the first character typed is kept: "ab" sets phase 'a', and empty text
                    // sets the null character.
                    phase = '\0';
                    if ((e.EditingElement as TextBox).Text.Length > 0)
                    {
                        phase = (e.EditingElement as TextBox).Text[0];
                    }
                    foreach (var item in lvAnalogs.SelectedItems)
                    {
                        (item as AnalogSignal).phase = phase;
                    }
                    break;

                case "IV Pair":
                    // Text that does not parse sets iv_pair to 0 on every selected signal.
                    int.TryParse((e.EditingElement as TextBox).Text, out pair);
                    foreach (var item in lvAnalogs.SelectedItems)
                    {
                        (item as AnalogSignal).iv_pair = pair;
                    }
                    break;
            }
        }

        /// <summary>
        /// Opens the editor for the right-clicked column, using dialogs or fixed rules, and applies
        /// the result to every selected signal.
        /// </summary>
        private void lvAnalogs_MouseRightClick(object sender, MouseButtonEventArgs e)
        {
            // A read-only grid is reported with a message rather than ignored.
            if (lvAnalogs.IsReadOnly)
            {
                MessageBox.Show("Close the Trigger Info pannel to edit analog signals.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                return;
            }

            // Walks up the visual tree from the clicked element to the cell that contains it; a
            // click on a header or empty space reaches the root without finding a cell and does
            // nothing.
            DependencyObject source = (DependencyObject)e.OriginalSource;
            while (source != null && !(source is DataGridCell))
            {
                source = VisualTreeHelper.GetParent(source);
            }
            if (source == null)
            {
                return;
            }

            DataGridCell cell = source as DataGridCell;
            AnalogSignal signal = cell.DataContext as AnalogSignal;

            // The dialog's top-left corner is set to the main window's centre point: a window at
            // Left 100 and Width 800 gives 500.
            var left = Application.Current.MainWindow.Left + Application.Current.MainWindow.Width / 2;
            var top = Application.Current.MainWindow.Top + Application.Current.MainWindow.Height / 2;
            string header = cell.Column.Header as string;
            // Columns without a case, and any column with no header text, fall to the default case
            // and do nothing.
            switch (header)
            {
                default:
                    break;

                case "Pri\nMax":
                case "Sec\nMax":
                    MessageBox.Show("This column is for your information only." + Environment.NewLine + "Its value is set through the calibration process.", "Read Only", MessageBoxButton.OK, MessageBoxImage.Information);
                    break;

                case "Signal Type":
                    // Answering No skips the change; only Yes goes on to the signal type dialog.
                    if (MessageBox.Show("Changing the signal type requires changes to the field wiring and possibly other signal parameters (e.g. CT/PT Ratio, Trigger Type, etc.)." + Environment.NewLine + Environment.NewLine + "Are you sure?",
                        "Warning", MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.No)
                    {
                        break;
                    }

                    var changeSignal = new Dialogs.SignalType(signal.signalType) { Left = left, Top = top };
                    var result = changeSignal.ShowDialog();
                    if (result == true)
                    {
                        // Each selected signal's trigger is set to OFF before its type changes, so
                        // no signal keeps a trigger type picked for its old type.
                        foreach (AnalogSignal item in lvAnalogs.SelectedItems)
                        {
                            item.trigger.triggerType = TriggerType.OFF;
                            item.signalType = changeSignal.signalType;
                        }
                    }
                    break;

                // Assigns a new group number to exactly three selected signals that share one
                // signal type.
                case "Group":
                    SignalType signal_type = (lvAnalogs.SelectedItems[0] as AnalogSignal).signalType;
                    if (lvAnalogs.SelectedItems.Count != 3)
                    {
                        MessageBox.Show("Must select exactly three signals to set group", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                    }
                    else if ((lvAnalogs.SelectedItems[1] as AnalogSignal).signalType != signal_type ||
                            (lvAnalogs.SelectedItems[2] as AnalogSignal).signalType != signal_type)
                    {
                        MessageBox.Show("All three signals must be the same type to set group", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                    }
                    else
                    {
                        // Gathers every signal of that type in the grid, the three selected ones
                        // included, so the new number avoids all groups in use.
                        List<AnalogSignal> signals = new List<AnalogSignal>();
                        foreach (AnalogSignal item in lvAnalogs.Items)
                        {
                            if (item.signalType == signal_type)
                            {
                                signals.Add(item);
                            }
                        }
                        // After sorting, the walk raises the candidate each time it meets it,
                        // which yields the smallest number from 1 up not yet used: groups 0, 1, 1,
                        // 2, 4 give 3.
                        signals.Sort((x, y) => x.group.CompareTo(y.group));
                        int group = 1;
                        foreach (var item in signals)
                        {
                            if (item.group == group)
                            {
                                ++group;
                            }
                        }
                        foreach (var item in lvAnalogs.SelectedItems)
                        {
                            (item as AnalogSignal).group = group;
                        }
                    }
                    break;

                case "Phase":
                    // Three selected signals whose clicked row has a blank phase are given A, B
                    // and C in selection order, with no dialog.
                    if (signal.phase == ' ' && lvAnalogs.SelectedItems.Count == 3)
                    {
                        char ch = 'A';
                        foreach (var item in lvAnalogs.SelectedItems)
                        {
                            (item as AnalogSignal).phase = ch++;
                        }
                        break;
                    }
                    // Otherwise the phase dialog opens on the clicked signal's phase, and the
                    // chosen phase is applied to the whole selection.
                    var changePhase = new Dialogs.Phase(signal.phase) { Left = left, Top = top };
                    result = changePhase.ShowDialog();
                    if (result == true)
                    {
                        foreach (var item in lvAnalogs.SelectedItems)
                        {
                            (item as AnalogSignal).phase = changePhase.phase;
                        }
                    }
                    break;

                case "Trigger Type":
                    // A LINE trigger belongs to the phase C signal of its group, so it is refused
                    // here and must be changed from that signal.
                    if (signal.trigger.triggerType == TriggerType.LINE)
                    {
                        MessageBox.Show("Cannot change a Line trigger type directly. Change the Phase C trigger type instead.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                        break;
                    }

                    var changeTrigger = new Dialogs.TriggerType(signal, lvAnalogs.SelectedItems) { Left = left, Top = top };
                    result = changeTrigger.ShowDialog();
                    if (result == true)
                    {
                        // Choosing a three-phase trigger type assigns it across the group through
                        // Set3PhaseTrigger instead of row by row.
                        if (changeTrigger.triggerType == TriggerType.AMPS_3 || changeTrigger.triggerType == TriggerType.VOLTS_3 || changeTrigger.triggerType == TriggerType.VOLTS_3X)
                        {
                            Set3PhaseTrigger(changeTrigger.triggerType);
                        }
                        else
                        {
                            bool skipped = false;
                            // Each selected signal is handled by its current trigger: LINE rows
                            // are left alone, three-phase rows go through Change3PhaseTrigger, and
                            // the rest take the new type only when SelectableTriggers lists it for
                            // their signal type.
                            foreach (AnalogSignal item in lvAnalogs.SelectedItems)
                            {
                                if (item.trigger.triggerType != TriggerType.LINE)
                                {
                                    if (item.trigger.triggerType == TriggerType.AMPS_3 || item.trigger.triggerType == TriggerType.VOLTS_3 || item.trigger.triggerType == TriggerType.VOLTS_3X)
                                    {
                                        if (!Change3PhaseTrigger(item, changeTrigger.triggerType))
                                        {
                                            skipped = true;
                                        }
                                    }
                                    else if (Analog.SelectableTriggers[item.signalType].Contains(changeTrigger.triggerType))
                                    {
                                        item.trigger.triggerType = changeTrigger.triggerType;
                                    }
                                    else
                                    {
                                        skipped = true;
                                    }
                                }
                            }
                            // One message covers every row that was not changed, whatever the
                            // reason.
                            if (skipped)
                            {
                                MessageBox.Show("Signals that cannot have this trigger type were skipped and are unchanged.", "Information", MessageBoxButton.OK, MessageBoxImage.Information);
                            }
                        }
                    }
                    break;
            }
            // Hands focus back to the grid after any message or dialog, so keyboard shortcuts keep
            // working.
            lvAnalogs.Focus();
        }

        /// <summary>
        /// Sets up a three-phase trigger on the selection: phase C receives the chosen type and
        /// phases A and B become LINE followers.
        /// </summary>
        private void Set3PhaseTrigger(TriggerType triggerType)
        {
            AnalogSignal signal = lvAnalogs.SelectedItem as AnalogSignal;
            // The group is taken from the selected signal: all signals of the same type and group
            // number, selected or not.
            var match = (lvAnalogs.ItemsSource as System.Collections.ObjectModel.ObservableCollection<AnalogSignal>).Where(x => x.signalType == signal.signalType && x.group == signal.group);
            // A group of more than four signals is refused before any trigger is changed.
            if (match.Count() > 4)
            {
                MessageBox.Show("There can be no more than four signals assigned to the " + Analog.SignalTypes[signal.signalType] + " Group.", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Error);
                return;
            }
            // A group of exactly four passes only when at least one of them has a blank phase.
            if (match.Count() == 4)
            {
                int phase_none = match.Where(x => x.phase == ' ').Count();
                if (phase_none == 0)
                {
                    MessageBox.Show("The fourth signal in an " + Analog.SignalTypes[signal.signalType] + " Group must be set to phase 'None'", "3-Phase Trigger Error", MessageBoxButton.OK, MessageBoxImage.Error);
                    return;
                }
            }

            // Only selected rows change; selected signals with any other phase keep their trigger,
            // and unselected group members are not touched.
            foreach (AnalogSignal item in lvAnalogs.SelectedItems)
            {
                if (item.phase == 'C')
                {
                    item.trigger.triggerType = triggerType;
                }
                else if (item.phase == 'A' || item.phase == 'B')
                {
                    item.trigger.triggerType = TriggerType.LINE;
                }
            }
        }

        /// <summary>
        /// Replaces a three-phase trigger on one signal, returning false with nothing changed when
        /// the new type is not selectable for its signal type.
        /// </summary>
        private bool Change3PhaseTrigger(AnalogSignal signal, TriggerType triggerType)
        {
            if (!Analog.SelectableTriggers[signal.signalType].Contains(triggerType))
            {
                return false;
            }
            // Every LINE trigger in the same type and group, across the whole grid, is turned OFF
            // first, so no A or B follower is left pointing at a phase C trigger that no longer
            // exists.
            foreach (AnalogSignal item in lvAnalogs.Items)
            {
                if (item.trigger.triggerType == TriggerType.LINE &&
                    item.signalType == signal.signalType &&
                    item.group == signal.group)
                {
                    item.trigger.triggerType = TriggerType.OFF;
                }
            }
            signal.trigger.triggerType = triggerType;
            return true;
        }

        /// <summary>
        /// Shows help in lblHelp and txtHelp for the trigger-info control about to receive keyboard
        /// focus, matched by the control's Name.
        /// </summary>
        private void TriggerInfo_PreviewGotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            // Named check boxes get their own help, and any other check box clears the help panel.
            if (e.NewFocus is CheckBox)
            {
                switch ((e.NewFocus as CheckBox).Name)
                {
                    case "trigger_enabled":
                        lblHelp.Text = "Trigger Enable/Disable";
                        txtHelp.Text = "Uncheck this box to force the operation limiter to zero. This disables the trigger." + "\n\n" + "Check this box to restore the operation limiter value and enable the trigger." + "\n\n" + "Note:\n" + "When importing an SCF/TCF, disabled triggers will have their Operation Limiters set to zero. In this case, when enabling the trigger, the Operation Limiter will be initialized to the default value specified in Preferences.";
                        break;

                    case "op_limit_force_max":
                        lblHelp.Text = "Operation Limiter Force Max";
                        txtHelp.Text = "Check this box to force the operation limiter to its maximum value. This effectively disables the operation limiter and enables the trigger." + "\n\n" + "Uncheck this box to edit the operation limiter value.";
                        txtHelp.Text += "\n\nNote:\n" + "When importing an SCF/TCF, operation limiters which were forced to max will have the maxiumum value, but their 'force to max' checkbox will be unchecked so the value may be edited.";
                        break;

                    default:
                        lblHelp.Text = "";
                        txtHelp.Text = "";
                        break;
                }
            }

            // Text boxes are matched by name as well; an unnamed or unlisted text box clears the
            // help panel.
            if (e.NewFocus is TextBox)
            {
                switch ((e.NewFocus as TextBox).Name)
                {
                    case "op_limit":
                        lblHelp.Text = "Operation Limiter";
                        txtHelp.Text = "This setting determines how long (in milliseconds) a channel can continuously trigger before it's temporarily disabled. Once this time limit is reached, the channel stops triggering until the triggering condition is no longer met." + "\n\n" + "While a channel is disabled, other channels can still trigger recordings. Belvatia Tech suggests setting this limit to a time shorter than the longest expected fault duration. To adjust the default value, go to the Edit menu, choose Preferences, and then select the General tab.";
                        txtHelp.Text += "\n\nNotes:\n" + "The trigger is disabled when the operation limiter is set to zero." + "\n" + "The operation limiter is disabled when its value is set to max.";
                        break;

                    case "dead_band_upper_limit":
                        lblHelp.Text = "Dead Band Upper Limit";
                        txtHelp.Text = "The Dead Band Upper Limit is the absolute value threshold.  Triggering will not be enabled when the input value is between the Dead Band Upper Limit value and zero volts.";
                        break;

                    case "delta_delay":
                        lblHelp.Text = "Rate of Change Delay (ms)";
                        txtHelp.Text = "This is a rate-of-change timer that specifies the length of time a value must continue to change at the specified percent/cycle before a trigger violation is declared.";
                        break;

                    case "delta_trigger":
                        lblHelp.Text = "Rate of Change Trigger (Percent/Cycle)";
                        txtHelp.Text = "The input's RMS value is calculated and the level is monitored for rate-of-change in percent, per-cycle.  Enter the percentage used to determine a violation.";
                        break;

                    case "hysteresis":
                        lblHelp.Text = "Hysteresis (ms)";
                        txtHelp.Text = "This time (in milliseconds) is used to eliminate unnecessary triggering due to chatter on analog input channels.  This sets the time delay before the reset of counters for triggering after an input comes out of violation.";
                        break;

                    case "neg_seq_delay":
                        lblHelp.Text = "Negative Sequence Delay (ms)";
                        txtHelp.Text = "This is the amount of time (in milliseconds) the Negative Sequence value must be continually in violation before a trigger is declared.";
                        break;

                    case "neg_seq_over_trigger":
                        lblHelp.Text = "Negative Sequence Over Trigger";
                        txtHelp.Text = "This is the threshold value a Negative Sequence trigger that must meet or exceeded to be considered a trigger violation.";
                        break;

                    case "over_delay":
                        lblHelp.Text = "Over Trigger Delay (ms)";
                        txtHelp.Text = "The time (in milliseconds) an input must remain in violation before a trigger is declared.";
                        break;

                    case "over_trigger":
                        lblHelp.Text = "Over Trigger";
                        txtHelp.Text = "This is the level at and above which a trigger violation occurs.";
                        break;

                    case "pos_seq_delay":
                        lblHelp.Text = "Positive Sequence Delay (ms)";
                        txtHelp.Text = "This is the amount of time (in milliseconds) the Positive Sequence value must be continually in violation before a trigger is declared.";
                        break;

                    case "pos_seq_over_trigger":
                        lblHelp.Text = "Positive Sequence Over Trigger";
                        txtHelp.Text = "This is the threshold value a Positive Sequence trigger that must meet or exceeded to be considered a trigger violation.";
                        break;

                    case "pos_seq_under_delay":
                        lblHelp.Text = "Positive Sequence Under Delay (ms)";
                        txtHelp.Text = "This is the amount of time (in milliseconds) the Positive Sequence value must be continually in violation before a trigger is declared.";
                        break;

                    case "pos_seq_under_trigger":
                        lblHelp.Text = "Positive Sequence Under Trigger";
                        txtHelp.Text = "This is the threshold value a Positive Sequence trigger that must be at or below to be considered a trigger violation.";
                        break;

                    case "reclose_holdoff":
                        lblHelp.Text = "Reclose Holdoff (ms)";
                        txtHelp.Text = "After the input comes out of deadband, this is the amount of time (in millieseconds) to delay before the value of the input can issue a trigger violation.";
                        break;

                    case "under_delay":
                        lblHelp.Text = "Under Trigger Delay (ms)";
                        txtHelp.Text = "The time (in milliseconds) the input value can be below the low voltage threshold before a trigger violation is declared.";
                        break;

                    case "under_trigger":
                        lblHelp.Text = "Under Trigger";
                        txtHelp.Text = "This is the level at and below which a trigger vioaltion occurs.  The range for an Under Trigger is below this value and the Deadband.";
                        break;

                    case "v_smoothing_tc":
                        lblHelp.Text = "Voltage Smoothing Time Constant";
                        txtHelp.Text = "This is the time factor constant used as a multiplier for averaging in trigger calculations.";
                        break;

                    case "zero_seq_delay":
                        lblHelp.Text = "Zero Sequence Delay (ms)";
                        txtHelp.Text = "This is the amount of time (in milliseconds) the Zero Sequence value must be continually in violation before a trigger is declared.";
                        break;

                    case "zero_seq_over_trigger":
                        lblHelp.Text = "Zero Sequence Over Trigger";
                        txtHelp.Text = "This is the threshold value a Zero Sequence trigger that must meet or exceeded to be considered a trigger violation.";
                        break;

                    default:
                        lblHelp.Text = "";
                        txtHelp.Text = "";
                        break;
                }
            }
        }

        /// <summary>
        /// Clears the help whenever a control in the trigger-info panel loses focus; when focus
        /// moves to another listed control, the got-focus handler then shows that control's help.
        /// </summary>
        private void TriggerInfo_PreviewLostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            lblHelp.Text = "";
            txtHelp.Text = "";
        }
    }
}
