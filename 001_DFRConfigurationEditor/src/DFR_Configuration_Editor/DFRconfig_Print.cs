/*
 * Builds a printable WPF FlowDocument that summarizes a DFR configuration, then sends it to a
 * printer the user picks in the print dialog. The constructor builds the whole document at once.
 * It writes a title paragraph with the current date, time and caller header, then a fixed order of
 * section tables, then a version footer. Each section helper turns model or view-model data into
 * TableRowGroups using the two makeTableRow overloads and appends one Table per section heading
 * and one per item to the shared printdoc, so append order is print order. print() only lays out
 * and paginates what the constructor built, so it must be called on a fully constructed instance.
 */
using MdXaml;
using System;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows;
using System.Windows.Controls;
using DFR_Configuration_Editor.ViewModel;
using DFR_Configuration_Editor.Model;
using static DFR_Configuration_Editor.CurveContainer;

namespace DFR_Configuration_Editor
{
    /// <summary>
    /// Holds one document per instance: every section is appended during construction, and nothing
    /// here clears or rebuilds printdoc afterwards.
    /// </summary>
    class DFRconfig_Print
    {
        /// <summary>
        /// Shared by every print helper and by print(). The helpers only append Blocks, so the
        /// order of the calls in the constructor decides the order of the sections on paper.
        /// </summary>
        FlowDocument printdoc = new FlowDocument();

        //=============================================================================================
        public DFRconfig_Print(string header, Information information, Memory memory, Communications communications,
                               AnalogSignalViewModel analogsVM, DigitalSignalViewModel digitalsVM,
                               CDCCalculationViewModel cdcVM, PMUCalculationViewModel pmuVM)
        {
            // Reused for each inline and paragraph in the title block. A fresh Run is assigned
            // before each Inlines.Add, so no element is added twice.
            Run run;
            Paragraph para;

            // The first Run holds the title at 16 pt. The later Runs added to this paragraph set
            // their own FontSize and override it.
            para = new Paragraph(new Run("Belvatia Tech DFR Config"));
            para.FontSize = 16;
            run = new Run();
            // The leading newline puts the timestamp on its own line inside the same paragraph.
            // The time is taken when the object is built, not when print() is called, so a delayed
            // print shows the construction time.
            run.Text = String.Format("\n{0} {1}", DateTime.Now.ToLongDateString(), DateTime.Now.ToLongTimeString());
            run.FontSize = 12;
            run.FontStyle = FontStyles.Italic;
            run.Foreground = Brushes.Gray;
            para.Inlines.Add(run);
            run = new Run();
            // The two newlines leave one empty line between the timestamp and the caller-supplied
            // header text.
            run.Text = String.Format("\n\n{0}", header);
            para.Inlines.Add(run);
            printdoc.Blocks.Add(para);

            // Each call appends its own tables to printdoc, so reordering these calls reorders the
            // sections on the printed page.
            printInformation(information);
            printMemory(memory);
            printCommunications(communications);
            printAnalogSignals(analogsVM);
            // The same digital view model feeds both the group section and the signal section, so
            // groups always print before the signals that refer to them.
            printDigitalGroups(digitalsVM);
            printDigitalSignals(digitalsVM);

            // The flag is read from the static Information.Properties, not from the information
            // argument. This section therefore depends on global state set elsewhere, and cdcVM is
            // only dereferenced when has_CDC is true.
            if (Information.Properties.has_CDC)
            {
                printCDCCalcs(cdcVM);
                printCDCEvents(cdcVM);
            }
            // Same rule as the CDC block: pmuVM is only touched when the static has_PMU flag is
            // set, so a caller may pass an unused view model when PMU is off.
            if (Information.Properties.has_PMU)
            {
                printPMUCalcs(pmuVM);
                printPMUEvents(pmuVM);
            }

            // Reads the informational version from the executing assembly's attributes. Indexing
            // [0] requires that attribute to be present; if it is absent, the returned array is
            // empty and construction throws before the footer is added.
            String appVersionString = ((System.Reflection.AssemblyInformationalVersionAttribute[])System.Reflection.Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(System.Reflection.AssemblyInformationalVersionAttribute), false))[0].InformationalVersion;
            // The leading newline separates the footer from the last table. This is the final
            // block appended, so it always prints last.
            Paragraph end = new Paragraph(new Run("\nBelvatia Tech DFR+ Configurator version " + appVersionString));
            end.FontSize = 12;
            printdoc.Blocks.Add(end);
        }

