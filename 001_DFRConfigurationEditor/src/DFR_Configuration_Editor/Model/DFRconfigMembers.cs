using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.Windows;
using DFR_Configuration_Editor.Model;

namespace DFR_Configuration_Editor.Model
{
    /////////////////////////////////////////////////////////////////////////
    #region DFRconfig - Simple Data structures for holding member settings

    class DFRconfig_Digital_Group
    {
        public int group_number { get; set; }
        /// <summary>
        /// Collection order is copied as-is from the model or the SCF channel.
        /// </summary>
        public int collection_order { get; set; } // order it gets collected
        public int channel_id { get; set; }
        public string identifier { get; set; } // name in the SCF file - ex: XFM1
        public string graph_label { get; set; } // ex: XFM1
        public double abnormal_delay { get; set; } // group delay - if any independent delay 
        public double op_limit { get; set; } // group operational limit - if any independent op limit

        public DFRconfig_Digital_Group() { }

        // constructor that initializes itself with the params from the DigitalGroup class
        public DFRconfig_Digital_Group(DigitalGroup group)
        {
            group_number = group.group_number;
            collection_order = group.collection_order;
            channel_id = group.channel_id;
            identifier = group.identifier;
            graph_label = group.graph_label;
            // One decimal place with Math.Round's default midpoint-to-even rule. For example, 2.46
            // becomes 2.5 and 0.25 becomes 0.2.
            abnormal_delay = Math.Round(group.abnormal_delay, 1);
            op_limit = Math.Round(group.op_limit, 1);
        }

        // This is used when creating the new files from scratch
        public DFRconfig_Digital_Group(
            System_Configuration_File.SCF_ChannelDefinition channel, 
            Trigger_Configuration_File.Fault_Program fault)
        {
            // first verify the dispatch list type is set to 297 - if it is not
            // the SetTriggerType method will also set some defaults for us
            if (fault.GetTriggerType(channel.dispatch_list_index) != 297)
                fault.SetTriggerType(channel.dispatch_list_index, (int)Dispatch.Groups.Digitals_Group, channel.channel_id);

            // calculate the group number based on the fault index
            group_number = 2 * fault.index + (channel.channel_id & 3);
            // group_number above is two groups per fault program plus the low two bits of
            // channel_id. For example, fault index 3 and channel_id 6 give 2*3 + (6 & 3 = 2) = 8.
            // Higher bits of channel_id never affect it.
            collection_order = channel.collection_order_index;
            channel_id = channel.channel_id;
            identifier = channel.identifier;
            graph_label = channel.graph_label;
            // Timer and limiter are rounded to one decimal here, the same as when the values come
            // from DigitalGroup.
            abnormal_delay = Math.Round(fault.GetDigital_WhileAbnormalTimer(channel.dispatch_list_index), 1);
            op_limit = Math.Round(fault.GetOperationLimiter(channel.dispatch_list_index), 1);
        }
    }

    /// <summary>
    /// Flat record of one digital input, saved alongside the group identified by digital_group.
    /// </summary>
    class DFRconfig_Digital_Signal
    {
        public int channel_number { get; set; } // 8-bit IRIG 200 Channel number
        public int digital_group { get; set; } // group number that presides over this channel
        public string identifier { get; set; } // trigger value name used in the event time line view
        public string graph_label { get; set; } // graph channel name that appears below graphs
        public string normal_state { get; set; } // normal binary state "OPEN" or "CLOSED"
        public string event_type { get; set; } // single point event type "Any Change" or "To Abnormal" or "While Abnormal" or "Not Used"

        public DFRconfig_Digital_Signal() { }

        // constructor that initializes itself with the params from the DigitalSignal class
        public DFRconfig_Digital_Signal(DigitalSignal signal)
        {
            // Only the group number is kept, not the group object. signal.digital_group must be
            // non-null here.
            digital_group = signal.digital_group.group_number;
            channel_number = signal.channel_number;
            identifier = signal.identifier;
            graph_label = signal.graph_label;
            normal_state = signal.normal_state;
            event_type = signal.event_type;
        }

