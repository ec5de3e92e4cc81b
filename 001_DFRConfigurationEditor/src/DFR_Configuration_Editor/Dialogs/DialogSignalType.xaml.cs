/*
 * Builds one radio button per entry of Model.Analog.SignalTypes, labelled with the entry's text
 * and tagged with its key, and checks the one equal to the passed type. A click copies the tag
 * into signalType and closes with DialogResult true, so callers read signalType after ShowDialog
 * returns true; closing any other way leaves the initial value.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for DialogSignalType.xaml
    /// </summary>
    public partial class SignalType : Window
    {
        public Model.Analog.SignalType signalType;

        public SignalType(Model.Analog.SignalType signal_type)
        {
            InitializeComponent();

            signalType = signal_type;
            panel.BeginInit();
            foreach (KeyValuePair<Model.Analog.SignalType, string> st in Model.Analog.SignalTypes)
            {
                RadioButton rb = new RadioButton()
                {
                    Content = st.Value, Tag = st.Key
                };
                // When no key equals the passed type, every button starts unchecked.
                if (st.Key == signalType)
                {
                    rb.IsChecked = true;
                }
                rb.Click += new RoutedEventHandler(rb_Click);
                panel.Children.Add(rb);
            }
            panel.EndInit();
        }

        void rb_Click(object sender, RoutedEventArgs e)
        {
            signalType = (Model.Analog.SignalType)(sender as RadioButton).Tag;
            DialogResult = true;
            Close();
        }
    }
}