        //=============================================================================================
        TableRow makeTableRow(int style, String text)
        {
            // Builds a one-cell row for the label-style sections. The style number picks the
            // formatting: 1 is plain, 2 has an orange background, 3 is a bold light-blue section
            // heading, 4 is a bold item heading, and any other value falls through to plain.
            // Formatting is set on the row, so the single cell inherits it.
            var row = new TableRow();
            row.Cells.Add(new TableCell(new Paragraph(new Run(text))));
            // Styles 1 and default are both plain, so an unknown style number such as 7 still
            // produces a visible, unformatted row rather than failing.
            switch (style)
            {
                case 1: // default 
                    break;
                case 2:
                    row.Background = Brushes.Orange;
                    break;
                case 3:
                    row.FontWeight = FontWeights.Bold;
                    row.Background = Brushes.LightBlue;
                    break;
                case 4:
                    row.FontWeight = FontWeights.Bold;
                    break;
                default:
                    break;
            }
            return row;
        }

        //=============================================================================================
        TableRow makeTableRow(String name, String sec, string pri, String units)
        {
            // Builds a five-cell row for the trigger tables: a blank spacer cell, then name,
            // secondary value, primary value and units. This matches the five TableColumns that
            // printAnalogTrigger defines. The collection initializer calls Add on the existing
            // Cells collection rather than replacing it.
            var row = new TableRow()
            {
                Cells = { new TableCell(new Paragraph(new Run(" "))),
                          new TableCell(new Paragraph(new Run(name))),
                          new TableCell(new Paragraph(new Run(sec))),
                          new TableCell(new Paragraph(new Run(pri))),
                          new TableCell(new Paragraph(new Run(units))) }
            };

            return row;
        }

