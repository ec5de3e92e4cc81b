/*
 * Builds a side-by-side, colour-coded report of the differences between two JSON configurations
 * and shows it in a scrollable flow document that can also be printed. The constructor keeps both
 * JSON strings and adds the header rows. Window_Loaded parses the strings and walks the top-level
 * sections in a fixed order: plain objects go to compareTokens, arrays of id-led objects go to
 * compareLists, and analog channels go to compareAnalogSignals, which passes trigger details down
 * to compareAnalogTrigger and compareTriggerProperty. Each comparer builds a list of DiffItem rows
 * and hands it to tableAddList, which adds one table row group per section. Between sections
 * Window_Loaded records scroll offsets, and the menu handlers jump to them later.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Xps;
using System.IO.Packaging;
using System.IO;
using System.Windows.Markup;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using DFR_Configuration_Editor.Model;

namespace DFR_Configuration_Editor.Dialogs
{
    /// <summary>
    /// Interaction logic for Compare.xaml
    /// </summary>
    public partial class Compare : Window
    {
        /// <summary>
        /// Maps analog trigger property keys to the labels shown in the report.
        /// compareTriggerProperty looks up every key it is given here, so each property named in
        /// compareAnalogTrigger must have an entry or the indexer throws KeyNotFoundException.
        /// </summary>
        public static Dictionary<string, string> TriggerPropertyName { get; } = new Dictionary<string, string>
        {
            { "dead_band_upper_limit", "dead band upper limit" },
            { "hysteresis", "hysteresis" },
            { "neg_seq_delay", "negative seq delay" },
            { "neg_seq_over_trigger", "negative seq over trigger" },
            { "op_limit_force_max", "operation limiter maximized" },
            { "op_limit", "operation limiter" },
            { "over_trigger", "over trigger" },
            { "over_delay", "over trigger delay" },
            { "pos_seq_delay", "positive seq delay" },
            { "pos_seq_over_trigger", "positive seq over trigger" },
            { "pos_seq_under_delay", "positive seq under delay" },
            { "pos_seq_under_trigger", "positive seq under trigger" },
            { "delta_delay", "rate of change delay" },
            { "delta_trigger", "rate of change trigger" },
            { "reclose_holdoff", "reclose holdoff" },
            { "under_trigger", "under trigger" },
            { "under_delay", "under trigger delay" },
            { "v_smoothing_tc", "voltage smoothing" },
            { "zero_seq_delay", "zero seq delay" },
            { "zero_seq_over_trigger", "zero seq over trigger" },
        };

        /// <summary>
        /// One report row: the text for the left and right columns, plus the kind of row, which
        /// makeTableRow uses to pick bold text and a background colour.
        /// </summary>
        public class DiffItem
        {
            /// <summary>
            /// Row kind; it controls only styling, never which text is shown.
            /// </summary>
            public Diff diff { get; set; }
            /// <summary>
            /// Text for the left configuration's column; a single space is used for an empty cell
            /// so the row keeps its height.
            /// </summary>
            public string leftString { get; set; }
            /// <summary>
            /// Text for the right configuration's column, with the same single-space convention for
            /// an empty cell.
            /// </summary>
            public string rightString { get; set; }
        }
        /// <summary>
        /// The numeric values matter. Comparers compute 0 for equal and 2 for different and cast
        /// that straight to Diff, so 0 and 2 must stay none and diff. The extra-channel code in
        /// compareAnalogSignals casts -1 and 1 to del and add.
        /// </summary>
        public enum Diff
        {
            /// <summary>
            /// Unstyled row, used for equal values, blank spacers and "no differences" lines.
            /// </summary>
            none = 0,
            /// <summary>
            /// Value present only on the right; the row is shaded light green.
            /// </summary>
            add = 1,
            /// <summary>
            /// Value differs between the two sides; the row is shaded light salmon. Its value 2 is
            /// also the per-difference weight that the comparers add up.
            /// </summary>
            diff = 2,
            /// <summary>
            /// Bold row that opens one list item or channel.
            /// </summary>
            subtitle = 3,
            /// <summary>
            /// Bold, light blue section heading.
            /// </summary>
            title = 4,
            /// <summary>
            /// Value present only on the left; the row is shaded tomato red.
            /// </summary>
            del = -1
        }

        /// <summary>
        /// Raw JSON text of the left configuration. It is kept until Window_Loaded parses it.
        /// </summary>
        private string left;
        /// <summary>
        /// Raw JSON text of the right configuration, parsed in Window_Loaded together with the left
        /// one.
        /// </summary>
        private string right;

        /// <summary>
        /// Vertical scroll offset for the Analog Signals section, set in Window_Loaded and used by
        /// menuAnalogs_Click.
        /// </summary>
        private double analogs_bookmark;
        /// <summary>
        /// Vertical scroll offset for the Digital Signals section.
        /// </summary>
        private double digitals_bookmark;
        /// <summary>
        /// Vertical scroll offset for the CDC section. It stays 0 when CDC is absent, and the CDC
        /// menu item then stays hidden.
        /// </summary>
        private double cdc_bookmark;
        /// <summary>
        /// Vertical scroll offset for the PMU section. It stays 0 when PMU is absent, and the PMU
        /// menu item then stays hidden.
        /// </summary>
        private double pmu_bookmark;

        public Compare(string[] leftHdr, string leftStr, string[] rightHdr, string rightStr)
        {
            // Must run first, because banner, footer and table are created by the XAML loaded
            // here.
            InitializeComponent();

            // Only the JSON strings are stored here. The comparison runs in Window_Loaded because
            // its bookmarks read scroll offsets from the laid-out scroller.
            left = leftStr;
            right = rightStr;

            // Adds the current date and time under the banner, so a printed report shows when it
            // was produced.
            Run now = new Run
            {
                Text = string.Format("\n{0} {1}", DateTime.Now.ToLongDateString(), DateTime.Now.ToLongTimeString()),
                FontSize = 12,
                FontStyle = FontStyles.Italic,
                Foreground = Brushes.Gray
            };
            banner.Inlines.Add(now);

            // Reads the informational version of the running assembly for the footer. Single()
            // throws unless exactly one such attribute is present.
            string version = ((System.Reflection.AssemblyInformationalVersionAttribute)System.Reflection.Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(System.Reflection.AssemblyInformationalVersionAttribute), false).Single()).InformationalVersion;
            footer.Inlines.Add(new Run("Belvatia Tech DFR+ Configurator version " + version));

            // The header rows go into their own first row group. Every later section adds a
            // separate group through tableAddList.
            table.RowGroups.Add(new TableRowGroup());
            table.RowGroups.First().Rows.Add(makeTableRow(new DiffItem { diff = Diff.none, leftString = leftHdr[0], rightString = rightHdr[0] }));
            table.RowGroups.First().Rows.Add(makeTableRow(new DiffItem { diff = leftHdr[1].Equals(rightHdr[1]) ? Diff.none : Diff.diff, leftString = leftHdr[1], rightString = rightHdr[1] }));
            table.RowGroups.First().Rows.Add(makeTableRow(new DiffItem { diff = Diff.none, leftString = leftHdr[2], rightString = rightHdr[2] }));
            // A blank spacer row separates the header from the first section.
            table.RowGroups.First().Rows.Add(makeTableRow(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " }));
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // JObject.Parse throws on text that is not a JSON object, so both inputs must be
            // complete configuration objects.
            JObject jLeft = JObject.Parse(left);
            JObject jRight = JObject.Parse(right);

            // Sections are compared in report order, and the bookmark steps depend on that order.
            // Each bookmark must be taken just before its own section is appended.
            compareTokens("Information", jLeft["information"], jRight["information"]);
            // Optional sections are included according to global model flags, not according to
            // whether the JSON actually contains them.
            if (DFR_Configuration_Editor.Model.Information.Properties.has_SCM)
                compareTokens("SCM", jLeft["scm"], jRight["scm"]);
            compareTokens("Memory", jLeft["memory"], jRight["memory"]);
            compareTokens("Communications", jLeft["communications"], jRight["communications"]);
            compareLists("Fault Processors", jLeft["fault_processors"], jRight["fault_processors"]);

            // Scrolling to the bottom and forcing layout makes VerticalOffset reflect everything
            // added so far, so it can serve as the position of the next section.
            scroller.ScrollToBottom();
            scroller.UpdateLayout();
            // The bookmark is the current bottom offset plus three quarters of the viewport, so a
            // jump leaves the end of the previous section in the top quarter of the view. For
            // example, with offset 1000 and viewport 400 the bookmark is 1300, and the new section
            // starts 100 units below the top. If the content still fits in the view the offset is
            // 0 and the bookmark is 0.
            this.analogs_bookmark = scroller.VerticalOffset > 0 ? scroller.VerticalOffset + 3.0 * scroller.ViewportHeight / 4.0 : 0.0;
            compareAnalogSignals(jLeft["analog_signals"], jRight["analog_signals"]);

            compareLists("Digital Groups", jLeft["digital_groups"], jRight["digital_groups"]);

            // Same bookmark step as for the analogs, taken after Digital Groups so that the jump
            // lands on Digital Signals.
            scroller.ScrollToBottom();
            scroller.UpdateLayout();
            this.digitals_bookmark = scroller.VerticalOffset > 0 ? scroller.VerticalOffset + 3.0 * scroller.ViewportHeight / 4.0 : 0.0;
            compareLists("Digital Signals", jLeft["digital_signals"], jRight["digital_signals"]);

            if (DFR_Configuration_Editor.Model.Information.Properties.has_CDC)
            {
                // The CDC bookmark is taken only when CDC is shown, and its menu item is revealed
                // at the same time.
                scroller.ScrollToBottom();
                scroller.UpdateLayout();
                this.cdc_bookmark = scroller.VerticalOffset > 0 ? scroller.VerticalOffset + 3.0 * scroller.ViewportHeight / 4.0 : 0.0;
                menuCDC.Visibility = Visibility.Visible;

                compareTokens("CDC Processor", jLeft["cdc_processor"], jRight["cdc_processor"]);
                compareLists("CDC Analog Calculations", jLeft["cdc_analog_calcs"], jRight["cdc_analog_calcs"]);
                compareLists("CDC Digital Events", jLeft["cdc_digital_events"], jRight["cdc_digital_events"]);
            }

            if (DFR_Configuration_Editor.Model.Information.Properties.has_PMU)
            {
                // The PMU bookmark and menu item follow the same pattern as CDC.
                scroller.ScrollToBottom();
                scroller.UpdateLayout();
                this.pmu_bookmark = scroller.VerticalOffset > 0 ? scroller.VerticalOffset + 3.0 * scroller.ViewportHeight / 4.0 : 0.0;
                menuPMU.Visibility = Visibility.Visible;

                compareTokens("PMU Processor", jLeft["pmu_processor"], jRight["pmu_processor"]);
                compareLists("PMU Analog Calculations", jLeft["pmu_analog_calcs"], jRight["pmu_analog_calcs"]);
                compareLists("PMU Digital Events", jLeft["pmu_digital_events"], jRight["pmu_digital_events"]);
            }

            // The bookmark steps leave the view scrolled down, so the report is returned to its
            // top before the user sees it.
            scroller.ScrollToTop();
        }

        /// <summary>
        /// Builds a two-cell row, left text then right text, and styles the whole row by kind. Rows
        /// of kind none get neither bold text nor a background.
        /// </summary>
        private TableRow makeTableRow(DiffItem item)
        {
            TableRow row = new TableRow();
            row.Cells.Add(new TableCell(new Paragraph(new Run(item.leftString))));
            row.Cells.Add(new TableCell(new Paragraph(new Run(item.rightString))));
            switch(item.diff)
            {
                case Diff.title:
                    row.FontWeight = FontWeights.Bold;
                    row.Background = Brushes.LightBlue;
                    break;
                case Diff.subtitle:
                    row.FontWeight = FontWeights.Bold;
                    break;
                case Diff.diff:
                    row.Background = Brushes.LightSalmon;
                    break;
                case Diff.add:
                    row.Background = Brushes.LightGreen;
                    break;
                case Diff.del:
                    row.Background = Brushes.Tomato;
                    break;
            }
            return row;
        }

        /// <summary>
        /// Each call wraps one section's rows in a new TableRowGroup and appends it after the
        /// groups already in the table.
        /// </summary>
        private void tableAddList(List<DiffItem> list)
        {
            TableRowGroup group = new TableRowGroup();
            foreach(var item in list)
            {
                group.Rows.Add(makeTableRow(item)); 
            }
            table.RowGroups.Add(group);
        }


        /// <summary>
        /// Compares two flat JSON objects property by property and appends the rows as one section.
        /// A null side counts as zero properties, and if both are empty no section is added at all.
        /// Only equal property counts lead to a value-by-value comparison; otherwise the larger
        /// side is listed in full as deleted or added.
        /// </summary>
        private void compareTokens(string header, JToken jLeft, JToken jRight)
        {
            List<DiffItem> listDiff = new List<DiffItem>();
            List<DiffItem> listAll = new List<DiffItem>();

            int nLeft = jLeft == null ? 0 : jLeft.Count();
            int nRight = jRight == null ? 0 : jRight.Count();

            if (nLeft + nRight == 0)
                return;

            // The title row goes into listAll, while the property rows are gathered in listDiff.
            // That lets the body be swapped for a single "no differences" line when nothing
            // differs.
            listAll.Add(new DiffItem { diff = Diff.title, leftString = header, rightString = header });

            // Starting at 1 means that when the counts differ, the rows are always shown even
            // though no value was compared.
            int diff = 1;
            if (nLeft == nRight)
            {
                diff = 0;
                // Each left property is looked up on the right by name, and the two values are
                // compared as JSON tokens. r is 0 or 2, so diff ends up as twice the number of
                // differing values. For example, two changed values out of five give 4.
                foreach (JToken item in jLeft)
                {
                    JProperty p = (JProperty)item;
                    // Labels turn underscores into spaces and are indented two spaces under the
                    // section title.
                    string str = "  " + p.Name.Replace('_',' ') + ": ";
                    int r = jRight.SelectToken(p.Name).Equals(p.Value) ? 0 : 2;
                    listDiff.Add(new DiffItem { diff = (Diff)r, leftString = str + p.Value?.ToString(), rightString = str + jRight.SelectToken(p.Name)?.ToString() });
                    diff += r;
                }
            }
            else if (nLeft > nRight)
            {
                // The left side has more properties, so every left property is shown as deleted
                // with a blank right cell. Properties the two sides share are not compared in this
                // case.
                foreach (JToken item in jLeft)
                {
                    JProperty p = (JProperty)item;
                    string str = "  " + p.Name.Replace('_', ' ') + ": ";
                    listDiff.Add(new DiffItem { diff = Diff.del, leftString = str + p.Value?.ToString(), rightString = " " });
                }
            }
            else
            {
                // The right side has more properties, so every right property is shown as added
                // with a blank left cell.
                foreach (JToken item in jRight)
                {
                    JProperty p = (JProperty)item;
                    string str = "  " + p.Name.Replace('_', ' ') + ": ";
                    listDiff.Add(new DiffItem { diff = Diff.add, leftString = " ", rightString = str + p.Value?.ToString() });
                }
            }

            if (diff > 0)
                listAll.AddRange(listDiff);
            else
                listAll.Add(new DiffItem { diff = Diff.none, leftString = "  no differences", rightString = "  no differences" });
            // A blank spacer row closes the section.
            listAll.Add(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " });
            tableAddList(listAll);
        }

        /// <summary>
        /// Compares two JSON arrays of objects with a merge walk. The value of each object's first
        /// property acts as its id. Matching ids are compared field by field, and a lower unmatched
        /// id is reported as deleted (left) or added (right), which relies on both arrays being
        /// sorted ascending by that id. Matched objects with no differences are left out of the
        /// report.
        /// </summary>
        private void compareLists(string header, JToken leftList, JToken rightList)
        {
            int diff;
            int count = 0;
            List<DiffItem> listAll = new List<DiffItem>(); 
            listAll.Add(new DiffItem { diff = Diff.title, leftString = header, rightString = header });

            int nLeft = leftList.Count();
            int nRight = rightList.Count();
            int iLeft = 0;
            int iRight = 0;
            // Both indices advance as in a sorted merge. For example, left ids [1,2,4] against
            // right ids [1,3,4] give: 1 compared, 2 deleted, 3 added, 4 compared.
            while (iLeft < nLeft && iRight < nRight)
            {
                JObject jLeft = leftList[iLeft] as JObject;
                JObject jRight = rightList[iRight] as JObject;
                // Each step builds its rows separately, starting with a spacer, and they reach
                // listAll only if the step found something.
                List<DiffItem> diffList = new List<DiffItem>();

                diffList.Add(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " });
                diff = 0;
                int ncount = 0;
                bool isFirst = true;
                // Ids are compared as JSON tokens. When they are equal, all left properties are
                // compared against the right object by name.
                if (((JProperty)jLeft.First).Value.Equals(((JProperty)jRight.First).Value))
                {
                    foreach (JProperty p in jLeft.Properties())
                    {
                        string pName = "  " + p.Name.Replace('_', ' ') + ": ";
                        // The first property is the id itself. It becomes the bold subtitle
                        // showing both sides instead of being compared.
                        if (isFirst)
                        {
                            isFirst = false;
                            diffList.Add(new DiffItem { diff = Diff.subtitle, leftString = pName + p.Value?.ToString(), rightString = pName + jRight.SelectToken(p.Name)?.ToString() });
                        }
                        else if (p.Name.Equals("frequency_trigger"))
                        {
                            diff = compareBoardFrequencyTrigger(jLeft[p.Name], jRight[p.Name], ref diffList);
                            ncount += diff;
                        }
                        else
                        {
                            // Any other property scores 0 when equal and 2 when different, and
                            // that score is cast to the row kind.
                            diff = jRight.SelectToken(p.Name).Equals(p.Value) ? 0 : 2;
                            diffList.Add(new DiffItem { diff = (Diff)diff, leftString = pName + p.Value?.ToString(), rightString = pName + jRight.SelectToken(p.Name)?.ToString() });
                            ncount += diff;
                        }
                    }
                    iLeft++;
                    iRight++;
                }
                else if(int.Parse(((JProperty)jLeft.First).Value.ToString()) < int.Parse(((JProperty)jRight.First).Value.ToString()))
                {
                    // An unmatched object always counts as a difference, so its rows are always
                    // shown.
                    ncount++;
                    foreach (JProperty p in jLeft.Properties())
                    {
                        string str = "  " + p.Name.Replace('_', ' ') + ": " + p.Value?.ToString();
                        // The left object is missing on the right. Its first property is the
                        // subtitle, the rest are marked deleted, and the right cells are blank.
                        diffList.Add(new DiffItem { diff = isFirst ? Diff.subtitle : Diff.del, leftString = str, rightString = " "});
                        isFirst = false;
                    }
                    iLeft++;
                }
                else
                {
                    ncount++;
                    foreach (JProperty p in jRight.Properties())
                    {
                        string str = "  " + p.Name.Replace('_', ' ') + ": " + p.Value?.ToString();
                        // The right object is missing on the left. Its first property is the
                        // subtitle, the rest are marked added, and the left cells are blank.
                        diffList.Add(new DiffItem { diff = isFirst ? Diff.subtitle : Diff.add, leftString = " ", rightString = str});
                        isFirst = false;
                    }
                    iRight++;
                }

                if (ncount > 0)
                    listAll.AddRange(diffList);
                count += ncount;
            }

            // Objects left over on either side after the merge are all unmatched, so each one adds
            // 1 to the count. That keeps the "no differences" line away whenever leftovers exist.
            count += (nLeft - iLeft + nRight - iRight);

            // Remaining left objects have ids beyond the right list's end and are listed as
            // deleted.
            while (iLeft < nLeft)
            {
                bool isFirst = true;
                listAll.Add(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " });
                foreach (JProperty p in ((JObject)leftList[iLeft]).Properties())
                {
                    string str = "  " + p.Name.Replace('_', ' ') + ": " + p.Value?.ToString();
                    listAll.Add(new DiffItem { diff = isFirst ? Diff.subtitle : Diff.del, leftString = str, rightString = " " });
                    isFirst = false;
                }
                iLeft++;
            }

            // Remaining right objects have ids beyond the left list's end and are listed as added.
            while (iRight < nRight)
            {
                bool isFirst = true;
                listAll.Add(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " });
                foreach (JProperty p in ((JObject)rightList[iRight]).Properties())
                {
                    string str = "  " + p.Name.Replace('_', ' ') + ": " + p.Value?.ToString();
                    listAll.Add(new DiffItem { diff = isFirst ? Diff.subtitle : Diff.add, leftString = " ", rightString = str });
                    isFirst = false;    
                }
                iRight++;
            }

            // A zero count means every matched object was equal and nothing was left unmatched.
            if (count == 0)
                listAll.Add(new DiffItem { diff = Diff.none, leftString = "  no differences", rightString = "  no differences" });
            listAll.Add(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " });
            tableAddList(listAll);
        }

        /// <summary>
        /// Appends a "frequency trigger" header to the caller's list, then either one row per
        /// nested field or a single indented "no differences" line. Fields are taken from the left
        /// object and looked up on the right by name. The return value is 2 per differing field,
        /// which the caller adds to its own count.
        /// </summary>
        private int compareBoardFrequencyTrigger(JToken jLeft, JToken jRight, ref List<DiffItem> diff)
        {
            int count = 0;
            List<DiffItem> list = new List<DiffItem>();
            diff.Add(new DiffItem { diff = Diff.none, leftString = "  frequency trigger: ", rightString = "  frequency trigger: " });
            foreach (JToken item in jLeft)
            {
                JProperty p = (JProperty)item;
                string str = "    " + p.Name.Replace('_', ' ') + ": ";
                // The same 0 or 2 scoring as the other comparers, indented one level deeper than
                // the outer properties.
                int r = jRight.SelectToken(p.Name).Equals(p.Value) ? 0 : 2;
                list.Add(new DiffItem { diff = (Diff)r, leftString = str + p.Value?.ToString(), rightString = str + jRight.SelectToken(p.Name)?.ToString() });
                count += r;
            }

            if (count > 0)
                diff.AddRange(list);
            else
                diff.Add(new DiffItem { diff = Diff.none, leftString = "    no differences", rightString = "    no differences" });

            return count;
        }


        /// <summary>
        /// Compares analog channels position by position up to the shorter list, then lists the
        /// surplus channels of the longer side. Unlike compareLists there is no id matching, so a
        /// channel inserted on one side shifts every later comparison by one.
        /// </summary>
        private void compareAnalogSignals(JToken leftSignals, JToken rightSignals)
        {
            int diff = 0;
            int count = 0;
            List<DiffItem> listAll = new List<DiffItem>();
            listAll.Add(new DiffItem { diff = Diff.title, leftString = "Analog Signals", rightString = "Analog Signals" });

            int nLeft = leftSignals.Count();
            int nRight = rightSignals.Count();
            // Only the first nChannel positions exist on both sides; for example, 8 against 6
            // channels gives 6 paired comparisons and 2 surplus channels.
            int nChannel = (nLeft < nRight) ? nLeft : nRight;

            for (int i = 0; i < nChannel; i++)
            {
                bool isFirst = true;
                int ncount = 0;
                // Rows for one channel are gathered separately, starting with a spacer, and added
                // only when ncount shows a difference.
                List<DiffItem> list = new List<DiffItem>();

                list.Add(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " });

                foreach (JProperty p in leftSignals[i])
                {
                    // The first property is taken as the channel identifier and becomes the
                    // subtitle. Its diff is reset to 0 so that it adds nothing to ncount.
                    if(isFirst) 
                    {
                        isFirst = false;
                        diff = 0;
                        string str = "  analog channel ";
                        list.Add(new DiffItem { diff = Diff.subtitle, leftString = str + p.Value?.ToString(), rightString = str + rightSignals[i].SelectToken(p.Name)?.ToString() });
                    }
                    else if (p.Name.Equals("trigger"))
                    {
                        // Triggers are compared first by trigger_type, looked up on the right with
                        // the path "trigger.trigger_type".
                        diff = rightSignals[i].SelectToken("trigger.trigger_type").Equals(p.Value["trigger_type"]) ? 0 : 2;
                        list.Add(new DiffItem { diff = (Diff)diff, leftString = "trigger: " + p.Value["trigger_type"]?.ToString(), rightString = "trigger: " + rightSignals[i].SelectToken("trigger.trigger_type")?.ToString() });
                        // The type-specific fields are compared only when the types match; their
                        // rows go straight into list through the ref argument, and their total
                        // becomes this property's weight. When the types differ, only the type row
                        // is shown, weighted 2.
                        if (diff == 0)
                            diff = compareAnalogTrigger(leftSignals[i].SelectToken(p.Name), rightSignals[i].SelectToken(p.Name), ref list);
                    }
                    else
                    {
                        string str = "  " + p.Name.Replace('_', ' ') + ": ";
                        diff = rightSignals[i].SelectToken(p.Name).Equals(p.Value) ? 0 : 2;
                        list.Add(new DiffItem { diff = (Diff)diff, leftString = str + p.Value?.ToString(), rightString = str + rightSignals[i].SelectToken(p.Name)?.ToString() });
                    }
                    // Every branch sets diff before this line, so each property adds 0 or its
                    // weight to the channel's count.
                    ncount += diff;
                }

                if(ncount > 0)
                    listAll.AddRange(list);
                count += ncount;
            }

            int nq = 0;
            JToken jSpecial = null;
            // diff is reused as a side marker: -1 means the surplus channels are on the left and 1
            // means they are on the right. Cast to Diff, these give the del and add row kinds.
            if(nLeft > nRight)
            {
                diff = -1;
                nq = nLeft;
                jSpecial = leftSignals;
            }
            else if(nLeft < nRight)
            {
                diff = 1;
                nq = nRight;
                jSpecial = rightSignals;
            }

            // nq is the longer side's full length, not the surplus. Any length mismatch therefore
            // makes count non-zero, which keeps the "no differences" line away.
            count += nq;

            if(nq > 0)
            {
                // Surplus channels run from index nChannel up to the longer side's length.
                for (int i = nChannel; i < nq; i++)
                {
                    listAll.Add(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " });
                    bool isFirst = true;
                    foreach (JProperty p in jSpecial[i])
                    {
                        // Trigger objects of surplus channels are not listed; only their plain
                        // properties appear.
                        if (p.Name != "trigger")
                        {
                            string str = "  " + p.Name.Replace('_', ' ') + ": ";
                            // The text goes into the column of the side that has the channel, and
                            // the other cell is a single space.
                            string sLeft = diff < 0 ? str + p.Value?.ToString() : " ";
                            string sRight = diff > 0 ? str + p.Value?.ToString() : " ";

                            // The first listed property also gets a bold subtitle row, placed just
                            // before its coloured row.
                            if (isFirst)
                            {
                                isFirst = false;
                                listAll.Add(new DiffItem { diff = Diff.subtitle, leftString = sLeft, rightString = sRight });
                            }

                            listAll.Add(new DiffItem { diff = (Diff)diff, leftString = sLeft, rightString = sRight });
                        }
                    }
                }
            }

            if (count == 0)
                listAll.Add(new DiffItem { diff = Diff.none, leftString = "  no differences", rightString = "  no differences" });
            listAll.Add(new DiffItem { diff = Diff.none, leftString = " ", rightString = " " });
            tableAddList(listAll);
        }

        /// <summary>
        /// Selects which trigger properties to compare from the left trigger's type and appends one
        /// row per property to the caller's list through compareTriggerProperty. The return value
        /// is 2 per differing property. OFF and LINE compare nothing and return 0.
        /// </summary>
        private int compareAnalogTrigger(JToken leftTrigger, JToken rightTrigger, ref List<DiffItem> diff)
        {
            int count = 0;

            List<DiffItem> list = new List<DiffItem>();
            // The type is read from the left trigger only. Callers reach this point only after
            // checking that both sides have the same trigger_type.
            Analog.TriggerType t = Analog.GetTriggerType((string)leftTrigger["trigger_type"]); 
            switch (t)
            {
                // In each case, the order of the calls below is the order of the rows in the
                // report.
                case Analog.TriggerType.SP_TOT:
                    count += compareTriggerProperty("op_limit_force_max", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("op_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("over_delay", leftTrigger, rightTrigger, ref diff);
                    break;
                case Analog.TriggerType.AMPS_3:
                    count += compareTriggerProperty("op_limit_force_max", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("op_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("neg_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("neg_seq_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("zero_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("zero_seq_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("pos_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("pos_seq_delay", leftTrigger, rightTrigger, ref diff);
                    break;
                case Analog.TriggerType.VOLTS_1:
                    count += compareTriggerProperty("op_limit_force_max", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("op_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("reclose_holdoff", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("v_smoothing_tc", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("dead_band_upper_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("delta_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("delta_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("hysteresis", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("under_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("under_delay", leftTrigger, rightTrigger, ref diff);
                    break;
                case Analog.TriggerType.VOLTS_1X:
                    count += compareTriggerProperty("op_limit_force_max", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("op_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("reclose_holdoff", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("v_smoothing_tc", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("dead_band_upper_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("under_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("under_delay", leftTrigger, rightTrigger, ref diff);
                    break;
                case Analog.TriggerType.VOLTS_3:
                    count += compareTriggerProperty("op_limit_force_max", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("op_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("reclose_holdoff", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("v_smoothing_tc", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("neg_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("neg_seq_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("zero_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("zero_seq_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("dead_band_upper_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("delta_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("delta_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("hysteresis", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("pos_seq_under_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("pos_seq_under_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("pos_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    break;
                case Analog.TriggerType.VOLTS_3X:
                    count += compareTriggerProperty("op_limit_force_max", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("op_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("reclose_holdoff", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("v_smoothing_tc", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("neg_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("neg_seq_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("zero_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("zero_seq_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("dead_band_upper_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("pos_seq_under_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("pos_seq_under_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("pos_seq_over_trigger", leftTrigger, rightTrigger, ref diff);
                    break;
                case Analog.TriggerType.VOLTS_DC:
                    count += compareTriggerProperty("op_limit_force_max", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("op_limit", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("v_smoothing_tc", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("over_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("over_delay", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("under_trigger", leftTrigger, rightTrigger, ref diff);
                    count += compareTriggerProperty("under_delay", leftTrigger, rightTrigger, ref diff);
                    break;
                // These trigger types carry no type-specific properties, so no rows are added.
                case Analog.TriggerType.OFF:
                case Analog.TriggerType.LINE:
                    break;
                default:
                    foreach (JToken item in leftTrigger)
                    {
                        JProperty p = (JProperty)item;
                        string str = "    " + TriggerPropertyName[((string)p.Value)] + ": ";
                        int r = rightTrigger.SelectToken(p.Name).Equals(p.Value) ? 0 : 2;
                        list.Add(new DiffItem { diff = (Diff)r, leftString = str + p.Value?.ToString(), rightString = str + rightTrigger.SelectToken(p.Name)?.ToString() });
                        count += r;
                    }
                    break;
            }

            return count;
        }

        /// <summary>
        /// Compares one named trigger property on both sides and appends a row labelled from
        /// TriggerPropertyName with both values. It returns 0 when the tokens are equal and 2 when
        /// they differ, which is also cast to the row kind.
        /// </summary>
        private int compareTriggerProperty(string prop, JToken leftTrigger, JToken rightTrigger, ref List<DiffItem> diff)
        {
            string str = "    " + TriggerPropertyName[prop] + ": ";
            int result = rightTrigger.SelectToken(prop).Equals(leftTrigger.SelectToken(prop)) ? 0 : 2;
            diff.Add(new DiffItem { diff = (Diff)result, leftString = str + leftTrigger.SelectToken(prop)?.ToString(), rightString = str + rightTrigger.SelectToken(prop)?.ToString() });
            return result;
        }

        private void menuPrint_Click(object sender, RoutedEventArgs e)
        {
            // Nothing is printed if the dialog is cancelled; ShowDialog returns true only when it
            // is confirmed.
            PrintDialog printDialog = new PrintDialog();
            if (printDialog.ShowDialog() == true)
            {
                // The on-screen document is cloned by a XAML save and load round trip, so the page
                // settings below change only the printed copy. The names banner, table and footer
                // are then cleared on the clone.
                MemoryStream stream = new MemoryStream();
                XamlWriter.Save(flowdoc, stream);
                stream.Position = 0;
                FlowDocument doc = System.Windows.Markup.XamlReader.Load(stream) as FlowDocument;

                // The page width follows the printer's printable area. An infinite column width
                // keeps the text in one column instead of the default multi-column flow.
                doc.PageWidth = printDialog.PrintableAreaWidth;
                doc.ColumnWidth = double.PositiveInfinity;
                // Padding of 72 device-independent units, which is three quarters of an inch at 96
                // units per inch, on every side.
                doc.PagePadding = new Thickness(72);
                (doc.FindName("banner") as Paragraph).Name = null;
                (doc.FindName("table") as Table).Name = null;
                (doc.FindName("footer") as Paragraph).Name = null;

                // The clone is printed through its paginator, and the print job is named "DFR+
                // Compare".
                IDocumentPaginatorSource idpSource = doc;
                printDialog.PrintDocument(idpSource.DocumentPaginator, "DFR+ Compare");
            }
        }

        private void menuClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void menuAnalogs_Click(object sender, RoutedEventArgs e)
        {
            // Jumps to the offset recorded before the Analog Signals section was built.
            scroller.ScrollToVerticalOffset(analogs_bookmark);
        }

        private void menuDigitals_Click(object sender, RoutedEventArgs e)
        {
            // Jumps to the offset recorded before the Digital Signals section was built.
            scroller.ScrollToVerticalOffset(digitals_bookmark);
        }

        private void menuCDC_Click(object sender, RoutedEventArgs e)
        {
            // Jumps to the CDC offset, which is only recorded when CDC is present.
            scroller.ScrollToVerticalOffset(cdc_bookmark);
        }

        private void menuPMU_Click(object sender, RoutedEventArgs e)
        {
            // Jumps to the PMU offset, which is only recorded when PMU is present.
            scroller.ScrollToVerticalOffset(pmu_bookmark);
        }

        /// <summary>
        /// A FlowDocumentScrollViewer handles mouse wheel input itself. This handler marks the
        /// event handled and raises a new MouseWheel event on the viewer's parent, so the wheel
        /// scrolls the enclosing content instead.
        /// </summary>
        private void FlowDocumentScrollViewer_PreviewMouseWheel(object sender, MouseWheelEventArgs e)
        {
            // The handled check skips events that another handler has already consumed.
            if (sender is FlowDocumentScrollViewer && !e.Handled)
            {
                e.Handled = true;
                var eventArg = new MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta);
                eventArg.RoutedEvent = MouseWheelEvent;
                eventArg.Source = sender;
                // The parent is taken from the logical Parent of the viewer, and it must be a
                // UIElement to raise the event.
                var parent = ((Control)sender).Parent as UIElement;
                parent.RaiseEvent(eventArg);
            }
        }
    }
}