        // This is used when creating the new files from scratch
        public DFRconfig_Digital_Signal(
            System_Configuration_File.SCF_ChannelDefinition channel, 
            System_Configuration_File.SCF_DigitalInputDefinition digital_input, 
            Trigger_Configuration_File.Fault_Program fault)
        {
            // calculate the group number based on the fault index and source
            digital_group = 2 * fault.index + (channel.channel_id & 3);
            // digital_group above uses the same formula as DFRconfig_Digital_Group, so a signal
            // links to the group built from the same fault program and channel.
            channel_number = digital_input.channel_number;
            identifier = digital_input.identifier;
            graph_label = digital_input.graph_label;
            // The raw normal_state number is cast to the enum and looked up in NormalStates. A
            // value with no entry in that dictionary throws KeyNotFoundException.
            normal_state = Digital.NormalStates[(Digital.NormalState)digital_input.normal_state];
            Digital.EventType event_type = Digital.EventType.None;
            // Any trigger type not listed below leaves event_type as None, which still maps to a
            // string at the end.
            switch (fault.GetTriggerType(channel.dispatch_list_index))
            {
                // Precedence is AnyChange, then ToAbnormal, then WhileAbnormal, so only the first
                // flag found "ON" is kept when several are set.
                case (int)Dispatch.Signals.DMED_Stat_Change: // Breaker monitor
                case (int)Dispatch.Groups.Digitals_Group:    // Digital Group
                    event_type =
                          fault.GetDigital_AnyChange(channel.dispatch_list_index, digital_input.input_mask) == "ON" ? Digital.EventType.AnyChange
                        : fault.GetDigital_ToAbnormal(channel.dispatch_list_index, digital_input.input_mask) == "ON" ? Digital.EventType.ToAbnormal
                        : fault.GetDigital_WhileAbnormal(channel.dispatch_list_index, digital_input.input_mask) == "ON" ? Digital.EventType.WhileAbnormal
                        : Digital.EventType.None;
                    break;
                // SOE inputs are never checked for WhileAbnormal, so they can only be AnyChange,
                // ToAbnormal or None.
                case (int)Dispatch.Signals.SOE: // SOE
                    event_type =
                          fault.GetDigital_AnyChange(channel.dispatch_list_index, digital_input.input_mask) == "ON" ? Digital.EventType.AnyChange
                        : fault.GetDigital_ToAbnormal(channel.dispatch_list_index, digital_input.input_mask) == "ON" ? Digital.EventType.ToAbnormal
                        : Digital.EventType.None;
                    break;
            }
            // The enum is stored as its display string from EventTypes, in the same form the
            // editor model uses.
            this.event_type = Digital.EventTypes[event_type];
        }
    }

    // CDC processor
    class DFRconfig_CDC_Processor
    {
        public int board_number { get; set; }
        public int baud_rate { get; set; }
        public int irigb_offset { get; set; }
        public int irigb_mask { get; set; }
        public short time_spacing { get; set; }
        public double direct_current_tc { get; set; }
        public double power_tc { get; set; }
        public UInt16 power_scale { get; set; }
        public double frequency_tc { get; set; }
        public UInt16 frequency_scale { get; set; }
        public UInt16 frequency_shift { get; set; }
        public double frequency_hold_off { get; set; }
        public short adc_offset { get; set; }

        public DFRconfig_CDC_Processor() { }

