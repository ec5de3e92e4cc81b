/*
 * Places one radio button per entry of Model.Digital.NormalStates in a grid, checking the entry
 * equal to the passed value, and a click stores the button's tag in normalState and closes with
 * DialogResult true.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for DialogNormalState.xaml
    /// </summary>
    public partial class NormalState : Window
    {
        public Model.Digital.NormalState normalState;

        public NormalState(Model.Digital.NormalState normal_state)
        {
            InitializeComponent();

            normalState = normal_state;
            // Each label's sixth character is looked up in this array to pick the button's grid
            // row, so the array order is the row order.
            char[] _rows = new char[] { 'p', 'l', 'x', 'f', 'n' };
            gridNormalStates.BeginInit();
            foreach (KeyValuePair<Model.Digital.NormalState, string> et in Model.Digital.NormalStates)
            {
                RadioButton rb = new RadioButton()
                {
                    Content = et.Value,
                    Tag = et.Key
                };
                if (et.Key == normalState)
                {
                    rb.IsChecked = true;
                }
                rb.Click += new RoutedEventHandler(rb_Click);
                // Labels starting with '1' go to column 1 and the rest stay in column 0. For
                // example, a label starting with '1' whose sixth character is 'x' lands in column
                // 1, row 2.
                if (et.Value[0] == '1')
                {
                    Grid.SetColumn(rb, 1);
                }
                // Every label needs at least six characters, and its sixth character must appear
                // in _rows, because otherwise IndexOf returns -1.
                Grid.SetRow(rb, Array.IndexOf(_rows, et.Value[5]));
                gridNormalStates.Children.Add(rb);
            }
            gridNormalStates.EndInit();
        }

        void rb_Click(object sender, RoutedEventArgs e)
        {
            normalState = (Model.Digital.NormalState)(sender as RadioButton).Tag;
            DialogResult = true;
            Close();
        }
    }
}
