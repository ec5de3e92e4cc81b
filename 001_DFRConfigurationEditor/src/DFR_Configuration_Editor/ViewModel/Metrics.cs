/*
 * Keeps the editor's window placement and data-grid column layouts, and reads and writes them in
 * one XML settings file under the user's local application data folder. Properties creates a
 * single instance on first use, and its constructor runs Load, so the first access reads the file.
 * Load first fills both window dictionaries with defaults. If the file exists and parses, Load
 * then overrides those defaults and builds column lists for six tables from it. Save writes the
 * same element layout back, using the element and attribute names that Load looks for.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Xml;
using System.Windows.Forms;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.ViewModel
{
    public class Metrics
    {
        /// <summary>
        /// Field initialisers run before the constructor body, so this already holds the local
        /// application data path when the constructor appends the subfolder.
        /// </summary>
        private string appData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
        private Metrics() 
        {
            // The settings folder is a fixed two-level subfolder. Save creates it when it is
            // missing; if it is absent, Load keeps the defaults.
            appData = Path.Combine(appData, "Belvatia Tech\\DFR Tools");
            Load();
        }
        private static Metrics _instance = null;
        /// <summary>
        /// Guards the null check and creation in Properties, so two threads that arrive together
        /// still build only one instance.
        /// </summary>
        private static object sync_lock = new object();

        /// <summary>
        /// This is the only way to get a Metrics, because the constructor is private. Every call
        /// takes the lock, and the first call also pays for Load's file read and parse.
        /// </summary>
        public static Metrics Properties
        {
            get
            {
                lock(sync_lock)
                {
                    if(_instance == null)
                    {
                        _instance = new Metrics();
                    }
                }
                return _instance;
            }
        }

        /// <summary>
        /// Keys are Top, Left, Width and Height. Load always sets all four before it reads the
        /// file, and Save indexes them directly, so a dictionary assigned here without them makes
        /// Save throw KeyNotFoundException.
        /// </summary>
        public Dictionary<string, double> MainWindow { get; set; } = new Dictionary<string, double>();
        public Dictionary<string, double> DialogWindow { get; set; } = new Dictionary<string, double>();

        /// <summary>
        /// Load builds these column layouts from the file and Save writes them back. Load does not
        /// clear these lists, so calling it again appends a second set of columns.
        /// </summary>
        public List<System.Windows.Controls.DataGridColumn> AnalogsTable { get; set; } = new List<System.Windows.Controls.DataGridColumn>();
        public List<System.Windows.Controls.DataGridColumn> DigitalsTable { get; set; } = new List<System.Windows.Controls.DataGridColumn>();
        public List<System.Windows.Controls.DataGridColumn> CDCCalcsTable { get; set; } = new List<System.Windows.Controls.DataGridColumn>();
        public List<System.Windows.Controls.DataGridColumn> CDCEventsTable { get; set; } = new List<System.Windows.Controls.DataGridColumn>();
        public List<System.Windows.Controls.DataGridColumn> PMUCalcsTable { get; set; } = new List<System.Windows.Controls.DataGridColumn>();
        public List<System.Windows.Controls.DataGridColumn> PMUEventsTable { get; set; } = new List<System.Windows.Controls.DataGridColumn>();

        /// <summary>
        /// Sets defaults, then returns early if the folder or file is missing or the XML fails to
        /// load, which leaves the defaults and empty column lists. Values read from the file go
        /// through range checks before they replace the defaults.
        /// </summary>
        public void Load()
        {
            // use this as a default position for each window, if for whatever reason the data isn't 
            // read, it should display the windows off the top-left corner of the primary screen, 
            // not off screen.
            // Top = 150
            // Left = 150
            // Width = 800, Height = 600 (Editor and Dialogs)
            System.Drawing.Rectangle workingArea = Screen.PrimaryScreen.WorkingArea;
            // The working area excludes the taskbar, so a default window starts 150 units in from
            // its top-left corner.
            MainWindow["Top"] = workingArea.Top + 150;
            MainWindow["Left"] = workingArea.Left + 150;
            MainWindow["Width"] = 800;
            MainWindow["Height"] = 600;

            DialogWindow["Top"] = workingArea.Top + 150;
            DialogWindow["Left"] = workingArea.Left + 150;
            DialogWindow["Width"] = 800;
            DialogWindow["Height"] = 600;

            if (!Directory.Exists(this.appData))
            {
                return;
            }

            string filepath = Path.Combine(this.appData, "DFR Configurator.xml");

            if (!File.Exists(filepath))
            {
                return;
            }

            // Any load failure, such as malformed XML or an unreadable file, is swallowed and the
            // defaults stay in place.
            XmlDocument doc = new XmlDocument();
            try
            { doc.Load(filepath); }
            catch
            { return; }

            double val;

            // The leading // finds a Settings element at any depth. The * takes every child
            // whatever its name, and the switch keeps only the four known names.
            XmlNodeList windowMetrics = doc.SelectNodes("//Settings/WindowMetrics/*");

            foreach (XmlNode node in windowMetrics)
            {
                switch (node.Name)
                {
                    case "Top":
                        // If the value fails to parse, the loop moves on and the default of
                        // workingArea.Top + 150 set above stays.
                        if (!Double.TryParse(node.InnerText, out val)) break;
                        // Top must lie strictly inside the working area's vertical span; otherwise
                        // it falls back to 50 below the top, not to the 150 default. With Top 0
                        // and Bottom 1040, a saved 1200 becomes 50, and a saved 0 also becomes 50
                        // because the bounds are exclusive.
                        MainWindow["Top"] = (val > workingArea.Top && val < workingArea.Bottom) ? val : (workingArea.Top + 50);
                        break;
                    case "Left":
                        if (!Double.TryParse(node.InnerText, out val)) break;
                        // The same check applies across the screen: a Left outside the open
                        // interval between the working area's Left and Right falls back to
                        // workingArea.Left + 50.
                        MainWindow["Left"] = (val > workingArea.Left && val < workingArea.Right) ? val : (workingArea.Left + 50);
                        break;
                    case "Width":
                        if (!Double.TryParse(node.InnerText, out val)) break;
                        // Widths below 100 are replaced by the default, so a saved width of 80
                        // becomes 800; there is no upper bound.
                        MainWindow["Width"] = (val >= 100) ? val : 800;
                        break;
                    case "Height":
                        if (!Double.TryParse(node.InnerText, out val)) break;
                        // A saved height of 99 becomes 600; 100 is kept.
                        MainWindow["Height"] = (val >= 100) ? val : 600;
                        break;
                    default:
                        // Unknown element names are skipped.
                        continue;
                }
            }

            // Dialog metrics go through the same parse, bounds and fallbacks as the main window,
            // and land in DialogWindow.
            XmlNodeList dialogMetrics = doc.SelectNodes("//Settings/DialogMetrics/*");

            foreach (XmlNode node in dialogMetrics)
            {
                switch (node.Name)
                {
                    case "Top":
                        if (!Double.TryParse(node.InnerText, out val)) break;
                        DialogWindow["Top"] = (val > workingArea.Top && val < workingArea.Bottom) ? val : (workingArea.Top + 50);
                        break;
                    case "Left":
                        if (!Double.TryParse(node.InnerText, out val)) break;
                        DialogWindow["Left"] = (val > workingArea.Left && val < workingArea.Right) ? val : (workingArea.Left + 50);
                        break;
                    case "Width":
                        if (!Double.TryParse(node.InnerText, out val)) break;
                        DialogWindow["Width"] = (val >= 100) ? val : 800;
                        break;
                    case "Height":
                        if (!Double.TryParse(node.InnerText, out val)) break;
                        DialogWindow["Height"] = (val >= 100) ? val : 600;
                        break;
                    default:
                        continue;
                }
            }

            // Each Column element becomes a new text column whose header is the element's text,
            // and its attributes may change display order and width. Columns are added to the list
            // in document order, whatever their position attribute says.
            XmlNodeList analogsTable = doc.SelectNodes("//Settings/AnalogsTable/Column");

            foreach (XmlNode node in analogsTable)
            {
                DataGridTextColumn column = new DataGridTextColumn();
                column.Header = node.InnerText;

                foreach (XmlAttribute attribute in node.Attributes)
                {
                    switch (attribute.Name)
                    {
                        case "position":
                            // A failed parse leaves position at 0, and negative values also become
                            // 0, so a bad attribute puts the column first.
                            int.TryParse(attribute.Value, out int position);
                            column.DisplayIndex = (position > -1) ? position : 0;
                            break;
                        case "width":
                            // The comparison is exact and case-sensitive, so "auto" goes on to the
                            // number parse and fails it.
                            if (attribute.Value.Equals("Auto"))
                            {
                                break;
                            }
                            // A failed parse keeps the column's default width. Only negative
                            // values get 100.
                            if (!double.TryParse(attribute.Value, out double newWidth))
                            {
                                break;
                            }
                            // The test is newWidth > -1, so a width of 0 is kept; "-5" becomes 100
                            // and "250" stays 250.
                            column.Width = (newWidth > -1) ? newWidth : 100;
                            break;
                        default:
                            // Attributes other than position and width are ignored.
                            continue;
                    }
                }
                this.AnalogsTable.Add(column);
            }

            // Digital table columns are read in the same way as the analog ones and stored in
            // DigitalsTable.
            XmlNodeList digitalsTable = doc.SelectNodes("//Settings/DigitalsTable/Column");

            foreach (XmlNode node in digitalsTable)
            {
                DataGridTextColumn column = new DataGridTextColumn();
                column.Header = node.InnerText;

                foreach (XmlAttribute attribute in node.Attributes)
                {
                    switch (attribute.Name)
                    {
                        case "position":
                            int.TryParse(attribute.Value, out int position);
                            column.DisplayIndex = (position > -1) ? position : 0;
                            break;
                        case "width":
                            if (attribute.Value.Equals("Auto"))
                            {
                                break;
                            }
                            // The same rules as the analog table: an unreadable width keeps the
                            // default and a negative width becomes 100.
                            if (!double.TryParse(attribute.Value, out double newWidth))
                            {
                                break;
                            }
                            column.Width = (newWidth > -1) ? newWidth : 100;
                            break;
                        default:
                            continue;
                    }
                }
                this.DigitalsTable.Add(column);
            }

            // The remaining four tables use the same per-column parsing. Each reads only its own
            // section, and a missing section leaves its list empty.
            XmlNodeList cdcCalcsTable = doc.SelectNodes("//Settings/CDCCalcsTable/Column");

            foreach (XmlNode node in cdcCalcsTable)
            {
                DataGridTextColumn column = new DataGridTextColumn();
                column.Header = node.InnerText;

                foreach (XmlAttribute attribute in node.Attributes)
                {
                    switch (attribute.Name)
                    {
                        case "position":
                            int.TryParse(attribute.Value, out int position);
                            column.DisplayIndex = (position > -1) ? position : 0;
                            break;
                        case "width":
                            if (attribute.Value.Equals("Auto"))
                            {
                                break;
                            }
                            if (!double.TryParse(attribute.Value, out double newWidth))
                            {
                                break;
                            }
                            column.Width = (newWidth > -1) ? newWidth : 100;
                            break;
                        default:
                            continue;
                    }
                }
                this.CDCCalcsTable.Add(column);
            }

            // This section goes into CDCEventsTable, by the same rules.
            XmlNodeList cdcEventsTable = doc.SelectNodes("//Settings/CDCEventsTable/Column");

            foreach (XmlNode node in cdcEventsTable)
            {
                DataGridTextColumn column = new DataGridTextColumn();
                column.Header = node.InnerText;

                foreach (XmlAttribute attribute in node.Attributes)
                {
                    switch (attribute.Name)
                    {
                        case "position":
                            int.TryParse(attribute.Value, out int position);
                            column.DisplayIndex = (position > -1) ? position : 0;
                            break;
                        case "width":
                            if (attribute.Value.Equals("Auto"))
                            {
                                break;
                            }
                            if (!double.TryParse(attribute.Value, out double newWidth))
                            {
                                break;
                            }
                            column.Width = (newWidth > -1) ? newWidth : 100;
                            break;
                        default:
                            continue;
                    }
                }
                this.CDCEventsTable.Add(column);
            }

            // This section goes into PMUCalcsTable, by the same rules.
            XmlNodeList pmuCalcsTable = doc.SelectNodes("//Settings/PMUCalcsTable/Column");

            foreach (XmlNode node in pmuCalcsTable)
            {
                DataGridTextColumn column = new DataGridTextColumn();
                column.Header = node.InnerText;

                foreach (XmlAttribute attribute in node.Attributes)
                {
                    switch (attribute.Name)
                    {
                        case "position":
                            int.TryParse(attribute.Value, out int position);
                            column.DisplayIndex = (position > -1) ? position : 0;
                            break;
                        case "width":
                            if (attribute.Value.Equals("Auto"))
                            {
                                break;
                            }
                            if (!double.TryParse(attribute.Value, out double newWidth))
                            {
                                break;
                            }
                            column.Width = (newWidth > -1) ? newWidth : 100;
                            break;
                        default:
                            continue;
                    }
                }
                this.PMUCalcsTable.Add(column);
            }

            // This is the last section read; after it Load returns with whatever columns were
            // found.
            XmlNodeList pmuEventsTable = doc.SelectNodes("//Settings/PMUEventsTable/Column");

            foreach (XmlNode node in pmuEventsTable)
            {
                DataGridTextColumn column = new DataGridTextColumn();
                column.Header = node.InnerText;

                foreach (XmlAttribute attribute in node.Attributes)
                {
                    switch (attribute.Name)
                    {
                        case "position":
                            int.TryParse(attribute.Value, out int position);
                            column.DisplayIndex = (position > -1) ? position : 0;
                            break;
                        case "width":
                            if (attribute.Value.Equals("Auto"))
                            {
                                break;
                            }
                            if (!double.TryParse(attribute.Value, out double newWidth))
                            {
                                break;
                            }
                            column.Width = (newWidth > -1) ? newWidth : 100;
                            break;
                        default:
                            continue;
                    }
                }
                this.PMUEventsTable.Add(column);
            }
        }

        /// <summary>
        /// Writes every setting to the file and replaces its previous content. Both window sections
        /// are always written. A table section is written only when its list has at least one
        /// column; Load reads an absent section as an empty list, so an empty layout round-trips.
        /// </summary>
        public void Save()
        {
            if (!Directory.Exists(this.appData))
            {
                // CreateDirectory also creates the missing parent folder of the two-level path.
                Directory.CreateDirectory(this.appData);
            }

            XmlWriterSettings settings = new XmlWriterSettings
            {
                Indent = true,
                IndentChars = "   ",
                NewLineChars = "\n"
            };

            // Builds the same path as Load's Path.Combine by plain concatenation. The using block
            // disposes the writer, which closes the file even when a later write throws.
            using (XmlWriter writer = XmlWriter.Create(this.appData + "\\" + "DFR Configurator.xml", settings))
            {
                writer.WriteStartDocument();
                // Root element; Load's XPath expressions look for every section under it.
                writer.WriteStartElement("Settings");

                writer.WriteStartElement("WindowMetrics");
                writer.WriteStartElement("Top");
                // Values are written with the current culture's ToString, and Load reads them back
                // with Double.TryParse, also in the current culture. The two calls stay in step only
                // while the culture does not change between runs.
                writer.WriteString(this.MainWindow["Top"].ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Left");
                writer.WriteString(this.MainWindow["Left"].ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Width");
                writer.WriteString(this.MainWindow["Width"].ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Height");
                writer.WriteString(this.MainWindow["Height"].ToString());
                writer.WriteEndElement();
                writer.WriteEndElement();

                // Written in the same order and with the same child names as WindowMetrics, to
                // match the switch in Load.
                writer.WriteStartElement("DialogMetrics");
                writer.WriteStartElement("Top");
                writer.WriteString(this.DialogWindow["Top"].ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Left");
                writer.WriteString(this.DialogWindow["Left"].ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Width");
                writer.WriteString(this.DialogWindow["Width"].ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Height");
                writer.WriteString(this.DialogWindow["Height"].ToString());
                writer.WriteEndElement();
                writer.WriteEndElement();

                if (this.AnalogsTable.Count > 0)
                {
                    writer.WriteStartElement("AnalogsTable");
                    foreach (DataGridColumn column in this.AnalogsTable)
                    {
                        writer.WriteStartElement("Column");
                        // DisplayIndex and Width are written as attributes and the header as
                        // element text, the three things Load reads back. Header is an object and
                        // ToString is called on it, so it must not be null.
                        writer.WriteAttributeString("position", column.DisplayIndex.ToString());
                        // Load takes back only plain numbers and the exact text Auto, and keeps
                        // the default width for anything else it finds here.
                        writer.WriteAttributeString("width", column.Width.ToString());
                        writer.WriteString(column.Header.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                // The other five tables are written with the same Column layout, each under its
                // own section name.
                if (this.DigitalsTable.Count > 0)
                {
                    writer.WriteStartElement("DigitalsTable");
                    foreach (DataGridColumn column in this.DigitalsTable)
                    {
                        writer.WriteStartElement("Column");
                        writer.WriteAttributeString("position", column.DisplayIndex.ToString());
                        writer.WriteAttributeString("width", column.Width.ToString());
                        writer.WriteString(column.Header.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                if (this.CDCCalcsTable.Count > 0)
                {
                    writer.WriteStartElement("CDCCalcsTable");
                    foreach (DataGridColumn column in this.CDCCalcsTable)
                    {
                        writer.WriteStartElement("Column");
                        writer.WriteAttributeString("position", column.DisplayIndex.ToString());
                        writer.WriteAttributeString("width", column.Width.ToString());
                        writer.WriteString(column.Header.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                if (this.CDCEventsTable.Count > 0)
                {
                    writer.WriteStartElement("CDCEventsTable");
                    foreach (DataGridColumn column in this.CDCEventsTable)
                    {
                        writer.WriteStartElement("Column");
                        writer.WriteAttributeString("position", column.DisplayIndex.ToString());
                        writer.WriteAttributeString("width", column.Width.ToString());
                        writer.WriteString(column.Header.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                if (this.PMUCalcsTable.Count > 0)
                {
                    writer.WriteStartElement("PMUCalcsTable");
                    foreach (DataGridColumn column in this.PMUCalcsTable)
                    {
                        writer.WriteStartElement("Column");
                        writer.WriteAttributeString("position", column.DisplayIndex.ToString());
                        writer.WriteAttributeString("width", column.Width.ToString());
                        writer.WriteString(column.Header.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                // Last table; like the others, it is skipped when its list is empty.
                if (this.PMUEventsTable.Count > 0)
                {
                    writer.WriteStartElement("PMUEventsTable");
                    foreach (DataGridColumn column in this.PMUEventsTable)
                    {
                        writer.WriteStartElement("Column");
                        writer.WriteAttributeString("position", column.DisplayIndex.ToString());
                        writer.WriteAttributeString("width", column.Width.ToString());
                        writer.WriteString(column.Header.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                // Closes Settings; WriteEndDocument then closes any element still open.
                writer.WriteEndElement();
                writer.WriteEndDocument();
            }
        }
    }
}
