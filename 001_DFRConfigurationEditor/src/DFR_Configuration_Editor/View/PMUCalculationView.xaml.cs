/*
 * Code-behind for a view that shows PMU calculations and PMU digital events in two DataGrids next
 * to a markdown help panel. On load it restores each grid's saved column order and widths from the
 * Properties tables, then moves the items listed in lvSelectedCalcs and lvSelectedEvents into the
 * grids' selections and clears the view model's matching lists. The resize and drag handlers write
 * the current columns back to those tables, and the loading flag stops resizes during startup from
 * overwriting them. One PreviewKeyDown handler gives both grids Ctrl-C and Ctrl-V on the
 * Description column, and blocks Delete for a phasor that still has a frequency calculation. The
 * cell-edit handler applies a new description to every selected calculation.
 */
using System;
using System.IO;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.Model.Extensions;
using DFR_Configuration_Editor.ViewModel;
using static DFR_Configuration_Editor.ViewModel.Metrics;

namespace DFR_Configuration_Editor.View {
    /// <summary>
    /// Interaction logic for PMUCalculationView.xaml
    /// </summary>
    public partial class PMUCalculationView : UserControl {
        /// <summary>
        /// Stays true until UserControl_Loaded has finished, so the width-changed handlers ignore
        /// resizes that happen while the saved layout is being applied. The drag-completed handlers
        /// do not check it.
        /// </summary>
        private bool loading = true;

        public PMUCalculationView() {
            InitializeComponent();

            // The help text is read in full from the application resource and passed through
            // MarkdownRegex.StripSlash before it reaches the panel. The using statement closes the
            // reader and the stream.
            using (StreamReader reader = new StreamReader(Application.GetResourceStream(new Uri(@"Resources/helpPMUCalculations.md", UriKind.Relative)).Stream))
            {
                string text = reader.ReadToEnd();
                HelpPanel.Markdown = MarkdownRegex.StripSlash(text);
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e) {
            // Saved columns are matched to live columns by header with object.Equals, and the
            // break stops at the first match. A saved header with no live column is skipped. A
            // live column with no saved entry keeps its XAML order and width.
            foreach (DataGridColumn column in Properties.PMUCalcsTable) {
                foreach (DataGridColumn dataGridColumn in lvPMUCalcs.Columns) {
                    if (object.Equals(dataGridColumn.Header, column.Header)) {
                        dataGridColumn.DisplayIndex = column.DisplayIndex;
                        dataGridColumn.Width = column.Width;
                        break; ;
                    }
                }
            }

            foreach (DataGridColumn column in Properties.PMUEventsTable) {
                foreach (DataGridColumn dataGridColumn in lvPMUEvents.Columns) {
                    if (object.Equals(dataGridColumn.Header, column.Header)) {
                        dataGridColumn.DisplayIndex = column.DisplayIndex;
                        dataGridColumn.Width = column.Width;
                        break; ;
                    }
                }
            }

            // Null entries are skipped. The view model list is cleared only after its items have
            // been copied into the grid selection.
            foreach (object obj in lvSelectedCalcs.Items) {
                if (obj != null) {
                    lvPMUCalcs.SelectedItems.Add(obj);
                }
            }
            (DataContext as PMUCalculationViewModel).SelectedCalculations.Clear();

            foreach (object obj in lvSelectedEvents.Items) {
                if (obj != null) {
                    // The as cast adds null for any item that is not a PMUDigitalEvent.
                    lvPMUEvents.SelectedItems.Add(obj as PMUDigitalEvent);
                }
            }
            (DataContext as PMUCalculationViewModel).SelectedEvents.Clear();

            // When both grids have a selection, the calculations grid takes the focus.
            if (lvPMUCalcs.SelectedItems.Count > 0) {
                lvPMUCalcs.Focus();
            }
            else if (lvPMUEvents.SelectedItems.Count > 0) {
                lvPMUEvents.Focus();
            }

            // Dirty tracking is switched on only after the layout restore and reselection above.
            // loading is cleared last, so later width changes are saved.
            Dirty.Flag.Enable();
            loading = false;
        }

        private void lvPMUCalcs_ColumnWidthChanged(object sender, SizeChangedEventArgs e) {
            if (!loading) {
                // The table is rebuilt from the live column objects in Columns order. Their
                // on-screen order is carried by each column's DisplayIndex, which
                // UserControl_Loaded reads back.
                Properties.PMUCalcsTable.Clear();
                foreach (DataGridColumn column in lvPMUCalcs.Columns) {
                    Properties.PMUCalcsTable.Add(column);
                }
            }
        }

        /// <summary>
        /// Runs even while loading is true, because a header drag can only come from the user.
        /// </summary>
        private void lvPMUCalcs_ColumnHeaderDragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e) {
            Properties.PMUCalcsTable.Clear();
            foreach (DataGridColumn column in lvPMUCalcs.Columns) {
                Properties.PMUCalcsTable.Add(column);
            }
        }