        // Initializes the object from the CDC processor object
        public DFRconfig_CDC_Processor(CDCProcessor dpm)
        {
            board_number = dpm.board_number;
            baud_rate = dpm.baud_rate;
            irigb_offset = dpm.irigb_offset;
            irigb_mask = dpm.irigb_mask;
            time_spacing = dpm.time_spacing;
            // Time constants and hold-off keep three decimals, while power_tc keeps one. For
            // example, 0.12345 becomes 0.123.
            direct_current_tc = Math.Round(dpm.direct_current_tc, 3);
            power_tc = Math.Round(dpm.power_tc, 1);
            power_scale = dpm.power_scale;
            frequency_tc = Math.Round(dpm.frequency_tc, 3);
            frequency_scale = dpm.frequency_scale;
            frequency_shift = dpm.frequency_shift;
            frequency_hold_off = Math.Round(dpm.frequency_hold_off, 3);
            adc_offset = dpm.adc_offset;
        }

        // used when building the config from scratch
        public DFRconfig_CDC_Processor(Trigger_Configuration_File.CDC_Program cdc)
        {
            // The program index is zero-based and board numbers start at 1, so index 0 gives board
            // 1.
            board_number = cdc.index + 1;
            baud_rate = cdc.baud_rate;
            irigb_offset = cdc.irigb_offset;
            irigb_mask = cdc.irigb_mask;
            time_spacing = cdc.time_spacing;
            direct_current_tc = Math.Round(cdc.direct_current_tc, 3);
            power_tc = Math.Round(cdc.power_tc, 1);
            power_scale = cdc.power_scale;
            frequency_tc = Math.Round(cdc.frequency_tc, 3);
            frequency_scale = cdc.frequency_scale;
            frequency_shift = cdc.frequency_shift;
            frequency_hold_off = Math.Round(cdc.frequency_hold_off, 3);
            adc_offset = cdc.adc_offset;
        }
    }

    // CDC calulation channel
    class DFRconfig_CDC_Analog_Calc
    {
        public int calculation_id { get; set; } // ID for this calculation
        public int channel_number { get; set; } // Analog Channel Number
        public string description { get; set; } // Descrption for event list use when event happens
        public string calculation { get; set; } // calculation equation

        public DFRconfig_CDC_Analog_Calc() { }

        // Initializes the object from the CDC calc object
        public DFRconfig_CDC_Analog_Calc(CDCCalculation cdc_calc)
        {
            calculation_id = cdc_calc.calculation_id;
            channel_number = cdc_calc.channel_number;
            description = cdc_calc.description;
            calculation = cdc_calc.calculation;
        }

        // used when building the config from scratch
        public DFRconfig_CDC_Analog_Calc(
            System_Configuration_File.SCF_ChannelDefinition cdc_calc, 
            int analog_channel, 
            CDC.Calc calc)
        {
            calculation_id = cdc_calc.channel_id;
            channel_number = analog_channel;
            // Drops the first two characters of the identifier. An identifier shorter than two
            // characters throws ArgumentOutOfRangeException.
            description = cdc_calc.identifier.Substring(2);
            calculation = CDC.Calculations[calc];
        }
    }

    // CDC digital event
    class DFRconfig_CDC_Digital_Event
    {
        public int event_id { get; set; } // ID for this configuration
        public int digital_group { get; set; } // DMED Group to trigger monitor - 0 if N/A
        public string description { get; set; } //  Descrption for event list use when event happens

        public DFRconfig_CDC_Digital_Event() { }

        // Initializes the object from the CDC digital event object
        public DFRconfig_CDC_Digital_Event(CDCDigitalEvent dig_event)
        {
            event_id = dig_event.event_id;
            digital_group = dig_event.group_number;
            description = dig_event.description;
        }

        // used when building the config from scratch
        public DFRconfig_CDC_Digital_Event(System_Configuration_File.SCF_ChannelDefinition calc, int group_number)
        {
            event_id = calc.channel_id;
            digital_group = group_number;
            // Drops the first two characters, as in the CDC calc. Identifiers under two characters
            // throw.
            description = calc.identifier.Substring(2);
        }
    }

