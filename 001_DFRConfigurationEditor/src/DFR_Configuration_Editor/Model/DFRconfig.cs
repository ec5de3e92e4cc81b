/*
 * Builds one in-memory DFR+ configuration from already-parsed SCF, TCF and CCF file objects,
 * filling the header, information, sync clock, memory, communications, fault, signal, graph, CDC
 * and PMU sections. The main constructor runs in stages that depend on one another: fault programs
 * supply analog signals, digital groups and digital signals, and the later CDC and PMU stages look
 * up those lists to resolve digital group numbers and to adjust analog settings. Only the first
 * continuous program and the first PMU program are turned into processor sections. A section that
 * does not apply stays null, so code reading the model must expect null lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System_Configuration_File;
using Trigger_Configuration_File;

namespace DFR_Configuration_Editor.Model
{
    // supporting class to model the full of DFR+ Configuration file from a text file
    class DFRconfig
    {
        // file header info
        public string identifier { get; set; }
        /// <summary>
        /// Set to 1 by the parameterless constructor, which the main constructor always runs first.
        /// </summary>
        public int configuration_version { get; set; }
        /// <summary>
        /// Set only by the file-building constructor; it stays null after the parameterless
        /// constructor.
        /// </summary>
        public string timestamp { get; set; }

        // information tab properties
        public DFRconfig_Information information { get; set; } = null;

        // sync clock support section
        public DFRconfig_SyncClock scm { get; set; } = null;

        // memory tab properties
        public DFRconfig_Memory memory  { get; set; } = null;

        // communications tab properties
        public DFRconfig_Communications communications { get; set; } = null;

        // fault processor (TCF) tab properties
        public List<DFRconfig_Fault_Processor> fault_processors { get; set; } = null;

        // analog signals tab properties
        public List<DFRconfig_Analog_Signal> analog_signals { get; set; } = null;

        // digital tab properties
        public List<DFRconfig_Digital_Group> digital_groups { get; set; } = null;
        /// <summary>
        /// One entry per bit of each digital channel, so this list holds sixteen entries for every
        /// entry in digital_groups.
        /// </summary>
        public List<DFRconfig_Digital_Signal> digital_signals { get; set; } = null;

        // graphs tab properties
        public List<DFRconfig_Graph> graphs { get; set; } = null;

        // CDC DDR programming
        public DFRconfig_CDC_Processor cdc_processor { get; set; } = null;
        /// <summary>
        /// Created only when a continuous program has a valid CCF and a valid CDC program;
        /// otherwise it stays null.
        /// </summary>
        public List<DFRconfig_CDC_Analog_Calc> cdc_analog_calcs { get; set; } = null;
        /// <summary>
        /// Filled alongside cdc_analog_calcs, and null in the same cases.
        /// </summary>
        public List<DFRconfig_CDC_Digital_Event> cdc_digital_events { get; set; } = null;

        // PMU 
        public DFRconfig_PMU_Processor pmu_processor { get; set; } = null;
        /// <summary>
        /// Stays null when no PMU program exists or the CCF is invalid.
        /// </summary>
        public List<DFRconfig_PMU_Analog_Calc> pmu_analog_calcs { get; set; } = null;
        /// <summary>
        /// Null in the same cases as pmu_analog_calcs.
        /// </summary>
        public List<DFRconfig_PMU_Digital_Event> pmu_digital_events { get; set; } = null;

        // file checksum 
        public string file_check { get; set; } = null;

        #region Constructors
        /// <summary>
        /// Sets only the header defaults and leaves every section and list null.
        /// </summary>
        public DFRconfig()
        {
            // set default file parameters
            identifier = "Belvatia Tech DFR+ Configuration File";
            configuration_version = 1;
        }

        /// <summary>
        /// The this() call runs first, so the identifier and version defaults are in place before
        /// the sections are built.
        /// </summary>
        public DFRconfig(
            SCF_File scf,
            TCF_File tcf,
            CCF_File ccf,
            string time_stamp) : this()
        {
            timestamp = time_stamp;

            information = new DFRconfig_Information(scf, tcf);
            // Without a sync clock module flag in the information section, scm stays null.
            if (information.has_SCM) scm = new DFRconfig_SyncClock(tcf);
            memory = new DFRconfig_Memory(scf, tcf);
            communications = new DFRconfig_Communications(tcf);

            // These four lists are created empty here, so they are non-null even when no fault
            // program exists.
            fault_processors = new List<DFRconfig_Fault_Processor>();
            analog_signals = new List<DFRconfig_Analog_Signal>();
            digital_groups = new List<DFRconfig_Digital_Group>();
            digital_signals = new List<DFRconfig_Digital_Signal>();

            // add all TCF fault settings - and analogs and digitals that belong to a program
            for (int n = 0; n < tcf.boards; ++n)
            {
                // get fault program
                TCF_Program p = tcf.programs[n];

                // Only the first tcf.boards entries of tcf.programs are examined here, and only
                // fault programs add signals and groups. The CDC and PMU loops further down walk
                // every program.
                if (p.is_fault)
                {
                    // create a Fault_Program (TCF) object from the TCF_Program object
                    Fault_Program fp = new Fault_Program(p, tcf.scan_rate);

                    // create fault processor (TCF) object
                    DFRconfig_Fault_Processor ftp = new DFRconfig_Fault_Processor(fp, information.number_of_analogs);

                    // add fault processor(s)
                    fault_processors.Add(ftp);

                    // for this program, filter the signals in the SCF
                    List<SCF_ChannelDefinition> program_scf_subset = scf.GetSignalListForProgram(p.index, true);

                    // Each channel is tested for analog and digital separately, so the two blocks
                    // below are not mutually exclusive.
                    foreach (SCF_ChannelDefinition s in program_scf_subset)
                    {
                        // add analog signals and fault processor analog triggers
                        if (s.is_analog)
                        {
                            // add analog signal
                            DFRconfig_Analog_Signal analog_s = new DFRconfig_Analog_Signal(s);

                            // add trigger to the analog signal object
                            analog_s.trigger = new DFRconfig_Analog_Trigger(s, fp, scf);
                            // The analog must be in the list before the PMU stage runs, because
                            // that stage finds its entry by channel_number and overwrites its
                            // adjustments.
                            analog_signals.Add(analog_s);

                            // adjust pre-calibrated dead band values
                            if (analog_s.channel_number == ftp.frequency_trigger.channel_number)
                            {
                                // Dividing by (5.0 / secondary_max_value) is the same as
                                // multiplying by secondary_max_value / 5, rounded to one decimal.
                                // For example, a dead band of 0.5 with a secondary maximum of 150
                                // becomes 0.5 / 0.0333… = 15.0.
                                ftp.frequency_trigger.dead_band_upper_limit =
                                    Math.Round(ftp.frequency_trigger.dead_band_upper_limit / (5.0 / analog_s.secondary_max_value), 1);
                            }
                        }

                        // add digital groups and fault processor digital triggers
                        if (s.is_digital)
                        {
                            // add digital group (new)
                            DFRconfig_Digital_Group digital_g = new DFRconfig_Digital_Group(s, fp);
                            // The group constructor sets group_number = 2 * fault.index +
                            // (channel_id & 3). With fault index 1 and channel_id 6 that is 2 + 2
                            // = 4, so an unnamed group becomes "Digital Group 4".
                            if (String.IsNullOrEmpty(digital_g.identifier))
                            {
                                digital_g.identifier = String.Format("Digital Group {0}", digital_g.group_number);
                            }
                            // The CDC relay-bit case and the PMU event stage both search this list
                            // by channel_id, so it must be complete before they run.
                            digital_groups.Add(digital_g);

                            // add digital signals
                            for (ushort m = 0x8000; m > 0; m >>= 1)
                            {
                                // The enclosing loop shifts the mask right from 0x8000 until it
                                // reaches zero. That gives sixteen passes, highest bit first, so
                                // each digital channel yields exactly sixteen signals in bit order
                                // 0x8000 … 0x0001.
                                SCF_DigitalInputDefinition dispos = scf.GetDiscreteDigitalInput(s.channel_id, m);
                                // The signal's digital_group is computed with the same formula as
                                // the group's group_number, so signals and their group stay linked
                                // by number.
                                DFRconfig_Digital_Signal digital_s = new DFRconfig_Digital_Signal(s, dispos, fp);
                                digital_signals.Add(digital_s);
                            }
                        }

                    }
                }
            }

            // Graphs are built independently of the fault programs, directly from the SCF graph
            // tables.
            graphs = new List<DFRconfig_Graph>();
            // Indices 0 to 10 are passed in, and each one must be valid for both scf.graph_names
            // and scf.graphs.
            for (int n = 0; n < 11; ++n)
            {
                graphs.Add( new DFRconfig_Graph(scf, n) );
            }

            // Reset to null so that a configuration with no continuous program has no CDC section.
            cdc_processor = null;
            foreach (TCF_Program p in tcf.programs)
            {
                if (p.is_continuous)
                {
                    // When the CCF is not valid, a fixed CCF output rate of 60 is passed instead.
                    // The processor is kept, but the loop breaks before any calc or event list is
                    // created, so those lists stay null.
                    if (ccf.is_valid == false)
                    {
                        // CDC program without a CCF file, probably can't happen, but handle it
                        CDC_Program cdc_default = new CDC_Program(p, scf.collection_info.output_rate, (ushort)60);
                        cdc_processor = new DFRconfig_CDC_Processor(cdc_default);
                        break;
                    }
                    
                    // valid CDC program + CCF file
                    CDC_Program cdc = new CDC_Program(p, scf.collection_info.output_rate, ccf.collection_info.output_rate);
                    cdc_processor = new DFRconfig_CDC_Processor(cdc);

                    // The processor section is kept even when the program is not valid, but
                    // cdc_analog_calcs and cdc_digital_events stay null.
                    if (cdc.valid == false)
                    {
                        // CDC program unsupported for DDR
                        break;
                    }

                    // create output channel list
                    cdc_analog_calcs = new List<DFRconfig_CDC_Analog_Calc>();
                    // Both lists are created together, just before the calculation walk that fills
                    // them.
                    cdc_digital_events = new List<DFRconfig_CDC_Digital_Event>();

                    // create analog list from CCF+SCF (A-channels without special functions)
                    // create digital list from DCF+SCF ("D-channels" with special functions - trigger, filter)
                    foreach (CDC_Program.CDC_Calc c in cdc.calculations)
                    {
                        // The same collection order index is looked up in both files. The CCF
                        // lookup can return null; the three-phase power cases below handle that.
                        SCF_ChannelDefinition scf_channel = scf.GetSignalByCollectionOrderIndex(c.collection_order_index);
                        // cdc_channel supplies each calc's calculation_id and description. The
                        // description is its identifier from the third character on.
                        SCF_ChannelDefinition cdc_channel = ccf.GetSignalByCollectionOrderIndex(c.collection_order_index);

                        // Any action code not listed here reaches the default case, which throws
                        // and abandons building the whole configuration.
                        switch (c.action)
                        {
                            // With integer division, irigb_channel 1–16 maps to group 1 and 17–32
                            // maps to group 2. For example, 17 gives 1 + 16 / 16 = 2.
                            case 0xFBC5:
                                // IRIG-B 
                                DFRconfig_CDC_Digital_Event d1 = new DFRconfig_CDC_Digital_Event
                                {
                                    event_id = scf_channel.channel_id,
                                    digital_group = 1 + ((information.irigb_channel - 1) / 16),
                                    description = "IRIG-B Time Code"
                                };
                                // This event is built field by field, so event_id comes from the
                                // SCF channel rather than the CCF channel.
                                cdc_digital_events.Add(d1);
                                break;

                            // Channels whose IDs appear in this fixed list produce no event.
                            case 0xFA2C:
                                // Diff/Switch filtered relay bit
                                bool b = new ushort[] { 19, 51, 83, 115 }.Contains(scf_channel.channel_id);
                                if (!b)
                                {
                                    // Find returns the first group whose channel_id matches, or
                                    // null if the relay bit's channel was never added as a digital
                                    // group.
                                    DFRconfig_Digital_Group relay_group = digital_groups.Find(
                                        delegate (DFRconfig_Digital_Group s) { return s.channel_id == scf_channel.channel_id; }
                                    );
                                    // Uses the same mapping as the IRIG-B case so that relay bits
                                    // in the IRIG-B group are not added twice.
                                    int irigb_group = 1 + ((information.irigb_channel - 1) / 16);
                                    if (relay_group != null && relay_group.group_number != irigb_group)
                                    {
                                        // The event takes its ID and description from the CCF
                                        // channel, but its group number from the fault-derived
                                        // digital group.
                                        cdc_digital_events.Add(new DFRconfig_CDC_Digital_Event(cdc_channel, relay_group.group_number));
                                    }
                                }
                                break;

                            // Each single-output case adds one calc keyed by the CCF channel's
                            // channel_id and tied to the SCF analog's channel_number. Only the
                            // CDC.Calc kind differs from case to case.
                            case 0xFA41:
                                // instananeous DC
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.direct_current));
                                break;
                            
                            case 0xFA54:
                                // single phasor 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.phasor));
                                break;

                            case 0xFA51:
                                // sequencer 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.positive_sequence));
                                break;
                            
                            case 0xFA4A:
                                // instantaneous RMS 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.magnitude));
                                break;

                            case 0xFA47:
                                // three phase RMS average 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.magnitude3));
                                break;
                            
                            case 0xFA73:
                                // single phase frequency 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.frequency));
                                break;

                            case 0xFA66:
                                // enhanced three phase frequency 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.frequency3));
                                break;
                            
                            case 0xFACC:
                                // instantaneous complex power 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power));
                                break;

                            // When the CCF has no channel at this collection index, the
                            // three-phase power signal tied to the SCF channel's iv_pair is used
                            // instead. scf_channel is then replaced by the SCF signal at that CCF
                            // signal's dmaOrder, so channel_number refers to that signal.
                            case 0xFAAF:
                                // enhanced three phase complex power 
                                if (cdc_channel == null)
                                {
                                    cdc_channel = ccf.GetAssociated3PowerSignal(scf_channel.iv_pair);
                                    scf_channel = scf.GetSignalByCollectionOrderIndex(cdc_channel.dmaOrder());
                                }
                                // scf_channel may have been replaced just above, so channel_number
                                // can differ from the one looked up at the top of the loop.
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power3));
                                break;
                            
                            // Same handling as the case above, including the null fallback.
                            case 0xFAAC:
                                // enhanced three phase complex power 
                                if (cdc_channel == null)
                                {
                                    cdc_channel = ccf.GetAssociated3PowerSignal(scf_channel.iv_pair);
                                    scf_channel = scf.GetSignalByCollectionOrderIndex(cdc_channel.dmaOrder());
                                }
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power3));
                                break;
                            
                            // Two-output cases add the first calc from the channel at the current
                            // index. The second calc's CCF channel ID is the current collection
                            // order index ORed with a fixed high byte, for example index 0x05
                            // gives 0x0205.
                            case 0xFA6C:
                                // instantaneous complex power with phasor 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.phasor));
                                // cdc_channel is reassigned only after the first calc has been
                                // added, so the two calcs use different CCF channels but the same
                                // analog channel number.
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0x0200 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.frequency));
                                break;

                            // Follows the same 0x0200 pairing pattern as the case above, with
                            // magnitude as the first output.
                            case 0xFA5E:
                                // instantaneous complex power with filtered RMS 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.magnitude));
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0x0200 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.frequency));
                                break;

                            // The second CCF channel ID uses the 0x0A00 high byte, for example
                            // index 0x03 gives 0x0A03.
                            case 0xFA6A:
                                // instantaneous complex power with sequence and frequency 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.positive_sequence));
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0xA00 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.frequency3));
                                break;

                            // Uses the same 0x0A00 pairing as the case above, with magnitude3 as
                            // the first output.
                            case 0xFA5C:
                                // instantaneous complex power with filtered rms and frequency 
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.magnitude3));
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0xA00 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.frequency3));
                                break;
                            
                            // The second output uses the 0x0300 high byte.
                            case 0xFAC5:
                                // three phase phasor with enhanced three phase complex power
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.phasor));
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0x300 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power));
                                break;

                            // Same 0x0300 pairing as the case above, with magnitude as the first
                            // output.
                            case 0xFAB8:
                                // three phase filtered RMS with enhanced three phase complex power
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.magnitude));
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0x0300 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power));
                                break;

                            // The second output uses the 0x0B00 high byte. There is no null
                            // fallback here, unlike the three cases that follow.
                            case 0xFAB6:
                                // average RMS with enhanced three phase complex power
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.magnitude3));
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0x0B00 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power3));
                                break;

                            // Combines the iv_pair fallback with the 0x0B00 pairing.
                            case 0xFAB3:
                                // average rms with enhanced three phase complex power 
                                if (cdc_channel == null)
                                {
                                    cdc_channel = ccf.GetAssociated3PowerSignal(scf_channel.iv_pair);
                                    scf_channel = scf.GetSignalByCollectionOrderIndex(cdc_channel.dmaOrder());
                                }
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.magnitude3));
                                // If the fallback ran, the collection order index comes from the
                                // replacement SCF channel, so the second ID is formed from that
                                // index.
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0x0B00 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power3));
                                break;

                            // Same fallback and 0x0B00 pairing as the previous case, with
                            // positive_sequence as the first output.
                            case 0xFAC3:
                                // sequence vectors with enhanced three phase complex power
                                if (cdc_channel == null)
                                {
                                    cdc_channel = ccf.GetAssociated3PowerSignal(scf_channel.iv_pair);
                                    scf_channel = scf.GetSignalByCollectionOrderIndex(cdc_channel.dmaOrder());
                                }
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.positive_sequence));
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0x0B00 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power3));
                                break;

                            // This case is identical in structure to the 0xFAC3 case.
                            case 0xFAC0:
                                // sequence vectors with enhanced three phase complex power [average rms]
                                if (cdc_channel == null)
                                {
                                    cdc_channel = ccf.GetAssociated3PowerSignal(scf_channel.iv_pair);
                                    scf_channel = scf.GetSignalByCollectionOrderIndex(cdc_channel.dmaOrder());
                                }
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.positive_sequence));
                                cdc_channel = ccf.GetSignalByChannelID((ushort)(0x0B00 | scf_channel.collection_order_index));
                                cdc_analog_calcs.Add(new DFRconfig_CDC_Analog_Calc(cdc_channel, scf_channel.channel_number, CDC.Calc.power3));
                                break;

                            default:
                                // The exception leaves the object partly built, and any caller
                                // creating the configuration receives it instead.
                                throw new Exception("DFRconfig(scf, tcf, ccf) found an usupported action");
                        }
                    }

                    // sort the lists before leaving scope
                    cdc_analog_calcs.Sort(delegate (DFRconfig_CDC_Analog_Calc x, DFRconfig_CDC_Analog_Calc y) 
                        { return x.calculation_id.CompareTo(y.calculation_id); });
                    // Calcs are ordered by calculation_id and events by digital_group. List.Sort
                    // is not stable, so events sharing a group may change their relative order.
                    cdc_digital_events.Sort(delegate (DFRconfig_CDC_Digital_Event x, DFRconfig_CDC_Digital_Event y)
                        { return x.digital_group.CompareTo(y.digital_group); });

                    // Stops after the first continuous program; any later continuous program is
                    // ignored.
                    break;
                }
            }

            // Reset to null so that a configuration without a PMU program has no PMU section.
            pmu_processor = null;
            foreach(TCF_Program p in tcf.programs)
            {
                if (p.is_pmu)
                {
                    // create processing program
                    PMU_Program pmu = new PMU_Program(p);

                    // create output object
                    pmu_processor = new DFRconfig_PMU_Processor(pmu);

                    // add/fix analog input adjustments
                    foreach (PMU_Analog_Signal p_s in pmu.analog_signals)
                    {
                        // get the the signal
                        SCF_ChannelDefinition scf_channel = scf.GetSignalByCollectionOrderIndex(p_s.channel_index);
                        // Find returns null if this PMU analog was not collected by any fault
                        // program, since analog_signals comes only from fault programs.
                        DFRconfig_Analog_Signal c_s = analog_signals.Find(delegate (DFRconfig_Analog_Signal s) { return s.channel_number == scf_channel.channel_number; });

                        // fix the adjustments
                        c_s.time_delay = Math.Round(p_s.time_delay / 4096.0, 6);
                        // The raw values are divided by 4096 and rounded to six decimals. For
                        // example, a raw adc_scale of 8192 becomes 2.0.
                        c_s.adc_scale = Math.Round(p_s.adc_scale / 4096.0, 6);
                        // This value is also scaled by 1000, so a raw offset of 2048 becomes 1000
                        // × 2048 / 4096 = 500.
                        c_s.adc_offset = Math.Round(1000.0 * p_s.adc_offset / 4096.0, 6);
                        // Half a unit is subtracted before dividing, and the result is rounded to
                        // two decimals. For example, an angle_base of 175.032925 gives 174.532925
                        // / 174.532925 = 1.00.
                        c_s.phase_angle_adj = Math.Round((p_s.angle_base - 0.5) / 174.532925, 2);
                    }

                    // Unused channels get the same conversions as collected ones, but only when
                    // the SCF channel exists and is analog.
                    foreach(PMU_Unused_Channel p_u in pmu.unused_channels)
                    {
                        // get the the unused signal
                        SCF_ChannelDefinition scf_channel = scf.GetSignalByCollectionOrderIndex(p_u.channel_index);
                        if (scf_channel != null && scf_channel.is_analog)
                        {
                            // if an analog signal was not collected, but used for adjustment, apply the adjustment to the
                            // analog signal object (unused channels are not saved to the configuration file)
                            DFRconfig_Analog_Signal c_s = analog_signals.Find(delegate (DFRconfig_Analog_Signal s) { return s.channel_number == scf_channel.channel_number; });

                            // fix the adjustments
                            c_s.time_delay = Math.Round(p_u.time_delay / 4096.0, 6);
                            // Uses the same fixed-point conversions as the collected-signal loop
                            // above.
                            c_s.adc_scale = Math.Round(p_u.adc_scale / 4096.0, 6);
                            c_s.adc_offset = Math.Round(1000.0 * p_u.adc_offset / 4096.0, 6);
                            c_s.phase_angle_adj = Math.Round((p_u.angle_base - 0.5) / 174.532925, 2);
                        }
                    }

                    // Returning here ends the constructor with pmu_processor and the analog
                    // adjustments set, while pmu_analog_calcs and pmu_digital_events stay null.
                    if (ccf.is_valid == false)
                    {
                        // without the CCF file, there is nothing more to do
                        return;
                    }

                    // create the PMU processor/calc assignments
                    pmu_analog_calcs = new List<DFRconfig_PMU_Analog_Calc>();
                    
                    // add the frequency calcs
                    foreach(SCF_ChannelDefinition s in ccf.frequency_list)
                    {
                        // Each CCF calc maps back to its SCF analog through dmaOrder. The calc
                        // description is the CCF identifier minus its last two characters.
                        SCF_ChannelDefinition scf_channel = scf.GetSignalByCollectionOrderIndex(s.dmaOrder());
                        // Frequency calcs are added first, but the sort below reorders every calc
                        // by calculation_id.
                        pmu_analog_calcs.Add(new DFRconfig_PMU_Analog_Calc(s, scf_channel.channel_number, PMU.Calc.frequency));
                    }
                    // add the phasor calcs
                    foreach (SCF_ChannelDefinition s in ccf.phasor_list)
                    {
                        // Phasor calcs follow the same dmaOrder lookup.
                        SCF_ChannelDefinition scf_channel = scf.GetSignalByCollectionOrderIndex(s.dmaOrder());
                        pmu_analog_calcs.Add(new DFRconfig_PMU_Analog_Calc(s, scf_channel.channel_number, PMU.Calc.phasor));
                    }
                    // add the direct calcs
                    foreach (SCF_ChannelDefinition s in ccf.dc_list)
                    {
                        // DC calcs follow the same dmaOrder lookup.
                        SCF_ChannelDefinition scf_channel = scf.GetSignalByCollectionOrderIndex(s.dmaOrder());
                        pmu_analog_calcs.Add(new DFRconfig_PMU_Analog_Calc(s, scf_channel.channel_number, PMU.Calc.direct));
                    }

                    // add the digital calcs
                    pmu_digital_events = new List<DFRconfig_PMU_Digital_Event>();

                    // add the event calcs using the digital/relay bit channel id
                    foreach (SCF_ChannelDefinition event_signal in ccf.event_list)
                    {
                        // PMU event signals
                        SCF_ChannelDefinition scf_channel = scf.GetSignalByCollectionOrderIndex(event_signal.dmaOrder());

                        // PMU event signals are single bits in a digital input group
                        DFRconfig_Digital_Group existing_group = digital_groups.Find(
                            delegate (DFRconfig_Digital_Group s) { return s.channel_id == scf_channel.channel_id; }
                            );

                        // Events whose SCF channel has no matching digital group are dropped, not
                        // added with group 0.
                        if(existing_group != null)
                        {
                            // event_id comes from the CCF event channel, while the group number
                            // comes from the fault-derived digital group.
                            pmu_digital_events.Add(new DFRconfig_PMU_Digital_Event(event_signal, existing_group.group_number));
                        }
                    }

                    // sort all the digit/analog lists by index
                    pmu_analog_calcs.Sort(delegate (DFRconfig_PMU_Analog_Calc x, DFRconfig_PMU_Analog_Calc y) 
                        { return x.calculation_id.CompareTo(y.calculation_id); });

                    // Events are ordered by group number; as with the CDC sort, equal groups have
                    // no guaranteed order.
                    pmu_digital_events.Sort(delegate (DFRconfig_PMU_Digital_Event x, DFRconfig_PMU_Digital_Event y)
                        { return x.digital_group.CompareTo(y.digital_group); });

                    // Only the first PMU program is converted; any later one is ignored.
                    break;
                }
            }
        }
        #endregion
    }
    
}