        private void lvPMUEvents_ColumnWidthChanged(object sender, SizeChangedEventArgs e) {
            if (!loading) {
                Properties.PMUEventsTable.Clear();
                foreach (DataGridColumn column in lvPMUEvents.Columns) {
                    Properties.PMUEventsTable.Add(column);
                }
            }
        }

        private void lvPMUEvents_ColumnHeaderDragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e) {
            Properties.PMUEventsTable.Clear();
            foreach (DataGridColumn column in lvPMUEvents.Columns) {
                Properties.PMUEventsTable.Add(column);
            }
        }

        /// <summary>
        /// Shared by both grids. Each block runs only for the grid that holds keyboard focus.
        /// </summary>
        private void lvPMU_PreviewKeyDown(object sender, KeyEventArgs e) {
            if (e.OriginalSource is System.Windows.Controls.TextBox) {
                // KeyDown coming from one of the DataGrid TextBoxes
                return;
            }

            // With nothing selected this returns from the whole handler, so the key goes to the
            // grid unchanged.
            if (lvPMUCalcs.IsKeyboardFocusWithin) {
                if (lvPMUCalcs.SelectedItems.Count == 0) { return; }
                switch (e.Key) {
                    case Key.C:     // Detect Ctrl-C, copy contents to clipboard
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) {
                            StringBuilder clipBoardContents = new StringBuilder();
                            // Rows picked by their headers leave no current cell: then there is no
                            // column, and nothing is copied, as for a column other than Description.
                            string columnHeader = lvPMUCalcs.CurrentColumn?.Header as string;
                            switch (columnHeader) {
                                case "Description":
                                    foreach (PMUCalculation row in lvPMUCalcs.SelectedItems) {
                                        clipBoardContents.AppendFormat("{0}{1}", row.description, Environment.NewLine);
                                    }
                                    break;

                                default:
                                    break;
                            }
                            // For any column other than Description, the clipboard is still
                            // replaced with empty text and the key is marked handled.
                            Clipboard.Clear();
                            Clipboard.SetText(clipBoardContents.ToString());
                            e.Handled = true;
                        }
                        break;

                    case Key.V:     // Detect Ctrl-V, paste clipboard into DataGrid entries
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) {
                            if (Clipboard.ContainsText()) {
                                int i = 0;
                                // Splitting on both CR and LF with RemoveEmptyEntries drops blank
                                // lines and the empty piece between CR and LF. For example,
                                // "A\r\n\r\nB" becomes ["A","B"].
                                string[] lines = Clipboard.GetText().Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                                string columnHeader = lvPMUCalcs.CurrentColumn?.Header as string;
                                switch (columnHeader) {
                                    case "Description":
                                        // Clipboard text made only of line breaks leaves no lines,
                                        // so nothing changes and the key is not handled.
                                        if (lines.Length == 0) { break; }
                                        // With several rows selected, lines are given out in
                                        // selection order and wrap back to the first line. Three
                                        // lines over five rows give A, B, C, A, B. Lines beyond
                                        // the row count are ignored.
                                        if (lvPMUCalcs.SelectedItems.Count > 1) {
                                            foreach (PMUCalculation row in lvPMUCalcs.SelectedItems) {
                                                row.description = lines[i++].Trim();
                                                if (i == lines.Length) { i = 0; }
                                            }
                                        }
                                        else {
                                            // With one row selected, each line fills the selected
                                            // row and then moves the selection down one row. The
                                            // loop stops at the last row. Three lines pasted at
                                            // index 7 of 10 rows fill rows 7, 8 and 9.
                                            foreach (string line in lines) {
                                                (lvPMUCalcs.SelectedItem as PMUCalculation).description = line.Trim();
                                                if (lvPMUCalcs.SelectedIndex == lvPMUCalcs.Items.Count - 1) {
                                                    break;
                                                }
                                                else {
                                                    ++lvPMUCalcs.SelectedIndex;
                                                }
                                            }
                                            // Makes the current cell follow the selection, which
                                            // the loop above has moved.
                                            lvPMUCalcs.CurrentItem = lvPMUCalcs.SelectedItem;
                                        }
                                        Dirty.Flag.Set();
                                        e.Handled = true;
                                        break;

                                    default:
                                        break;
                                }
                            }
                        }
                        break;

                    // Only a phasor is checked. Deletion is refused if an unselected frequency
                    // calculation on the same channel_number would be left behind. A frequency
                    // selected together with its phasor lets the delete go ahead. Marking the key
                    // handled keeps the grid from deleting any rows.
                    case Key.Delete:    // Detect Delete key, delete the selected items
                        foreach (PMUCalculation calculation in lvPMUCalcs.SelectedItems) {
                            if (calculation.calc == PMU.Calc.phasor) {
                                foreach (PMUCalculation testcalc in lvPMUCalcs.Items) {
                                    if (testcalc.channel_number == calculation.channel_number && testcalc.calc == PMU.Calc.frequency && !lvPMUCalcs.SelectedItems.Contains(testcalc)) {
                                        MessageBox.Show("Cannot delete a Phasor when a dependent Frequency is present. Delete Frequency calculation(s) first.\n\nNothing changed.",
                                            "Delete PMU Calculation", MessageBoxButton.OK, MessageBoxImage.Warning);
                                        e.Handled = true;
                                        return;
                                    }
                                }
                            }
                        }
                        // With no conflict the key is left unhandled, so the grid's own Delete
                        // removes the selected rows.
                        break;

                    default:
                        break;
                }
            }

            // Works like the calculation grid for copy and paste, but on PMUDigitalEvent rows.
            // There is no Delete case, so Delete goes to the grid without a check.
            if (lvPMUEvents.IsKeyboardFocusWithin) {
                if (lvPMUEvents.SelectedItems.Count == 0) { return; }
                switch (e.Key) {
                    case Key.C:     // Detect Ctrl-C, copy contents to clipboard
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) {
                            StringBuilder clipBoardContents = new StringBuilder();
                            string columnHeader = lvPMUEvents.CurrentColumn?.Header as string;
                            switch (columnHeader) {
                                case "Description":
                                    foreach (PMUDigitalEvent row in lvPMUEvents.SelectedItems) {
                                        clipBoardContents.AppendFormat("{0}{1}", row.description, Environment.NewLine);
                                    }
                                    break;

                                default:
                                    break;
                            }
                            Clipboard.Clear();
                            Clipboard.SetText(clipBoardContents.ToString());
                            e.Handled = true;
                        }
                        break;

                    case Key.V:     // Detect Ctrl-V, paste clipboard into DataGrid entries
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) {
                            if (Clipboard.ContainsText()) {
                                int i = 0;
                                string[] lines = Clipboard.GetText().Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                                string columnHeader = lvPMUEvents.CurrentColumn?.Header as string;
                                switch (columnHeader) {
                                    case "Description":
                                        // As above, clipboard text made only of line breaks
                                        // changes nothing and leaves the key unhandled.
                                        if (lines.Length == 0) { break; }
                                        // Same distribution as for calculations: lines wrap across
                                        // a multi-row selection, or fill downward from a single
                                        // selected row and stop at the last row.
                                        if (lvPMUEvents.SelectedItems.Count > 1) {
                                            foreach (PMUDigitalEvent row in lvPMUEvents.SelectedItems) {
                                                row.description = lines[i++].Trim();
                                                if (i == lines.Length) { i = 0; }
                                            }
                                        }
                                        else {
                                            foreach (string line in lines) {
                                                (lvPMUEvents.SelectedItem as PMUDigitalEvent).description = line.Trim();
                                                if (lvPMUEvents.SelectedIndex == lvPMUEvents.Items.Count - 1) {
                                                    break;
                                                }
                                                else {
                                                    ++lvPMUEvents.SelectedIndex;
                                                }
                                            }
                                            lvPMUEvents.CurrentItem = lvPMUEvents.SelectedItem;
                                        }
                                        Dirty.Flag.Set();
                                        e.Handled = true;
                                        break;

                                    default:
                                        break;
                                }
                            }
                        }
                        break;

                    default:
                        break;
                }
            }
            return;
        }

        private void lvPMU_CellEditEnding(object sender, DataGridCellEditEndingEventArgs e) {
            // A cancelled edit returns before any description is copied, so the rows keep their
            // values.
            if (e.EditAction.Equals(DataGridEditAction.Cancel)) {
                // Editing was cancelled, keep original values
                return;
            }
            // Only selected calculations are written. With none selected, the edit stays on the
            // edited row alone.
            if (lvPMUCalcs.SelectedItems.Count < 1) {
                return;
            }
            // For a Description edit, the text typed in the editing TextBox becomes the
            // description of every selected calculation, including the row that was edited.
            if (e.Column.Header.Equals("Description")) {
                string newdescription = (e.EditingElement as System.Windows.Controls.TextBox).Text;
                // A trailing '*' asks for a description for each row. TrimEnd removes all trailing
                // asterisks, then the code appends "I" for an AC current signal, or "V" for any
                // other type, followed by the row's phase. For example, "Line2*" on a current row
                // whose phase reads A gives "Line2IA".
                if (newdescription.EndsWith("*")) {
                    // generate unique descriptions
                    newdescription = newdescription.TrimEnd(new[] { '*' });
                    foreach (PMUCalculation obj in lvPMUCalcs.SelectedItems) {
                        string fulldescription = newdescription + (obj.signal.signalType == Analog.SignalType.AC_Current ? "I" : "V") + obj.phase;
                        obj.description = fulldescription;
                    }
                }
                else {
                    foreach (PMUCalculation obj in lvPMUCalcs.SelectedItems) {
                        obj.description = newdescription;
                    }
                }
            }
        }
    }
}