        //=============================================================================================
        void printInformation(Information information)
        {
            // Every section follows the same layout: a style 3 heading, a blank row, indented
            // field rows, and a closing blank row, all in one group inside one Table.
            TableRowGroup group = new TableRowGroup();

            group.Rows.Add(makeTableRow(3, "Information"));
            group.Rows.Add(makeTableRow(1, " "));
            group.Rows.Add(makeTableRow(1, "  Station Name: " + information.station_name));
            group.Rows.Add(makeTableRow(1, "  Record Label: " + information.record_label));
            // Numeric fields are converted with ToString() and no format, so the printed text
            // follows the current culture.
            group.Rows.Add(makeTableRow(1, "  Number of Analog Inputs: " + information.number_of_analogs.ToString()));
            group.Rows.Add(makeTableRow(1, "  Number of Digital Inputs: " + information.number_of_digitals.ToString()));
            group.Rows.Add(makeTableRow(1, "  IRIG-B Input: Channel " + information.irigb_channel.ToString()));
            group.Rows.Add(makeTableRow(1, " "));

            // Each section gets its own Table with the same Arial 12 pt font. The font is set per
            // table, so changing it means editing every helper.
            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);
        }

        //=============================================================================================
        void printMemory(Memory memory)
        {
            TableRowGroup group = new TableRowGroup();
            // The boolean is turned into a word before the rows are built, because it is printed
            // on the same row as the minimum record length.
            String prc028 = memory.prc_028 ? "Enabled" : "Disabled";

            group.Rows.Add(makeTableRow(3, "Memory"));
            group.Rows.Add(makeTableRow(1, " "));
            group.Rows.Add(makeTableRow(1, "  Line Frequency: " + memory.line_frequency.ToString() + " Hz"));
            group.Rows.Add(makeTableRow(1, "  Sample Clock : " + memory.sample_clock.ToString() + " Hz"));
            // Rounding to three decimals keeps the seconds readable; for example, 0.16666 prints
            // as 0.167. Math.Round uses round-half-to-even by default.
            group.Rows.Add(makeTableRow(1, "  Pre-Fault Data: " + Math.Round(memory.prefault_seconds, 3).ToString() + " seconds"));
            group.Rows.Add(makeTableRow(1, "  Post-Fault Data: " + Math.Round(memory.postfault_seconds, 3).ToString() + " seconds"));
            group.Rows.Add(makeTableRow(1, "  Min-Fault Data: " + Math.Round(memory.minfault_seconds, 3).ToString() + " seconds"));
            group.Rows.Add(makeTableRow(1, "  Max-Fault Data: " + Math.Round(memory.maxfault_seconds, 3).ToString() + " seconds"));
            // Two settings share one row, separated by " / ": the rounded minimum record length
            // and the PRC 028 state from above.
            group.Rows.Add(makeTableRow(1, "  Min Record Length: " + Math.Round(memory.min_record_size, 3).ToString() + " seconds  /  PRC 028: " + prc028));
            group.Rows.Add(makeTableRow(1, "  Memory Limit: " + memory.memory_limit_mb.ToString() + " MB"));
            // memory_overwrite is concatenated as is. A non-string value prints through its own
            // ToString().
            group.Rows.Add(makeTableRow(1, "  Memory Overwrite: " + memory.memory_overwrite));
            group.Rows.Add(makeTableRow(1, " "));

            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);
        }

        //=============================================================================================
        void printCommunications(Communications communications)
        {
            TableRowGroup group = new TableRowGroup();

            group.Rows.Add(makeTableRow(3, "Communications"));
            group.Rows.Add(makeTableRow(1, " "));
            // The three port speeds print unformatted, so each appears exactly as its ToString()
            // renders it.
            group.Rows.Add(makeTableRow(1, "  Local COM Speed: " + communications.modem_port_speed.ToString()));
            group.Rows.Add(makeTableRow(1, "  COM1 Port Speed: " + communications.com1_port_speed.ToString()));
            group.Rows.Add(makeTableRow(1, "  COM2 Port Speed: " + communications.com2_port_speed.ToString()));
            group.Rows.Add(makeTableRow(1, " "));

            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);
        }

        //=============================================================================================
        void printAnalogSignals(AnalogSignalViewModel vm)
        {
            // The section heading goes into its own Table first. After that, each analog channel
            // adds a details table immediately followed by its trigger table, so the trigger
            // settings sit directly under their channel.
            TableRowGroup group = new TableRowGroup();
            group.Rows.Add(makeTableRow(3, "Analog Signals"));

            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);

            foreach (AnalogSignal aSignal in vm.AnalogSignals)
            {
                // A fresh group is needed for each channel, because the previous one now belongs
                // to a table already in printdoc.
                group = new TableRowGroup();

                group.Rows.Add(makeTableRow(4, "  Analog Channel " + aSignal.channel_number.ToString()));
                group.Rows.Add(makeTableRow(1, "  Description: " + aSignal.identifier));
                group.Rows.Add(makeTableRow(1, "  Graph Label: " + aSignal.graph_label));
                group.Rows.Add(makeTableRow(1, "  Graph Units: " + aSignal.graph_units));
                group.Rows.Add(makeTableRow(1, "  CT/PT Ratio: " + aSignal.ctpt_ratio));
                // Both maxima are rounded to whole numbers. The cast selects the double overload
                // of Math.Round for the secondary value; for example, 150.5 rounds to 150 and
                // 151.5 to 152 under half-to-even.
                group.Rows.Add(makeTableRow(1, "  Primary Max: " + Math.Round(aSignal.primary_max_value, 0).ToString() + "  /  Secondary Max: " + Math.Round((double)aSignal.secondary_max_value, 0).ToString()));
                group.Rows.Add(makeTableRow(1, "  Signal Type: " + aSignal.signal_type));
                // Group, phase and IV pair share one row, separated by " / ".
                group.Rows.Add(makeTableRow(1, "  Group: " + aSignal.group.ToString() + "  /  Phase: " + aSignal.phase.ToString() + "  /  IV Pair: " + aSignal.iv_pair.ToString()));
                // This row shows trigger_type as text. The trigger table below branches on
                // triggerType instead, so the heading line and the detail rows come from different
                // members.
                group.Rows.Add(makeTableRow(1, "  Trigger: " + aSignal.trigger.trigger_type));

                table = new Table();
                table.FontFamily = new FontFamily("Arial");
                table.FontSize = 12;
                table.RowGroups.Add(group);

                printdoc.Blocks.Add(table);

                // The ratio object is built from the signal's CT/PT ratio so that
                // printAnalogTrigger can turn each secondary setting into its primary-side text.
                CTPT_TurnsRatio ctpt = new CTPT_TurnsRatio(aSignal.ctpt_ratio);
                printAnalogTrigger(ctpt, aSignal.trigger);
            }
        }

        //=============================================================================================
        void printAnalogTrigger(CTPT_TurnsRatio ctpt, AnalogTrigger trigger)
        {
            // Prints one analog trigger as a five-column table. The trigger type decides which
            // settings appear. Secondary values come straight from the trigger, and primary values
            // come from ctpt.GetPrimary on the same secondary value.
            TableRowGroup group = new TableRowGroup();

            // These rows are built once per call. Each branch that uses them adds each one exactly
            // once, so a single row never needs to sit in two places in the group.
            var blankLine = makeTableRow(1, " ");
            // The header row labels the value columns: the spacer and name cells stay blank, and
            // Secondary, Primary and Units sit over their columns in semi-bold gray.
            var columns = makeTableRow(" ", "Secondary", "Primary", "Units");
            columns.FontWeight = FontWeights.SemiBold;
            columns.Foreground = Brushes.Gray;
            // The force-to-zero flag wins over force-to-max. Only when both are false is op_limit
            // shown, with one decimal and "ms"; for example, 12.34 becomes "12.3 ms".
            String limiter = trigger.op_limit_force_zero ? "0.0" : trigger.op_limit_force_max ? "maximized" : String.Format("{0:0.0} ms", trigger.op_limit);
            // Every branch except LINE, OFF and default puts this word on the "Trigger" row.
            String status = trigger.trigger_enabled ? "Enabled" : "Disabled";

            // Each branch lists only the settings that apply to its trigger type. LINE points the
            // reader to phase C, OFF adds no rows so an empty table is still appended, and
            // unrecognized values get a marker row.
            switch (trigger.triggerType)
            {
                case Analog.TriggerType.LINE:
                    // The note goes in the name column. The value columns stay blank, so no
                    // secondary, primary or units are printed for this channel.
                    group.Rows.Add(makeTableRow("See phase C of this group for trigger info", " ", " ", " "));
                    break;

                case Analog.TriggerType.OFF:
                    break;

                case Analog.TriggerType.VOLTS_1:
                    // Settings that are not scaled by the CT/PT ratio go in the secondary column
                    // with their units written into the text. Their primary and units cells stay
                    // blank.
                    group.Rows.Add(makeTableRow("Trigger " + status, " ", " ", " "));
                    group.Rows.Add(makeTableRow("Operation Limiter", limiter, " ", " "));
                    group.Rows.Add(makeTableRow("Reclose Holdoff", String.Format("{0:0.0} ms", trigger.reclose_holdoff), " ", " "));
                    group.Rows.Add(makeTableRow("Voltage Smoothing", String.Format("{0:0.00} sec", trigger.v_smoothing_tc), " ", " "));
                    group.Rows.Add(blankLine);
                    group.Rows.Add(columns);
                    // Voltage thresholds fill all three value columns: one-decimal secondary, the
                    // converted primary, and "Volts".
                    group.Rows.Add(makeTableRow("Dead Band Upper Limit", trigger.dead_band_upper_limit.ToString("0.0"), ctpt.GetPrimary(trigger.dead_band_upper_limit), "Volts"));
                    // Rate-of-change, delay and hysteresis values are percentages or times, so
                    // they have no primary value and carry their unit in the units column.
                    group.Rows.Add(makeTableRow("Rate of Change Trigger", trigger.delta_trigger.ToString("0.0"), " ", "% per cycle"));
                    group.Rows.Add(makeTableRow("Rate of Change Delay", trigger.delta_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Hysteresis", trigger.hysteresis.ToString("0.0"), " ", "ms"));
                    // Over thresholds print with two decimals, while under thresholds print with
                    // one; for example, 132.456 shows as "132.46" here but as "132.5" in the Under
                    // Trigger row.
                    group.Rows.Add(makeTableRow("Over Trigger", trigger.over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.over_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Under Trigger", trigger.under_trigger.ToString("0.0"), ctpt.GetPrimary(trigger.under_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Under Trigger Delay", trigger.under_delay.ToString("0.0"), " ", "ms"));
                    break;

                // VOLTS_1X prints the VOLTS_1 rows without the rate-of-change and hysteresis rows.
                case Analog.TriggerType.VOLTS_1X:
                    group.Rows.Add(makeTableRow("Trigger " + status, " ", " ", " "));
                    group.Rows.Add(makeTableRow("Operation Limiter", limiter, " ", " "));
                    group.Rows.Add(makeTableRow("Reclose Holdoff", String.Format("{0:0.0} ms", trigger.reclose_holdoff), " ", " "));
                    group.Rows.Add(makeTableRow("Voltage Smoothing", String.Format("{0:0.00} sec", trigger.v_smoothing_tc), " ", " "));
                    group.Rows.Add(blankLine);
                    group.Rows.Add(columns);
                    group.Rows.Add(makeTableRow("Dead Band Upper Limit", trigger.dead_band_upper_limit.ToString("0.0"), ctpt.GetPrimary(trigger.dead_band_upper_limit), "Volts"));
                    group.Rows.Add(makeTableRow("Over Trigger", trigger.over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.over_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Under Trigger", trigger.under_trigger.ToString("0.0"), ctpt.GetPrimary(trigger.under_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Under Trigger Delay", trigger.under_delay.ToString("0.0"), " ", "ms"));
                    break;

                // The three-phase voltage trigger adds negative-, zero- and positive-sequence
                // thresholds with their delays, plus the dead band, rate-of-change and hysteresis
                // rows.
                case Analog.TriggerType.VOLTS_3:
                    group.Rows.Add(makeTableRow("Trigger " + status, " ", " ", " "));
                    group.Rows.Add(makeTableRow("Operation Limiter", limiter, " ", " "));
                    group.Rows.Add(makeTableRow("Reclose Holdoff", String.Format("{0:0.0} ms", trigger.reclose_holdoff), " ", " "));
                    group.Rows.Add(makeTableRow("Voltage Smoothing", String.Format("{0:0.00} sec", trigger.v_smoothing_tc), " ", " "));
                    group.Rows.Add(blankLine);
                    group.Rows.Add(columns);
                    group.Rows.Add(makeTableRow("Negative Sequence Over Trigger", trigger.neg_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.neg_seq_over_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Negative Sequence Delay", trigger.neg_seq_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Zero Sequence Over Trigger", trigger.zero_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.zero_seq_over_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Zero Sequence Delay", trigger.zero_seq_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Dead Band Upper Limit", trigger.dead_band_upper_limit.ToString("0.0"), ctpt.GetPrimary(trigger.dead_band_upper_limit), "Volts"));
                    group.Rows.Add(makeTableRow("Rate of Change Trigger", trigger.delta_trigger.ToString("0.0"), " ", "% per cycle"));
                    group.Rows.Add(makeTableRow("Rate of Change Delay", trigger.delta_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Hysteresis", trigger.hysteresis.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Positive Sequence Under Trigger", trigger.pos_seq_under_trigger.ToString("0.0"), ctpt.GetPrimary(trigger.pos_seq_under_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Positive Sequence Under Trigger Delay", trigger.pos_seq_under_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Positive Sequence Over Trigger", trigger.pos_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.pos_seq_over_trigger), "Volts"));
                    break;

                // VOLTS_3X matches VOLTS_3 but leaves out the rate-of-change and hysteresis rows.
                case Analog.TriggerType.VOLTS_3X:
                    group.Rows.Add(makeTableRow("Trigger " + status, " ", " ", " "));
                    group.Rows.Add(makeTableRow("Operation Limiter", limiter, " ", " "));
                    group.Rows.Add(makeTableRow("Reclose Holdoff", String.Format("{0:0.0} ms", trigger.reclose_holdoff), " ", " "));
                    group.Rows.Add(makeTableRow("Voltage Smoothing", String.Format("{0:0.00} sec", trigger.v_smoothing_tc), " ", " "));
                    group.Rows.Add(blankLine);
                    group.Rows.Add(columns);
                    group.Rows.Add(makeTableRow("Negative Sequence Over Trigger", trigger.neg_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.neg_seq_over_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Negative Sequence Delay", trigger.neg_seq_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Zero Sequence Over Trigger", trigger.zero_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.zero_seq_over_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Zero Sequence Delay", trigger.zero_seq_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Dead Band Upper Limit", trigger.dead_band_upper_limit.ToString("0.0"), ctpt.GetPrimary(trigger.dead_band_upper_limit), "Volts"));
                    group.Rows.Add(makeTableRow("Positive Sequence Under Trigger", trigger.pos_seq_under_trigger.ToString("0.0"), ctpt.GetPrimary(trigger.pos_seq_under_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Positive Sequence Under Trigger Delay", trigger.pos_seq_under_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Positive Sequence Over Trigger", trigger.pos_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.pos_seq_over_trigger), "Volts"));
                    break;

                // The DC voltage trigger has no reclose holdoff or dead band. Unlike the AC
                // voltage types, it prints an Over Trigger Delay.
                case Analog.TriggerType.VOLTS_DC:
                    group.Rows.Add(makeTableRow("Trigger " + status, " ", " ", " "));
                    group.Rows.Add(makeTableRow("Operation Limiter", limiter, " ", " "));
                    group.Rows.Add(makeTableRow("Voltage Smoothing", String.Format("{0:0.00} sec", trigger.v_smoothing_tc), " ", " "));
                    group.Rows.Add(blankLine);
                    group.Rows.Add(columns);
                    group.Rows.Add(makeTableRow("Over Trigger", trigger.over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.over_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Over Trigger Delay", trigger.over_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Under Trigger", trigger.under_trigger.ToString("0.0"), ctpt.GetPrimary(trigger.under_trigger), "Volts"));
                    group.Rows.Add(makeTableRow("Under Trigger Delay", trigger.under_delay.ToString("0.0"), " ", "ms"));
                    break;

                case Analog.TriggerType.SP_TOT:
                    group.Rows.Add(makeTableRow("Trigger " + status, " ", " ", " "));
                    group.Rows.Add(makeTableRow("Operation Limiter", limiter, " ", " "));
                    group.Rows.Add(blankLine);
                    group.Rows.Add(columns);
                    // The units text names both quantities, because this trigger type prints the
                    // same row whether the channel measures current or voltage.
                    group.Rows.Add(makeTableRow("Over Trigger", trigger.over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.over_trigger), "Amps or Volts"));
                    group.Rows.Add(makeTableRow("Over Trigger Delay", trigger.over_delay.ToString("0.0"), " ", "ms"));
                    break;

                // The current trigger prints sequence thresholds in Amps. Its positive-sequence
                // row uses pos_seq_delay, not the pos_seq_under_delay used by the voltage types.
                case Analog.TriggerType.AMPS_3:
                    group.Rows.Add(makeTableRow("Trigger " + status, " ", " ", " "));
                    group.Rows.Add(makeTableRow("Operation Limiter", limiter, " ", " "));
                    group.Rows.Add(blankLine);
                    group.Rows.Add(columns);
                    group.Rows.Add(makeTableRow("Negative Sequence Over Trigger", trigger.neg_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.neg_seq_over_trigger), "Amps"));
                    group.Rows.Add(makeTableRow("Negative Sequence Delay", trigger.neg_seq_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Zero Sequence Over Trigger", trigger.zero_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.zero_seq_over_trigger), "Amps"));
                    group.Rows.Add(makeTableRow("Zero Sequence Delay", trigger.zero_seq_delay.ToString("0.0"), " ", "ms"));
                    group.Rows.Add(makeTableRow("Positive Sequence Over Trigger", trigger.pos_seq_over_trigger.ToString("0.00"), ctpt.GetPrimary(trigger.pos_seq_over_trigger), "Amps"));
                    group.Rows.Add(makeTableRow("Positive Sequence Delay", trigger.pos_seq_delay.ToString("0.0"), " ", "ms"));
                    break;

                default:
                    // Without this row, an unknown trigger type would leave an empty table with no
                    // sign of what happened.
                    group.Rows.Add(makeTableRow("Unknown Trigger Type", " ", " ", " "));
                    break;
            }

            // Five columns are declared to match the five cells from makeTableRow(name, sec, pri,
            // units). The single-cell rows used elsewhere do not go through this table.
            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.Columns.Add(new TableColumn());
            table.Columns.Add(new TableColumn());
            table.Columns.Add(new TableColumn());
            table.Columns.Add(new TableColumn());
            table.Columns.Add(new TableColumn());
            // GridLength(double) is an absolute width in device-independent units of 1/96 inch: 20
            // for the spacer, 220 for the label, 70 for secondary and 60 for primary. The units
            // column gets no explicit width.
            table.Columns[0].Width = new GridLength(20);
            table.Columns[1].Width = new GridLength(220);
            table.Columns[2].Width = new GridLength(70);
            table.Columns[3].Width = new GridLength(60);
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);
        }

        //=============================================================================================
        void printDigitalGroups(DigitalSignalViewModel vm)
        {
            // Uses the same heading-then-one-table-per-item pattern as the analog signals, without
            // a trigger table.
            TableRowGroup group = new TableRowGroup();
            group.Rows.Add(makeTableRow(3, "Digital Groups"));

            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);

            foreach (DigitalGroup dGroup in vm.DigitalGroups)
            {
                group = new TableRowGroup();

                group.Rows.Add(makeTableRow(4, "  Digital Group " + dGroup.group_number.ToString()));
                group.Rows.Add(makeTableRow(1, "  Description: " + dGroup.identifier));
                group.Rows.Add(makeTableRow(1, "  Graph Label: " + dGroup.graph_label));
                // The operation limiter and abnormal delay print with plain ToString(), with no
                // unit or fixed decimals, unlike the analog trigger limiter.
                group.Rows.Add(makeTableRow(1, "  Operation Limiter: " + dGroup.op_limit.ToString()));
                group.Rows.Add(makeTableRow(1, "  Abnormal Delay: " + dGroup.abnormal_delay.ToString()));

                table = new Table();
                table.FontFamily = new FontFamily("Arial");
                table.FontSize = 12;
                table.RowGroups.Add(group);

                printdoc.Blocks.Add(table);
            }
        }

        //=============================================================================================
        void printDigitalSignals(DigitalSignalViewModel vm)
        {
            // Digital inputs follow the same pattern, each with its own style 4 heading row.
            TableRowGroup group = new TableRowGroup();
            group.Rows.Add(makeTableRow(3, "Digital Signals"));

            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);

            foreach (DigitalSignal dSignal in vm.DigitalSignals)
            {
                group = new TableRowGroup();

                group.Rows.Add(makeTableRow(4, "  Digital Input " + dSignal.channel_number.ToString()));
                // This reads the group number through the linked group object, so each signal's
                // digital_group must be set for this row to be built.
                group.Rows.Add(makeTableRow(1, "  Digital Group: " + dSignal.digital_group.group_number.ToString()));
                group.Rows.Add(makeTableRow(1, "  Description: " + dSignal.identifier));
                group.Rows.Add(makeTableRow(1, "  Graph Label: " + dSignal.graph_label));
                group.Rows.Add(makeTableRow(1, "  Normal State: " + dSignal.normal_state));
                group.Rows.Add(makeTableRow(1, "  Event Type: " + dSignal.event_type));

                table = new Table();
                table.FontFamily = new FontFamily("Arial");
                table.FontSize = 12;
                table.RowGroups.Add(group);

                printdoc.Blocks.Add(table);
            }
        }

        //=============================================================================================
        void printCDCCalcs(CDCCalculationViewModel vm)
        {
            TableRowGroup group = new TableRowGroup();
            // CDC calculations print under the DDR heading. This method and printCDCEvents run
            // only when has_CDC is set.
            group.Rows.Add(makeTableRow(3, "DDR Analog Calculations"));

            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);

            foreach (CDCCalculation cdcCalc in vm.CDCCalculations)
            {
                group = new TableRowGroup();

                group.Rows.Add(makeTableRow(4, "  Channel Number " + cdcCalc.channel_number.ToString()));
                group.Rows.Add(makeTableRow(1, "  Calculation: " + cdcCalc.calculation));
                group.Rows.Add(makeTableRow(1, "  Description: " + cdcCalc.description));
                group.Rows.Add(makeTableRow(1, "  Graph Label: " + cdcCalc.graph_label));
                group.Rows.Add(makeTableRow(1, "  Signal Type: " + cdcCalc.signal_type));
                // The three grouping fields share one row, in the same format as the analog
                // channels.
                group.Rows.Add(makeTableRow(1, "  Group: " + cdcCalc.signal_group.ToString() + "  /  Phase: " + cdcCalc.phase.ToString() + "  /  IV Pair: " + cdcCalc.iv_pair.ToString()));

                table = new Table();
                table.FontFamily = new FontFamily("Arial");
                table.FontSize = 12;
                table.RowGroups.Add(group);

                printdoc.Blocks.Add(table);
            }
        }

        //=============================================================================================
        void printCDCEvents(CDCCalculationViewModel vm)
        {
            // The table variable is declared first and reassigned for the heading and for each
            // event.
            Table table;
            TableRowGroup group = new TableRowGroup();
            group.Rows.Add(makeTableRow(3, "DDR Digital Events"));

            table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);

            foreach (CDCDigitalEvent cdcEvent in vm.CDCDigitalEvents)
            {
                group = new TableRowGroup();

                // Style 4 makes the group number the bold heading of each CDC event.
                group.Rows.Add(makeTableRow(4, "  Group Number: " + cdcEvent.group_number.ToString()));
                group.Rows.Add(makeTableRow(1, "  Description: " + cdcEvent.description));
                group.Rows.Add(makeTableRow(1, "  Graph Label: " + cdcEvent.graph_label));
                table = new Table();
                table.FontFamily = new FontFamily("Arial");
                table.FontSize = 12;
                table.RowGroups.Add(group);

                printdoc.Blocks.Add(table);
            }
        }

        //=============================================================================================
        void printPMUCalcs(PMUCalculationViewModel vm)
        {
            TableRowGroup group = new TableRowGroup();
            // PMU calculations use the same row layout as the CDC calculations, read from the PMU
            // view model.
            group.Rows.Add(makeTableRow(3, "DDR/PMU Analog Calculations"));

            Table table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);

            foreach (PMUCalculation pmuCalc in vm.PMUCalculations)
            {
                group = new TableRowGroup();

                // Style 4 makes the channel number the bold heading of each PMU calculation.
                group.Rows.Add(makeTableRow(4, "  Channel Number " + pmuCalc.channel_number.ToString()));
                group.Rows.Add(makeTableRow(1, "  Calculation: " + pmuCalc.calculation));
                group.Rows.Add(makeTableRow(1, "  Description: " + pmuCalc.description));
                group.Rows.Add(makeTableRow(1, "  Graph Label: " + pmuCalc.graph_label));
                group.Rows.Add(makeTableRow(1, "  Signal Type: " + pmuCalc.signal_type));
                group.Rows.Add(makeTableRow(1, "  Group: " + pmuCalc.signal_group.ToString() + "  /  Phase: " + pmuCalc.phase.ToString() + "  /  IV Pair: " + pmuCalc.iv_pair.ToString()));

                table = new Table();
                table.FontFamily = new FontFamily("Arial");
                table.FontSize = 12;
                table.RowGroups.Add(group);

                printdoc.Blocks.Add(table);
            }
        }

        //=============================================================================================
        void printPMUEvents(PMUCalculationViewModel vm)
        {
            Table table;
            TableRowGroup group = new TableRowGroup();
            // PMU digital events print the same three fields as CDC events.
            group.Rows.Add(makeTableRow(3, "DDR/PMU Digital Events"));

            table = new Table();
            table.FontFamily = new FontFamily("Arial");
            table.FontSize = 12;
            table.RowGroups.Add(group);

            printdoc.Blocks.Add(table);

            foreach (PMUDigitalEvent pmuEvent in vm.PMUDigitalEvents)
            {
                group = new TableRowGroup();

                // This row uses style 1, so the PMU event group number prints plain, while the CDC
                // event section prints its group number bold.
                group.Rows.Add(makeTableRow(1, "  Group Number: " + pmuEvent.group_number.ToString()));
                group.Rows.Add(makeTableRow(1, "  Description: " + pmuEvent.description));
                group.Rows.Add(makeTableRow(1, "  Graph Label: " + pmuEvent.graph_label));
                table = new Table();
                table.FontFamily = new FontFamily("Arial");
                table.FontSize = 12;
                table.RowGroups.Add(group);

                printdoc.Blocks.Add(table);
            }
        }

        //=============================================================================================
        //+++ Show dialog for printers +++
        //---------------------------------------------------------------------------------------------
        public void print()
        {
            // A new dialog is created on every call, so printer choices are not kept between
            // prints.
            PrintDialog printDialog = new PrintDialog();

            // show the print dialog
            bool? result = printDialog.ShowDialog();

            // check that a printer if found
            if (result == true)
            {
                // set the printer preferences
                printdoc.PageWidth = printDialog.PrintableAreaWidth;
                // An infinite column width stops the FlowDocument from splitting the page into
                // several text columns, so each table spans the full printable width.
                printdoc.ColumnWidth = Double.PositiveInfinity;
                // 72 device-independent units is three quarters of an inch of padding on every
                // side of the page.
                printdoc.PagePadding = new Thickness(72.0);

                // The paginator is reached through the IDocumentPaginatorSource interface that
                // FlowDocument implements, which is how PrintDocument accepts it.
                IDocumentPaginatorSource idpSource = printdoc;
                try
                {
                    // The second argument is the job name shown in the print queue. The document
                    // is paginated at this point using the width and padding set just above.
                    printDialog.PrintDocument(idpSource.DocumentPaginator, "DFR Config Print");
                }
                catch
                {
                    // Any exception from printing ends here, and only a message box is shown. The
                    // document stays unchanged, so print() can be called again.
                    MessageBox.Show("Print failed. If overwriting an existing PDF, the file may be open in a viewer.", "Error", MessageBoxButton.OK, MessageBoxImage.Error);
                }
            }
        }
    }
}
