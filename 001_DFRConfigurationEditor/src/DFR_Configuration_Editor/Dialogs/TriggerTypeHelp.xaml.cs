/*
 * Reads helpTriggerTypes.md from the application's resources and hands it to HelpPanel as Markdown
 * after unescaping. The regex turns a backslash before '#' or '.' into the bare character, so "\#"
 * becomes "#" and "\." becomes ".".
 */
using System;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Markup;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for TriggerTypeHelp.xaml
    /// </summary>
    public partial class TriggerTypeHelp : Window
    {
        public TriggerTypeHelp()
        {
            InitializeComponent();

            // Read embedded .md resource file
            using (StreamReader sr = new StreamReader(Application.GetResourceStream(new Uri(@"../Resources/helpTriggerTypes.md", UriKind.Relative)).Stream))
            {
                string text = sr.ReadToEnd();
                HelpPanel.Markdown = Regex.Replace(text, @"\\([#\.])", "$1");
            }
        }
    }
}