    // PMU processor
    class DFRconfig_PMU_Processor
    {
        public int board_number { get; set; }
        public int baud_rate { get; set; }
        public UInt16 phasor_rate { get; set; }
        public int fast_phasor_rate { get; set; }
        public int slow_phasor_rate { get; set; }
        public double direct_current_tc { get; set; }
        public double power_tc { get; set; }
        public UInt16 power_scale { get; set; }
        public double frequency_tc { get; set; }
        public UInt16 frequency_scale { get; set; }
        public UInt16 frequency_shift { get; set; }
        public double frequency_hold_off { get; set; }
        public short adc_offset { get; set; }

        public DFRconfig_PMU_Processor() { }

        public DFRconfig_PMU_Processor(PMUProcessor dpm)
        {
            board_number = dpm.board_number;
            baud_rate = dpm.baud_rate;
            phasor_rate =  dpm.phasor_rate;
            fast_phasor_rate = dpm.fast_phasor_rate;
            slow_phasor_rate = dpm.slow_phasor_rate;
            direct_current_tc = Math.Round(dpm.direct_current_tc, 3);
            power_tc = Math.Round(dpm.power_tc, 1);
            power_scale = dpm.power_scale;
            frequency_tc = Math.Round(dpm.frequency_tc, 3);
            frequency_scale = dpm.frequency_scale;
            frequency_shift = dpm.frequency_shift;
            frequency_hold_off = Math.Round(dpm.frequency_hold_off, 3);
            adc_offset = dpm.adc_offset;
        }

        // used when building the config from scratch
        public DFRconfig_PMU_Processor(Trigger_Configuration_File.PMU_Program pmu)
        {
            // The same offset applies here: PMU program index 0 becomes board 1.
            board_number = pmu.index + 1;
            baud_rate = pmu.baud_rate;
            phasor_rate =  pmu.phasor_rate;
            fast_phasor_rate = pmu.fast_phasor_rate;
            slow_phasor_rate = pmu.slow_phasor_rate;
            direct_current_tc = Math.Round(pmu.direct_current_tc, 3);
            power_tc = Math.Round(pmu.power_tc, 1);
            power_scale = pmu.power_scale;
            frequency_tc = Math.Round(pmu.frequency_tc, 3);
            frequency_scale = pmu.frequency_scale;
            frequency_shift = pmu.frequency_shift;
            frequency_hold_off = Math.Round(pmu.frequency_hold_off, 3);
            adc_offset = pmu.adc_offset;
        }
    }

    /// <summary>
    /// PMU counterpart of DFRconfig_CDC_Analog_Calc. It differs only in how the description is cut
    /// from the identifier.
    /// </summary>
    class DFRconfig_PMU_Analog_Calc
    {
        public int calculation_id { get; set; } // ID for this calculation
        public int channel_number { get; set; } // Analog Channel Number
        public string description { get; set; } //  Descrption for event list use when event happens
        public string calculation { get; set; } // calculation equation

        public DFRconfig_PMU_Analog_Calc() { }

        // Initializes the object from the PMU calc object
        public DFRconfig_PMU_Analog_Calc(PMUCalculation pmu_calc)
        {
            calculation_id = pmu_calc.calculation_id;
            channel_number = pmu_calc.channel_number;
            description = pmu_calc.description;
            calculation = pmu_calc.calculation;
        }

        // used when building the config from scratch
        public DFRconfig_PMU_Analog_Calc(
            System_Configuration_File.SCF_ChannelDefinition pmu_calc, 
            int analog_channel,
            PMU.Calc calc)
        {
            calculation_id = pmu_calc.channel_id;
            channel_number = analog_channel;
            // PMU identifiers lose their last two characters instead. For example, "ABCD" gives
            // "AB". Lengths under two throw.
            description = pmu_calc.identifier.Substring(0, pmu_calc.identifier.Length - 2);
            calculation = PMU.Calculations[calc];
        }
    }

