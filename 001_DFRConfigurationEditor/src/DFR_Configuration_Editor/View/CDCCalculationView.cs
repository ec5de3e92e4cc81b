using System;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MdXaml;

using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;

namespace DFR_Configuration_Editor.View
{
    /// <summary>
    /// Interaction logic for CDCCalculationView.xaml
    /// </summary>
    public partial class CDCCalculationView : UserControl
    {
        /// <summary>
        /// True until the user's grid layout and selections have been restored
        /// </summary>
        private bool loading = true;
        public CDCCalculationView()
        {
            InitializeComponent();

            // The help file is a resource compiled into the application and is read once per view
            // instance.
            using (var str = new StreamReader(App.GetResourceStream(new Uri("Resources/helpCDCCalculations.md", UriKind.Relative)).Stream))
            {
                string help = str.ReadToEnd();
                HelpPanel.Markdown = MarkdownRegex.StripSlash(help);
            }
        }

        /// <summary>
        /// Restore the user's DataGrid column order and size and selected items
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Saved columns are matched to grid columns by header text, so a renamed header
            // silently loses its saved order and width.
            foreach (DataGridColumn column in Metrics.Properties.CDCCalcsTable)
            {
                foreach (DataGridColumn gridColumn in lvCDCCalcs.Columns)
                {
                    if (object.Equals(gridColumn.Header, column.Header))
                    {
                        gridColumn.DisplayIndex = column.DisplayIndex;
                        gridColumn.Width = column.Width;
                        break;
                    }
                }
            }

            // Same restore for the events grid, using its own saved column list.
            foreach (DataGridColumn column in Metrics.Properties.CDCEventsTable)
            {
                foreach (DataGridColumn gridColumn in lvCDCEvents.Columns)
                {
                    if (object.Equals(gridColumn.Header, column.Header))
                    {
                        gridColumn.DisplayIndex = column.DisplayIndex;
                        gridColumn.Width = column.Width;
                        break;
                    }
                }
            }

            // Add to the calculations selection, the selected calculations that were only shown in the summary grid
            // Self heals the selected items when events are added or deleted.
            foreach (var item in lvSelectedCalcs.Items)
            {
                // Null entries in the summary grid are skipped so that no null is added to the
                // selection.
                if (item != null)
                {
                    // Item.IsSelected does not work because the item won't be in the grid when the grid resets
                    lvCDCCalcs.SelectedItems.Add(item);
                }
            }
            (DataContext as CDCCalculationViewModel).SelectedCalculations.Clear();

            // Add to the digital event selection, the selected events that were only shown in the summary grid
            // Self heals the selected items when events are added or deleted.
            foreach (var item in lvSelectedEvents.Items)
            {
                if (item != null)
                {
                    // Item.IsSelected does not work because the item won't be in the grid when the grid resets
                    lvCDCEvents.SelectedItems.Add(item as CDCDigitalEvent);
                }
            }
            (DataContext as CDCCalculationViewModel).SelectedEvents.Clear();

            if (lvCDCCalcs.SelectedItems.Count > 0)
            {
                // Focus goes to the calculations grid first, so keyboard copy, paste and delete
                // act on the restored selection.
                lvCDCCalcs.Focus();
            }
            else if (lvCDCEvents.SelectedItems.Count > 0)
            {
                lvCDCEvents.Focus();
            }
            // Dirty tracking is enabled only after restoring, so the restore itself does not mark
            // the configuration as changed.
            Dirty.Flag.Enable();
            // Cleared last so that the width changes made during restore are not saved back as the
            // user's layout.
            loading = false;
        }
        
        /// <summary>
        /// Save the user's DataGrid column order and size after a column is moved (DragComplete event is only really needed)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lvCDCCalcs_ColumnWidthChanged(object sender, SizeChangedEventArgs e)
        {
            // Header resizes fire while the layout is being restored, and saving then would
            // overwrite the stored layout with a partial one.
            if (!loading)
            {
                // Changing drag order restarts the drag
                Metrics.Properties.CDCCalcsTable.Clear();
                foreach (DataGridColumn gridColumn in lvCDCCalcs.Columns)
                {
                    Metrics.Properties.CDCCalcsTable.Add(gridColumn);
                }
            }
        }

        /// <summary>
        /// Save the user's DataGrid column order and size after a column is moved (DragComplete event is only really needed)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lvCDCCalcs_ColumnHeaderDragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e)
        {
            // The stored list is rebuilt in the grid's own column order, and each column's
            // DisplayIndex is what gets restored.
            Metrics.Properties.CDCCalcsTable.Clear();
            foreach (DataGridColumn gridColumn in lvCDCCalcs.Columns)
            {
                Metrics.Properties.CDCCalcsTable.Add(gridColumn);
            }
        }

