/*
 * Edits the shared Customer.Preferences object through data binding and stores it as YAML followed
 * by a salted MD5 check value. Closing the window normally saves to a fixed file under the common
 * application data folder, revalidates properties and analog triggers, and only hides the window
 * so it can be shown again; ForceClose is the one path that really closes it. Load reads a file
 * back and compares a recomputed hash with the stored check. On a mismatch or corrupt content it
 * either warns or falls back to factory values, depending on whether the call is a user import.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using DFR_Configuration_Editor.Model;
using DFR_Configuration_Editor.ViewModel;
using YamlDotNet.Serialization;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for Preferences.xaml
    /// </summary>
    public partial class Preferences : Window
    {
        bool close = false;
        /// <summary>
        /// Optional callback that the owner sets, invoked on every hide-on-close save after
        /// property validation.
        /// </summary>
        public Action Analog_ValidateTriggers;

        public Preferences()
        {
            InitializeComponent();
            this.DataContext = Customer.Preferences;
        }

        public void ForceClose()
        {
            close = true;
            Close();
        }

        /// <summary>
        /// Unless ForceClose set the flag, this cancels the close and hides the window after saving
        /// and validating, so the same instance and its bindings survive until the next opening.
        /// </summary>
        void Window_Closing(object sender, CancelEventArgs e)
        {
            // Focus moves off the input controls before saving, so a control whose binding updates
            // on lost focus pushes its value into Customer.Preferences first.
            MenuTabs.Focus();
            if (close)
            {
                return;
            }
            string specialdir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            // Creates the folder on the first save, so the StreamWriter in Save can open the file.
            string settingsdir = System.IO.Path.Combine(specialdir, @"Belvatia Tech\DFR Tools");
            if (!Directory.Exists(settingsdir))
            {
                Directory.CreateDirectory(settingsdir);
            }
            string filename = System.IO.Path.Combine(settingsdir, "DFR Configurator.yaml");
            Save(filename);
            Model.Memory.Properties.ValidateAll();
            Analog_ValidateTriggers?.Invoke();
            e.Cancel = true;
            Hide();
        }

        /// <summary>
        /// Appended after a space to the text before hashing in both Save and Load, so both must
        /// use the same value or every saved file reads as modified.
        /// </summary>
        string salt = "SALT_PLACEHOLDER";

        void Import_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.OpenFileDialog dialog = new System.Windows.Forms.OpenFileDialog();
            dialog.Filter = "DFRconfig Preferences (*.DFRprefs)|*.DFRprefs|All Files (*.*)|*.*";
            if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Load(dialog.FileName, true);
            }
        }

        void Export_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.SaveFileDialog dialog = new System.Windows.Forms.SaveFileDialog();
            dialog.Filter = "DFRconfig Preferences (*.DFRprefs)|*.DFRprefs|All Files (*.*)|*.*";
            dialog.OverwritePrompt = true;
            if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Save(dialog.FileName);
            }
        }

        void Reset_Click(object sender, RoutedEventArgs e)
        {
            if (MessageBox.Show("Reset all preferences to factory defaults?",
                "Factory Reset",
                MessageBoxButton.OKCancel,
                MessageBoxImage.Warning) == MessageBoxResult.OK)
            {
                ResetToFactory();
            }
        }

        /// <summary>
        /// Writes fixed defaults straight into the shared preferences object that the window is
        /// bound to.
        /// </summary>
        public void ResetToFactory()
        {
            Customer.Preferences.min_sample_clock = 3840;
            Customer.Preferences.min_record_length = 1.25;
            Customer.Preferences.analog_op_limit = 2000;
            Customer.Preferences.dead_band_max = 50;
            Customer.Preferences.dead_band_min = 1;
            Customer.Preferences.digital_op_limit = 0;
            Customer.Preferences.file_check = "NaN";
        }

        public void Load(string filename, bool import)
        {
            string data;
            Customer info;
            // The file is opened outside both try blocks, so a missing or unreadable file throws
            // to the caller instead of reaching the corrupt-file handling.
            using (StreamReader sr = new StreamReader(filename))
            {
                if (sr == null) return;
                data = sr.ReadToEnd();
                var deserializer = new DeserializerBuilder().Build();
                try
                {
                    info = deserializer.Deserialize<Customer>(data);
                }
                catch
                {
                    // A failed parse on import leaves the current preferences untouched, while the
                    // non-import path silently falls back to factory values.
                    if (import)
                    {
                        MessageBox.Show("The preferences file is corrupt. Nothing loaded.", "DFRconfig Preferences", MessageBoxButton.OK, MessageBoxImage.Error);
                        return;
                    }
                    ResetToFactory();
                    return;
                }
            }

            try
            {
                // Keeps the text up to and including the last colon, which drops the hash that
                // Save wrote after it. The recomputed hash equals the stored one only when this
                // prefix is exactly the text Save hashed.
                data = data.Remove(data.LastIndexOf(':')+1); //got to the final colon
                string hash = ViewModel.MD5.Hash(data + " " + salt);
                // A null file_check throws here and is handled in the outer catch as a corrupt
                // file.
                if (!info.file_check.Equals(hash))
                {
                    MessageBox.Show("The preferences file has been modified by an external editor.",
                        "Modified Preferences",
                        MessageBoxButton.OK,
                        MessageBoxImage.Warning);
                    MessageBoxResult result = MessageBox.Show("Use modified preferences?",
                        "Modified Preferences",
                        MessageBoxButton.YesNo,
                        MessageBoxImage.Question,
                        MessageBoxResult.No);
                    // No is the default button, and declining resets to factory values even on
                    // import, unlike the corrupt case, which leaves preferences untouched.
                    if (result == MessageBoxResult.No)
                    {
                        ResetToFactory();
                        return;
                    }
                }

                // Values are copied field by field into the existing shared object rather than
                // replacing it, so the window's DataContext keeps pointing at the live instance.
                Customer.Preferences.min_sample_clock = info.min_sample_clock;
                Customer.Preferences.min_record_length = info.min_record_length;
                Customer.Preferences.analog_op_limit = info.analog_op_limit;
                Customer.Preferences.dead_band_max = info.dead_band_max;
                Customer.Preferences.dead_band_min = info.dead_band_min;
                Customer.Preferences.digital_op_limit = info.digital_op_limit;
                Customer.Preferences.file_check =info.file_check;
            }
            catch
            {
                if (import)
                {
                    MessageBox.Show("The preferences file is corrupt. Nothing loaded.", "DFRconfig Preferences", MessageBoxButton.OK, MessageBoxImage.Error);
                }
                else
                {
                    MessageBox.Show("The preferences file is corrupt. Using factory defaults.", "DFR+ Configurator", MessageBoxButton.OK, MessageBoxImage.Information);
                    // On the non-import path the bad file is deleted, so the next close writes a
                    // new one.
                    File.Delete(filename);
                    ResetToFactory();
                }
            }
        }

        public void Save(string filename)
        {
            // file_check is nulled before serializing so the previous check value never enters the
            // hashed text. TrimEnd drops the trailing newline so the hash can follow on the same
            // line after a space.
            Customer.Preferences.file_check = null;
            string data = new SerializerBuilder().Build().Serialize(Customer.Preferences).TrimEnd();
            //Append file check to end of file
            string hash = ViewModel.MD5.Hash(data + " " + salt);

            using (StreamWriter sw = new StreamWriter(filename))
            {
                // Load recovers the hashed text by cutting after the last colon, so a matching
                // check requires the serialized text to end with its last colon.
                sw.WriteLine(data + " " + hash);
            }
        }
    }
}