    /// <summary>
    /// PMU counterpart of the CDC digital event. digital_group is 0 when the member takes no part.
    /// </summary>
    class DFRconfig_PMU_Digital_Event
    {
        public int event_id { get; set; } // ID for this calculation
        public int digital_group { get; set; } // Digital group ID for this entry - 0 if member not participating
        public string description { get; set; } // Descrption for event list use when event happens

        public DFRconfig_PMU_Digital_Event() { }

        // Initializes the object from the PMU digital event object
        public DFRconfig_PMU_Digital_Event(PMUDigitalEvent dig_event)
        {
            event_id = dig_event.event_id;
            digital_group = dig_event.group_number;
            description = dig_event.description;
        }

        // used when building the config from scratch
        public DFRconfig_PMU_Digital_Event(System_Configuration_File.SCF_ChannelDefinition digital_event, int group_number)
        {
            event_id = digital_event.channel_id;
            digital_group = group_number;
            // Trims the last two characters, as in the PMU calc. Identifiers under two characters
            // throw.
            description = digital_event.identifier.Substring(0, digital_event.identifier.Length - 2);
        }
    }

    /// <summary>
    /// One graph layout holding its traces in display order. traces stays null after the
    /// parameterless constructor.
    /// </summary>
    class DFRconfig_Graph
    {
        public class DFRconfig_Trace
        {
            public int channel_id { get; set; }
            public int color { get; set; }
            public float height { get; set; }
            public float scale { get; set; }
            private bool fDisplayMode;
            public bool display_mode
            {
                // The getter reads only scale: the flag is the low bit of the first byte
                // BitConverter returns for the float. On little-endian hardware that is the lowest
                // mantissa bit, so 1.0f (bytes 00 00 80 3F) reads false.
                get { return (BitConverter.GetBytes(this.scale)[0] & 0x01) > 0; }
                set { fDisplayMode = value; }
            }
        }

        public string name { get; set; }
        public int magnification { get; set; }
        private int fTraceCount;
        public int trace_count
        {
            // Always counts the traces list, so the value follows the list rather than any stored
            // number. LINQ throws if traces is null, as it is after the parameterless constructor
            // until traces is set.
            get { return (from x in traces select x).Count(); }
            set { fTraceCount = value; }
        }
        public List<DFRconfig_Trace> traces { get; set; }

        public DFRconfig_Graph() {}

        public DFRconfig_Graph(Graph graph)
        {
            name = graph.name;
            magnification = graph.magnification;
            traces = new List<DFRconfig_Trace>();
            // The loop is bounded by graph.trace_count rather than graph.traces, so traces must
            // hold at least that many entries. display_mode is not copied because it is read back
            // from scale.
            for (int n = 0; n < graph.trace_count; n++)
            {
                DFRconfig_Trace sd = new DFRconfig_Trace
                {
                    channel_id = graph.traces[n].channel_id,
                    color = graph.traces[n].color,
                    height = graph.traces[n].height,
                    scale = graph.traces[n].scale
                };
                traces.Add(sd);
            }
        }

        // used when building the config from scratch
        public DFRconfig_Graph(System_Configuration_File.SCF_File scf, int index)
        {
            name = scf.graph_names[index].name;
            // graph_names and graphs are read with the same index, so both lists must hold an
            // entry at that position.
            magnification = scf.graphs[index].magnification;
            traces = new List<DFRconfig_Trace>();
            // The loop runs to the SCF trace_count, so the SCF traces list needs at least that
            // many entries.
            for (int n = 0; n < scf.graphs[index].trace_count; n++)
            {
                DFRconfig_Trace sd = new DFRconfig_Trace
                {
                    channel_id = scf.graphs[index].traces[n].channel_id,
                    color = scf.graphs[index].traces[n].color,
                    height = scf.graphs[index].traces[n].height,
                    scale = scf.graphs[index].traces[n].scale
                };
                traces.Add(sd);
            }
        }
    }

    #endregion

}