        /// <summary>
        /// Save the user's DataGrid column order and size after a column is moved (DragComplete event is only really needed)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lvCDCEvents_ColumnWidthChanged(object sender, SizeChangedEventArgs e)
        {
            // Same guard as the calculations grid, protecting the events grid layout during
            // restore.
            if (!loading)
            {
                // Changing drag order restarts the drag
                Metrics.Properties.CDCEventsTable.Clear();
                foreach (DataGridColumn gridColumn in lvCDCEvents.Columns)
                {
                    Metrics.Properties.CDCEventsTable.Add(gridColumn);
                }
            }
        }

        /// <summary>
        /// Save the user's DataGrid column order and size after a column is moved (DragComplete event is only really needed)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lvCDCEvents_ColumnHeaderDragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e)
        {
            // Same rebuild as the calculations grid, so the stored events list always matches the
            // current columns.
            Metrics.Properties.CDCEventsTable.Clear();
            foreach (DataGridColumn gridColumn in lvCDCEvents.Columns)
            {
                Metrics.Properties.CDCEventsTable.Add(gridColumn);
            }
        }

        /// <summary>
        /// Enable copy and paste of descriptions in the DataGrids and guard deletion of phasors with dependent frequencies
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lvCDC_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // defer to the TextBox if it is in edit mode
            if (e.OriginalSource is TextBox)
            {
                // Returning here leaves Ctrl+C, Ctrl+V and Delete to the cell editor while a cell
                // is being edited.
                return;
            }

            if (lvCDCCalcs.IsKeyboardFocusWithin)
            {
                if (lvCDCCalcs.SelectedItems.Count == 0)
                {
                    // With nothing selected there is nothing to copy, paste or guard, and the key
                    // is handled normally.
                    return;
                }

                switch (e.Key)
                {
                    case Key.C: // Copy to clipboard
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                        {
                            StringBuilder sb = new StringBuilder();
                            // Only the Description column is copied; in any other column the
                            // clipboard is cleared and set to an empty string.
                            if (lvCDCCalcs.CurrentColumn?.Header as string == "Description")
                            {
                                foreach (CDCCalculation row in lvCDCCalcs.SelectedItems)
                                {
                                    sb.AppendFormat("{0}{1}", row.description, System.Environment.NewLine);
                                }
                            }
                            // The key is marked handled even when nothing was copied, so the
                            // DataGrid's own copy does not run.
                            Clipboard.Clear();
                            Clipboard.SetText(sb.ToString());
                            e.Handled = true;
                        }
                        break;

                    case Key.V: // Paste from the clipboard
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                        {
                            if (Clipboard.ContainsText())
                            {
                                int index = 0;
                                // Empty lines are removed, so "A\r\n\r\nB" yields two cells. If
                                // the clipboard holds only line breaks, cells is empty and
                                // nothing is pasted.
                                string[] cells = Clipboard.GetText().Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                                if (cells.Length > 0 && lvCDCCalcs.CurrentColumn?.Header as string == "Description")
                                {
                                    if (lvCDCCalcs.SelectedItems.Count > 1)  // multiselected in the first column
                                    {
                                        foreach (CDCCalculation row in lvCDCCalcs.SelectedItems)
                                        {
                                            // Cells are reused cyclically over the selection. With
                                            // 5 selected rows and 2 lines, the rows receive A, B,
                                            // A, B, A.
                                            row.description = cells[index++].Trim();
                                            if (index == cells.Length)
                                            {
                                                index = 0;
                                            }        
                                        }
                                    }
                                    else  // not multiselected - replicate all values
                                    {
                                        // With a single row selected, each line fills the next row
                                        // down, and pasting stops at the last row.
                                        foreach (string cell in cells)
                                        {
                                            (lvCDCCalcs.SelectedItem as CDCCalculation).description = cell.Trim();
                                            if (lvCDCCalcs.SelectedIndex == (lvCDCCalcs.Items.Count - 1))
                                            {
                                                break;
                                            }
                                            lvCDCCalcs.SelectedIndex++;
                                        }
                                        // Moves the current cell to the last row written, so
                                        // keyboard navigation continues from there.
                                        lvCDCCalcs.CurrentItem = lvCDCCalcs.SelectedItem;
                                    }
                                    // The descriptions are changed directly on the rows, so the
                                    // change is marked dirty here.
                                    Dirty.Flag.Set();
                                    e.Handled = true;
                                }
                            }
                        }
                        break;

                    case Key.Delete:
                        foreach (CDCCalculation row in lvCDCCalcs.SelectedItems)
                        {
                            // A phasor may be deleted only if every frequency calculation on the
                            // same channel is also selected for deletion.
                            if (row.calc == CDC.Calc.phasor)
                            {
                                foreach (CDCCalculation calc in lvCDCCalcs.Items)
                                {
                                    if (calc.channel_number == row.channel_number &&
                                        calc.calc == CDC.Calc.frequency &&  
                                        !lvCDCCalcs.SelectedItems.Contains(calc) )
                                    {  // Not all selected
                                        MessageBox.Show("Cannot delete a Phasor when a dependent Frequency is present. Delete Frequency calculation(s) first.\n\nNothing changed.",
                                            "Delete CDC Calculation", MessageBoxButton.OK, MessageBoxImage.Warning);
                                        e.Handled = true;
                                        // Handling the key cancels the whole delete, including any
                                        // rows in the selection that could have been deleted.
                                        return;
                                    }
                                }
                            }
                        }
                        // Without a conflict the key is not handled, so the DataGrid performs the
                        // delete itself.
                        break;

                    default:
                        break;
                }
            }

