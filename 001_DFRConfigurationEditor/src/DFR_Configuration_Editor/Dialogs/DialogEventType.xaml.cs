/*
 * Builds one radio button per entry of Model.Digital.EventTypes, labelled with the entry's text
 * and tagged with its key, and checks the one equal to the value passed in. A click copies that
 * tag into eventType and closes with DialogResult true, so callers read eventType after ShowDialog
 * returns true; closing any other way leaves the initial value.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for DialogEventType.xaml
    /// </summary>
    public partial class EventType : Window
    {
        public Model.Digital.EventType eventType;

        public EventType(Model.Digital.EventType event_type)
        {
            InitializeComponent();

            eventType = event_type;
            panel.BeginInit();
            foreach(KeyValuePair<Model.Digital.EventType, string> et in Model.Digital.EventTypes)
            {
                RadioButton rb = new RadioButton()
                {
                    Content = et.Value, Tag = et.Key
                };
                // When no key equals the passed value, every button starts unchecked.
                if (et.Key == eventType)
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
            eventType = (Model.Digital.EventType)(sender as RadioButton).Tag;
            DialogResult = true;
            Close();
        }
    }
}