            // This block can also run after the calculations block, but only one grid holds
            // keyboard focus at a time.
            if (lvCDCEvents.IsKeyboardFocusWithin)
            {
                if (lvCDCEvents.SelectedItems.Count == 0)
                {
                    return;
                }

                switch (e.Key)
                {
                    case Key.C: // Copy to clipboard
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                        {
                            StringBuilder sb = new StringBuilder();
                            if (lvCDCEvents.CurrentColumn?.Header as string == "Description")
                            {
                                foreach (CDCDigitalEvent row in lvCDCEvents.SelectedItems)
                                {
                                    sb.AppendFormat("{0}{1}", row.description, System.Environment.NewLine);
                                }
                            }
                            Clipboard.Clear();
                            Clipboard.SetText(sb.ToString());
                            e.Handled = true;
                        }
                        break;

                    case Key.V: // Paste from the clipboard
                        if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                        {
                            if (Clipboard.ContainsText())
                            {
                                int index = 0;
                                string[] cells = Clipboard.GetText().Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                                if (cells.Length > 0 && lvCDCEvents.CurrentColumn?.Header as string == "Description")
                                {
                                    if (lvCDCEvents.SelectedItems.Count > 1)  // multiselected in the first column
                                    {
                                        foreach (CDCDigitalEvent row in lvCDCEvents.SelectedItems)
                                        {
                                            // Same cyclic fill as the calculations paste. An empty
                                            // cells array never reaches here.
                                            row.description = cells[index++].Trim();
                                            if (index == cells.Length)
                                            {
                                                index = 0;
                                            }
                                        }
                                    }
                                    else  // not multiselected - replicate all values
                                    {
                                        foreach (string cell in cells)
                                        {
                                            (lvCDCEvents.SelectedItem as CDCDigitalEvent).description = cell.Trim();
                                            if (lvCDCEvents.SelectedIndex == (lvCDCEvents.Items.Count - 1))
                                            {
                                                break;
                                            }
                                            lvCDCEvents.SelectedIndex++;
                                        }
                                        lvCDCEvents.CurrentItem = lvCDCEvents.SelectedItem;
                                    }
                                    Dirty.Flag.Set();
                                    e.Handled = true;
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

        /// <summary>
        /// Apply an edited description to all selected calculations. A trailing '*' appends the signal type and phase.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lvCDC_CellEditEnding(object sender, DataGridCellEditEndingEventArgs e)
        {
            // Did they cancel editing?
            if (e.EditAction.Equals(DataGridEditAction.Cancel))
                return;

            // Descriptions are applied to the selected calculations only. This handler is wired to
            // the calculations grid only.
            if (lvCDCCalcs.SelectedItems.Count < 1)
                return;

            // Did they change a value?
            // No need to loop through individual rows of the column in WPF, because EditEnding is raised
            // multiple times on multiple cells if multiple cells are selected:
            if (e.Column.Header.Equals("Description"))
            {
                // The text is read from the editor because the binding has not yet committed the
                // edit when this event runs.
                string ch = (e.EditingElement as TextBox).Text;
                if (ch.EndsWith("*"))
                {
                    // Every trailing '*' is removed. For example, "Bus1*" on a current calculation
                    // with phase "A" becomes "Bus1IA".
                    ch = ch.TrimEnd('*');
                    foreach (CDCCalculation calc in lvCDCCalcs.SelectedItems)
                    {
                        // Any signal type other than current gets "V".
                        calc.description = ch + (calc.signal.signalType == Analog.SignalType.AC_Current ? "I" : "V") + calc.phase;
                    }
                }
                else
                {
                    // Every selected row receives the same text, not only the row that was edited.
                    foreach (CDCCalculation calc in lvCDCCalcs.SelectedItems)
                    {
                        calc.description = ch;
                    }
                }
            }
        }
    }  
}
