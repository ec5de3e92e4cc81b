/*
 * Holds recorder configuration settings in flat classes with plain properties, grouped into header
 * information, sync clock, memory, communications, fault processors with their frequency trigger,
 * and analog signals with their triggers. Each class has three constructors: an empty one, one
 * copying the matching editor model object, and one deriving values from parts of a parsed legacy
 * system configuration file and trigger configuration file. The model copies mostly move values
 * across unchanged, rounding doubles to fixed decimal places. The legacy path does the real
 * conversion: it counts boards, locates the IRIG-B input, splits the dial string, numbers channels
 * and maps numeric codes to text names.
 */
using System;
using System.Linq;

namespace DFR_Configuration_Editor.Model
{
    /*  *********************************************************************   DFRconfig resource file class definitions here  ***********************************************************************   */
    internal class DFRconfig_Information
    {
        /// <summary>
        /// Leaves every property at its type default: null strings, zero numbers and false flags.
        /// </summary>
        public DFRconfig_Information()
        {
        }

        /// <summary>
        /// Copies every setting unchanged from the editor's Information object.
        /// </summary>
        public DFRconfig_Information(Information information)
        {
            station_name = information.station_name;
            record_label = information.record_label;
            number_of_analogs = information.number_of_analogs;
            number_of_digitals = information.number_of_digitals;
            dsp_speed = information.dsp_speed;
            bus_clock = information.bus_clock;
            hardware_divisor = information.hardware_divisor;
            software_divisor = information.software_divisor;
            bus_scan_rate = information.bus_scan_rate;
            has_SCM = information.has_SCM;
            has_PMU = information.has_PMU;
            has_CDC = information.has_CDC;
            irigb_channel = information.irigb_channel;
            irigb_polarity = information.irigb_polarity;
            irigb_alarm_inhibit = information.irigb_alarm_inhibit;
            mass_storage_alarm_inhibit = information.mass_storage_alarm_inhibit;
            print_magnification = information.print_magnification;
            initial_time = information.initial_time;
            last_time = information.last_time;
            options = information.options;
        }

        /// <summary>
        /// Names, flags, alarms and timing come from the trigger file; the channel count, print,
        /// time and option values come from the system file, and the IRIG-B lookup uses both.
        /// </summary>
        public DFRconfig_Information(System_Configuration_File.SCF_File scf, Trigger_Configuration_File.TCF_File tcf)
        {
            station_name = tcf.recorder_info.station_name;
            record_label = tcf.recorder_info.record_label;

            // Only the first tcf.boards entries of programs are checked, so programs must hold at
            // least that many.
            int nFaultBoards = 0;

            for (int i = 0; i < tcf.boards; i++)
            {
                if (tcf.programs[i].is_fault) { nFaultBoards++; }
            }
            // Each fault board removes three channels from the system file's count and adds 32
            // digitals: 51 channels with 3 fault boards give 51 - 9 = 42 analogs and 96 digitals.
            number_of_analogs = scf.collection_info.channel_count - 3 * nFaultBoards;
            number_of_digitals = 32 * nFaultBoards;

            dsp_speed = (int)tcf.dsp_speed;
            bus_clock = (int)tcf.bus_clock;
            hardware_divisor = tcf.hardware_divisor;
            software_divisor = tcf.software_divisor;
            bus_scan_rate = tcf.scan_rate;

            // A positive SCM sample clock rate marks the SCM as present; the sync clock and memory
            // constructors treat a rate of zero the same way, falling back to defaults and the bus
            // clock.
            has_SCM = tcf.recorder_info.scm_sample_clock_rate > 0;

            // Unlike the board count, this scans every program; a flag turns true once any program
            // sets it and is never cleared, so with no match it keeps its false default.
            foreach (Trigger_Configuration_File.TCF_Program tcfProg in tcf.programs)
            {

                if (tcfProg.is_continuous)
                {
                    has_CDC = true;
                }

                if (tcfProg.is_pmu)
                {
                    has_PMU = true;
                }
            }

            // With a zero mask no search runs and irigb_channel keeps its default 0, the same
            // result as when no digital input matches.
            if (tcf.recorder_info.irigb_mask > 0)
            {
                // The offset addresses two byte positions per collection-order slot: halving picks
                // the slot and an odd offset moves the mask into the upper byte. Offset 5 with
                // mask 0x04 picks slot 2 and looks for input mask 0x0400. Half the offset must be
                // a valid index into collection_order.
                int defaultIrigOffsetIndex = tcf.recorder_info.irigb_offset / 2;
                int collectionOrderValue = scf.collection_info.collection_order[defaultIrigOffsetIndex];
                int irigMask = (tcf.recorder_info.irigb_offset & 0x01) > 0 ? (tcf.recorder_info.irigb_mask << 8) : tcf.recorder_info.irigb_mask;
                // The first digital input whose channel id equals the slot's collection-order
                // value and whose mask equals the shifted mask supplies the channel number, and
                // the loop stops there.
                foreach (System_Configuration_File.SCF_DigitalInputDefinition sci in scf.digital_inputs)
                {
                    if (sci.channel_id == collectionOrderValue && sci.input_mask == irigMask)
                    {
                        irigb_channel = sci.channel_number;
                        break;
                    }
                }
            }
            irigb_polarity = tcf.recorder_info.irigb_inverted ? "Inverted" : "Non-Inverted";
            irigb_alarm_inhibit = tcf.recorder_info.irigb_alarm_inhibit;
            mass_storage_alarm_inhibit = tcf.recorder_info.mass_storage_alarm_inhibit;
            print_magnification = scf.configuration_info.print_magnification;
            initial_time = scf.configuration_info.initial_time;
            last_time = scf.configuration_info.last_time;
            options = scf.configuration_info.options;
        }

        public string station_name { get; set; }
        public string record_label { get; set; }
        public int number_of_analogs { get; set; }
        public int number_of_digitals { get; set; }
        public int dsp_speed { get; set; }
        public int bus_clock { get; set; }
        public int hardware_divisor { get; set; }
        public int software_divisor { get; set; }
        public int bus_scan_rate { get; set; }
        public bool has_SCM { get; set; }
        public bool has_PMU { get; set; }
        public bool has_CDC { get; set; }
        /// <summary>
        /// Left at 0 by the legacy constructor when the IRIG-B mask is zero or no input matched.
        /// </summary>
        public int irigb_channel { get; set; }
        public string irigb_polarity { get; set; }
        public bool irigb_alarm_inhibit { get; set; }
        public bool mass_storage_alarm_inhibit { get; set; }
        public int print_magnification { get; set; }
        public int initial_time { get; set; }
        public int last_time { get; set; }
        public int options { get; set; }
    }

    internal class DFRconfig_SyncClock
    {
        public DFRconfig_SyncClock()
        {
        }

        /// <summary>
        /// Copies all five clock settings from the editor's SyncClock object.
        /// </summary>
        public DFRconfig_SyncClock(SyncClock scm)
        {
            sample_clock = scm.sample_clock;
            cable_delay = scm.cable_delay;
            glitch_filter = scm.glitch_filter;
            irigb_out_offset = scm.irigb_out_offset;
            irigb_in_parity = scm.irigb_in_parity;
        }

        /// <summary>
        /// Reads only the trigger file's recorder information.
        /// </summary>
        public DFRconfig_SyncClock(Trigger_Configuration_File.TCF_File tcf)
        {
            sample_clock = tcf.recorder_info.scm_sample_clock_rate;
            // A zero rate means no SCM, so every field gets a fixed default and the trigger file's
            // other SCM values are not read; sample_clock then ends up 5760, not 0.
            if (sample_clock == 0)
            {
                sample_clock = 5760;
                cable_delay = 0;
                glitch_filter = 80;
                irigb_out_offset = -200;
                irigb_in_parity = "Even";
            }
            else
            {
                cable_delay = tcf.recorder_info.scm_cable_delay;
                glitch_filter = tcf.recorder_info.scm_glitch_filter;
                irigb_out_offset = tcf.recorder_info.scm_irigb_out_shift;
                // The odd-parity flag becomes the text "Odd" or "Even"; "Even" is also the default
                // in the branch above.
                irigb_in_parity = tcf.recorder_info.scm_odd_parity ? "Odd" : "Even";
            }
        }

        public int sample_clock { get; set; }
        public int cable_delay { get; set; }
        public int glitch_filter { get; set; }
        public string irigb_in_parity { get; set; }
        public int irigb_out_offset { get; set; }
    }

    internal class DFRconfig_Memory
    {
        public DFRconfig_Memory()
        {
        }

        /// <summary>
        /// Copies all ten memory settings unchanged from the editor's Memory object.
        /// </summary>
        public DFRconfig_Memory(Memory memory)
        {
            prc_028 = memory.prc_028;
            line_frequency = memory.line_frequency;
            sample_clock_source = memory.sample_clock_source;
            prefault_buffers = memory.prefault_buffers;
            postfault_buffers = memory.postfault_buffers;
            minfault_buffers = memory.minfault_buffers;
            maxfault_buffers = memory.maxfault_buffers;
            min_record_required = memory.min_record_required;
            memory_limit_buffers = memory.memory_limit_buffers;
            memory_overwrite = memory.memory_overwrite;
        }

        /// <summary>
        /// On this path prc_028 is always false and min_record_required always 1.25; buffer counts
        /// and the memory limit come straight from the trigger file.
        /// </summary>
        public DFRconfig_Memory(System_Configuration_File.SCF_File scf, Trigger_Configuration_File.TCF_File tcf)
        {
            prc_028 = false;
            line_frequency = scf.collection_info.line_frequency;
            // Uses the same zero-rate test as has_SCM and DFRconfig_SyncClock, so the three agree
            // on whether an SCM exists.
            sample_clock_source = (tcf.recorder_info.scm_sample_clock_rate == 0) ? "Bus Clock" : "SCM Sample Clock";
            prefault_buffers = tcf.prefault;
            postfault_buffers = tcf.postfault;
            minfault_buffers = tcf.minfault;
            maxfault_buffers = tcf.maxfault;
            min_record_required = 1.25;
            memory_limit_buffers = tcf.recorder_info.memory_limit;
            // The raw overwrite mask is cast to Memory.OverwriteOption and used as the key into
            // Memory.OverwriteOptions; the property keeps the entry's second item, a string.
            memory_overwrite = Memory.OverwriteOptions[(Memory.OverwriteOption)tcf.recorder_info.overwrite_mask].Item2;
        }

        public bool prc_028 { get; set; }
        public int line_frequency { get; set; }
        public string sample_clock_source { get; set; }
        public int prefault_buffers { get; set; }
        public int postfault_buffers { get; set; }
        public int minfault_buffers { get; set; }
        public int maxfault_buffers { get; set; }
        public double min_record_required { get; set; }
        public int memory_limit_buffers { get; set; }
        public string memory_overwrite { get; set; }
    }

    internal class DFRconfig_Communications
    {
        public DFRconfig_Communications()
        {
        }

        /// <summary>
        /// Copies every communications setting unchanged from the editor model.
        /// </summary>
        public DFRconfig_Communications(Communications communications)
        {
            com1_port_speed = communications.com1_port_speed;
            com2_port_speed = communications.com2_port_speed;
            modem_type = communications.modem_type;
            modem_port = communications.modem_port;
            modem_port_speed = communications.modem_port_speed;
            modem_init_string = communications.modem_init_string;
            modem_dial_string = communications.modem_dial_string;
            dial_out_until = communications.dial_out_until;
        }

        /// <summary>
        /// Port speeds, modem type and port and the dial-out setting come straight from the trigger
        /// file's recorder information; only the dial string is reshaped.
        /// </summary>
        public DFRconfig_Communications(Trigger_Configuration_File.TCF_File tcf)
        {
            com1_port_speed = tcf.recorder_info.com1_port_speed;
            com2_port_speed = tcf.recorder_info.com2_port_speed;
            modem_type = tcf.recorder_info.modem_type;
            modem_port = tcf.recorder_info.modem_port;
            modem_port_speed = tcf.recorder_info.modem_port_speed;

            //handle modem string parse, old PowerView 5 effectively removed dial indicator "R/" by executing R & dial...
            //R &/toto1234568900,
            string[] s = tcf.recorder_info.dial_string.Split('/');
            // Exactly one '/' means the text after it is the init string and the text before it
            // the dial string, so "A/B" gives init "B" and dial "A". With no slash, or two or
            // more, the init string is empty and the whole text is the dial string. Either way
            // carriage returns are trimmed from both ends only.
            if (s.Count() == 2)
            {
                modem_init_string = s[1].Trim('\r');
                modem_dial_string = s[0].Trim('\r');
            }
            else
            {
                modem_init_string = "";
                modem_dial_string = tcf.recorder_info.dial_string.Trim('\r');
            }
            dial_out_until = tcf.recorder_info.dial_out_until;
        }

        public int com1_port_speed { get; set; }
        public int com2_port_speed { get; set; }
        public string modem_type { get; set; }
        public string modem_port { get; set; }
        public int modem_port_speed { get; set; }
        public string modem_init_string { get; set; }
        public string modem_dial_string { get; set; }
        public string dial_out_until { get; set; }
    }

    internal class DFRconfig_Fault_Processor
    {
        public DFRconfig_Fault_Processor()
        {
        }

        /// <summary>
        /// Rounds base frequency, cos_limit and smoothing to 2 places and the bandpass filter to 3,
        /// and builds the nested frequency trigger from the same model object.
        /// </summary>
        public DFRconfig_Fault_Processor(FaultProcessor dpm)
        {
            board_number = dpm.board_number;
            adc_offset = dpm.adc_offset;
            base_frequency = Math.Round(dpm.base_frequency, 2);
            bandpass_filter = Math.Round(dpm.bandpass_filter, 3);
            cos_limit = Math.Round(dpm.cos_limit, 2);
            v_up = dpm.v_up;
            v_down = dpm.v_down;
            frequency_smoothing = Math.Round(dpm.frequency_smoothing, 2);
            frequency_left_shift = dpm.frequency_left_shift;
            frequency_trigger = new DFRconfig_Frequency_Trigger(dpm);
        }

        /// <summary>
        /// Converts one legacy fault program: its zero-based index becomes the one-based
        /// board_number, so index 0 is board 1, and the bandpass value is read from bandpass_q.
        /// nAnalogs is used only by the frequency trigger's channel numbering.
        /// </summary>
        public DFRconfig_Fault_Processor(Trigger_Configuration_File.Fault_Program dpm, int nAnalogs)
        {
            board_number = dpm.index + 1;
            adc_offset = dpm.adc_offset;
            base_frequency = Math.Round(dpm.base_frequency, 2);
            bandpass_filter = Math.Round(dpm.bandpass_q, 3);
            cos_limit = Math.Round(dpm.cos_limit, 2);
            v_up = dpm.v_up;
            v_down = dpm.v_down;
            frequency_smoothing = Math.Round(dpm.frequency_smoothing, 2);
            frequency_left_shift = dpm.frequency_left_shift;
            frequency_trigger = new DFRconfig_Frequency_Trigger(dpm, nAnalogs);
        }

        public int board_number { get; set; }
        public int adc_offset { get; set; }
        public double base_frequency { get; set; }
        public double bandpass_filter { get; set; }
        public double cos_limit { get; set; }
        public int v_up { get; set; }
        public int v_down { get; set; }
        public double frequency_smoothing { get; set; }
        public int frequency_left_shift { get; set; }
        public DFRconfig_Frequency_Trigger frequency_trigger { get; set; }
    }

    internal class DFRconfig_Frequency_Trigger
    {
        public DFRconfig_Frequency_Trigger()
        {
        }

        /// <summary>
        /// Copies from the editor model, rounding the deviation to 3 places and the other values to
        /// 1.
        /// </summary>
        public DFRconfig_Frequency_Trigger(FaultProcessor dpm)
        {
            channel_number = dpm.channel_number;
            op_limit = Math.Round(dpm.op_limit, 1);
            reclose_holdoff = Math.Round(dpm.reclose_holdoff, 1);
            dead_band_upper_limit = Math.Round(dpm.dead_band_upper_limit, 1);
            frequency_deviation = Math.Round(dpm.frequency_deviation, 3);
            trigger_delay = Math.Round(dpm.trigger_delay, 1);
        }

        /// <summary>
        /// channel_number stays 0 unless the frequency trigger is enabled and the program reports a
        /// dispatch list index of 0 or more.
        /// </summary>
        public DFRconfig_Frequency_Trigger(Trigger_Configuration_File.Fault_Program dpm, int nAnalogs)
        {
            channel_number = 0;
            if (dpm.frequency_trigger_enabled)
            {
                int dispatchIndex = dpm.GetFreqTrigger_DispatchListIndex();
                if (dispatchIndex > -1)
                {
                    // A recorder with exactly 48 analogs is numbered at 12 channels per board, any
                    // other count at 16. Numbers are one-based across boards: 48 analogs, board
                    // index 2 and dispatch index 3 give 1 + 3 + 2 * 12 = 28.
                    int adcChannelsPerBoard = nAnalogs == 48 ? 12 : 16;
                    channel_number = 1 + dispatchIndex + dpm.index * adcChannelsPerBoard;
                }
            }
            // These values are read even when the trigger is disabled; among them only the
            // dead-band limit is stored unrounded.
            op_limit = Math.Round(dpm.GetFreqTrigger_OperationLimit(), 1);
            reclose_holdoff = Math.Round(dpm.GetFreqTrigger_RecloseHoldOff(), 1);
            dead_band_upper_limit = dpm.GetFreqTrigger_DeadBandLimit(1);
            frequency_deviation = Math.Round(dpm.GetFreqTrigger_Deviation(), 3);
            trigger_delay = Math.Round(dpm.GetFreqTrigger_Delay(), 1);
        }

        /// <summary>
        /// 0 means no channel was resolved; other values are one-based across boards.
        /// </summary>
        public int channel_number { get; set; }
        public double op_limit { get; set; }
        public double reclose_holdoff { get; set; }
        public double dead_band_upper_limit { get; set; }
        public double frequency_deviation { get; set; }
        public double trigger_delay { get; set; }
    }

    internal class DFRconfig_Analog_Signal
    {
        public DFRconfig_Analog_Signal()
        {
        }

        /// <summary>
        /// Rounds secondary_max_value to 2 places before narrowing it to float, time delay and ADC
        /// scale and offset to 6, and phase angle adjustment to 2. signal.trigger must be non-null,
        /// since the trigger copy constructor reads its members.
        /// </summary>
        public DFRconfig_Analog_Signal(AnalogSignal signal)
        {
            channel_number = signal.channel_number;
            collection_order = signal.collection_order;
            identifier = signal.identifier;
            graph_label = signal.graph_label;
            graph_units = signal.graph_units;
            ctpt_ratio = signal.ctpt_ratio;
            decimal_shift = signal.decimal_shift;
            secondary_max_value = (float)Math.Round(signal.secondary_max_value, 2);
            time_delay = Math.Round(signal.time_delay, 6);
            adc_scale = Math.Round(signal.adc_scale, 6);
            adc_offset = Math.Round(signal.adc_offset, 6);
            phase_angle_adj = Math.Round(signal.phase_angle_adj, 2);
            signal_type = signal.signal_type;
            group = signal.group;
            phase = signal.phase;
            iv_pair = signal.iv_pair;
            trigger = new DFRconfig_Analog_Trigger(signal.trigger);
        }

        /// <summary>
        /// Builds a signal from a system-file channel definition; time delay, ADC scale and offset
        /// and phase adjustment are zeroed rather than read.
        /// </summary>
        public DFRconfig_Analog_Signal(System_Configuration_File.SCF_ChannelDefinition channel)
        {
            channel_number = channel.channel_number;
            collection_order = channel.collection_order_index;
            identifier = channel.identifier;
            graph_label = channel.graph_label;
            graph_units = channel.graph_units;
            ctpt_ratio = channel.ctpt_ratio;
            decimal_shift = channel.decimal_shift;
            secondary_max_value = (float)Math.Round(channel.secondary_max_value, 2);
            time_delay = 0.0;
            adc_scale = 0.0;
            adc_offset = 0.0;
            phase_angle_adj = 0.0;

            //DC Voltage Triggers are special unit type to also allow enable of Voltage DC measurement channels
            if (channel.is_Vdc_trigger || channel.is_Vdc_signal)
            {
                signal_type = Analog.SignalTypes[Analog.SignalType.DC];
            }
            else
            {
                // Other channels cast their numeric signal type to Analog.SignalType and store
                // that type's text name.
                signal_type = Analog.SignalTypes[(Analog.SignalType)channel.signal_type];
            }

            group = channel.group_number;
            // The raw phase character must appear in AnalogSignal.Phases as given, before
            // uppercasing; otherwise the phase becomes a space.
            phase = AnalogSignal.Phases.Contains(channel.phase_char) ? char.ToUpper(channel.phase_char) : ' ';
            iv_pair = channel.iv_pair;
            // No trigger is attached here; the three-argument DFRconfig_Analog_Trigger constructor
            // builds one from the same channel definition.
            trigger = null;
        }

        public int channel_number { get; set; }
        public int collection_order { get; set; }
        public string identifier { get; set; }
        public string graph_label { get; set; }
        public string graph_units { get; set; }
        public string ctpt_ratio { get; set; }
        public int decimal_shift { get; set; }
        public float secondary_max_value { get; set; }
        public double time_delay { get; set; }
        public double adc_scale { get; set; }
        public double adc_offset { get; set; }
        public double phase_angle_adj { get; set; }
        public string signal_type { get; set; }
        public int group { get; set; }
        public char phase { get; set; }
        public int iv_pair { get; set; }
        public DFRconfig_Analog_Trigger trigger { get; set; }
    }

    internal class DFRconfig_Analog_Trigger
    {
        public DFRconfig_Analog_Trigger()
        {
        }

        /// <summary>
        /// Over-trigger thresholds and smoothing round to 2 places; every other value rounds to 1.
        /// </summary>
        public DFRconfig_Analog_Trigger(AnalogTrigger trigger)
        {
            trigger_type = trigger.trigger_type;
            op_limit_force_max = trigger.op_limit_force_max;
            op_limit_force_zero = trigger.op_limit_force_zero;
            op_limit = Math.Round(trigger.op_limit, 1);
            dead_band_upper_limit = Math.Round(trigger.dead_band_upper_limit, 1);
            delta_delay = Math.Round(trigger.delta_delay, 1);
            delta_trigger = Math.Round(trigger.delta_trigger, 1);
            hysteresis = Math.Round(trigger.hysteresis, 1);
            neg_seq_delay = Math.Round(trigger.neg_seq_delay, 1);
            neg_seq_over_trigger = Math.Round(trigger.neg_seq_over_trigger, 2);
            over_delay = Math.Round(trigger.over_delay, 1);
            over_trigger = Math.Round(trigger.over_trigger, 2);
            pos_seq_delay = Math.Round(trigger.pos_seq_delay, 1);
            pos_seq_over_trigger = Math.Round(trigger.pos_seq_over_trigger, 2);
            pos_seq_under_delay = Math.Round(trigger.pos_seq_under_delay, 1);
            pos_seq_under_trigger = Math.Round(trigger.pos_seq_under_trigger, 1);
            reclose_holdoff = Math.Round(trigger.reclose_holdoff, 1);
            under_delay = Math.Round(trigger.under_delay, 1);
            under_trigger = Math.Round(trigger.under_trigger, 1);
            v_smoothing_tc = Math.Round(trigger.v_smoothing_tc, 2);
            zero_seq_delay = Math.Round(trigger.zero_seq_delay, 1);
            zero_seq_over_trigger = Math.Round(trigger.zero_seq_over_trigger, 2);
        }

        /// <summary>
        /// Derives one channel's trigger from its legacy fault program, looking up each value by
        /// the channel's dispatch list index.
        /// </summary>
        public DFRconfig_Analog_Trigger(System_Configuration_File.SCF_ChannelDefinition channel, Trigger_Configuration_File.Fault_Program fault, System_Configuration_File.SCF_File scf)
        {
            Analog.TriggerType ttype;
            // Vdc trigger channels are always VOLTS_DC; others take the program's numeric trigger
            // code at the channel's dispatch list index.
            if (channel.is_Vdc_trigger)
            {
                ttype = Analog.TriggerType.VOLTS_DC;
            }
            else
            {
                ttype = (Analog.TriggerType)fault.GetTriggerType(channel.dispatch_list_index);
            }

            // Undefined codes and FREQ_OFF both become OFF, so the TriggerTypes lookup below sees
            // only defined types and a channel never reports FREQ_OFF.
            if (!Enum.IsDefined(typeof(Analog.TriggerType), ttype))
            {
                ttype = Analog.TriggerType.OFF;
            }
            if (ttype == Analog.TriggerType.FREQ_OFF)
            {
                ttype = Analog.TriggerType.OFF;
            }

            trigger_type = Analog.TriggerTypes[ttype];
            op_limit = Math.Round(fault.GetOperationLimiter(channel.dispatch_list_index), 1);
            op_limit_force_max = fault.GetOperationLimiterMaximized(channel.dispatch_list_index);
            // The flag tests the rounded limit, so a raw limit of 0.04 rounds to 0.0 and sets it.
            op_limit_force_zero = op_limit == 0.0;

            // Only the fields used by the chosen type are filled; every other field, and all of
            // them for OFF or an unlisted type, keeps 0.0. Threshold getters also receive the
            // channel's secondary calibration, rate-of-change getters the system file's line
            // frequency, and delay getters only the index. Over thresholds and smoothing round to
            // 2 places, everything else to 1.
            switch (ttype)
            {
                case Analog.TriggerType.SP_TOT:
                    over_trigger = Math.Round(fault.GetAmps1_OverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    over_delay = Math.Round(fault.GetAmps1_OverTriggerDelay(channel.dispatch_list_index), 1);
                    break;
                case Analog.TriggerType.AMPS_3:
                    neg_seq_over_trigger = Math.Round(fault.GetAmps3_NegSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    neg_seq_delay = Math.Round(fault.GetAmps3_NegSeqOverTriggerDelay(channel.dispatch_list_index), 1);
                    zero_seq_over_trigger = Math.Round(fault.GetAmps3_ZeroSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    zero_seq_delay = Math.Round(fault.GetAmps3_ZeroSeqOverTriggerDelay(channel.dispatch_list_index), 1);
                    pos_seq_over_trigger = Math.Round(fault.GetAmps3_PosSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    pos_seq_delay = Math.Round(fault.GetAmps3_PosSeqOverTriggerDelay(channel.dispatch_list_index), 1);
                    break;
                case Analog.TriggerType.VOLTS_1:
                    reclose_holdoff = Math.Round(fault.GetVolts1_RecloseHoldOff(channel.dispatch_list_index), 1);
                    v_smoothing_tc = Math.Round(fault.GetVolts1_VoltageSmoothingTimeConstant(channel.dispatch_list_index), 2);
                    dead_band_upper_limit = Math.Round(fault.GetVolts1_DeadBandUpperLimit(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    delta_trigger = Math.Round(fault.GetVolts1_RateOfChangeTrigger(channel.dispatch_list_index, scf.collection_info.line_frequency), 1);
                    delta_delay = Math.Round(fault.GetVolts1_RateOfChangeTriggerDelay(channel.dispatch_list_index), 1);
                    hysteresis = Math.Round(fault.GetVolts1_Hysteresis(channel.dispatch_list_index), 1);
                    over_trigger = Math.Round(fault.GetVolts1_OverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    under_trigger = Math.Round(fault.GetVolts1_UnderTrigger(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    under_delay = Math.Round(fault.GetVolts1_UnderTriggerDelay(channel.dispatch_list_index), 1);
                    break;
                // VOLTS_1X fills the VOLTS_1 fields except rate of change and hysteresis.
                case Analog.TriggerType.VOLTS_1X:
                    reclose_holdoff = Math.Round(fault.GetVolts1X_RecloseHoldOff(channel.dispatch_list_index), 1);
                    v_smoothing_tc = Math.Round(fault.GetVolts1X_VoltageSmoothingTimeConstant(channel.dispatch_list_index), 2);
                    dead_band_upper_limit = Math.Round(fault.GetVolts1X_DeadBandUpperLimit(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    over_trigger = Math.Round(fault.GetVolts1X_OverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    under_trigger = Math.Round(fault.GetVolts1X_UnderTrigger(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    under_delay = Math.Round(fault.GetVolts1X_UnderTriggerDelay(channel.dispatch_list_index), 1);
                    break;
                case Analog.TriggerType.VOLTS_3:
                    reclose_holdoff = Math.Round(fault.GetVolts3_RecloseHoldOff(channel.dispatch_list_index), 1);
                    v_smoothing_tc = Math.Round(fault.GetVolts3_VoltageSmoothingTimeConstant(channel.dispatch_list_index), 2);
                    neg_seq_over_trigger = Math.Round(fault.GetVolts3_NegSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    neg_seq_delay = Math.Round(fault.GetVolts3_NegSeqOverTriggerDelay(channel.dispatch_list_index), 1);
                    zero_seq_over_trigger = Math.Round(fault.GetVolts3_ZeroSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    zero_seq_delay = Math.Round(fault.GetVolts3_ZeroSeqOverTriggerDelay(channel.dispatch_list_index), 1);
                    dead_band_upper_limit = Math.Round(fault.GetVolts3_DeadBandUpperLimit(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    delta_trigger = Math.Round(fault.GetVolts3_RateOfChangeTrigger(channel.dispatch_list_index, scf.collection_info.line_frequency), 1);
                    delta_delay = Math.Round(fault.GetVolts3_RateOfChangeTriggerDelay(channel.dispatch_list_index), 1);
                    hysteresis = Math.Round(fault.GetVolts3_Hysteresis(channel.dispatch_list_index), 1);
                    pos_seq_under_trigger = Math.Round(fault.GetVolts3_PosSeqUnderTrigger(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    pos_seq_under_delay = Math.Round(fault.GetVolts3_PosSeqUnderTriggerDelay(channel.dispatch_list_index), 1);
                    pos_seq_over_trigger = Math.Round(fault.GetVolts3_PosSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    break;
                // VOLTS_3X fills the VOLTS_3 fields except rate of change and hysteresis.
                case Analog.TriggerType.VOLTS_3X:
                    reclose_holdoff = Math.Round(fault.GetVolts3X_RecloseHoldOff(channel.dispatch_list_index), 1);
                    v_smoothing_tc = Math.Round(fault.GetVolts3X_VoltageSmoothingTimeConstant(channel.dispatch_list_index), 2);
                    neg_seq_over_trigger = Math.Round(fault.GetVolts3X_NegSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    neg_seq_delay = Math.Round(fault.GetVolts3X_NegSeqOverTriggerDelay(channel.dispatch_list_index), 1);
                    zero_seq_over_trigger = Math.Round(fault.GetVolts3X_ZeroSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    zero_seq_delay = Math.Round(fault.GetVolts3X_ZeroSeqOverTriggerDelay(channel.dispatch_list_index), 1);
                    dead_band_upper_limit = Math.Round(fault.GetVolts3X_DeadBandUpperLimit(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    pos_seq_under_trigger = Math.Round(fault.GetVolts3X_PosSeqUnderTrigger(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    pos_seq_under_delay = Math.Round(fault.GetVolts3X_PosSeqUnderTriggerDelay(channel.dispatch_list_index), 1);
                    pos_seq_over_trigger = Math.Round(fault.GetVolts3X_PosSeqOverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    break;
                // VOLTS_DC is the only voltage type here that sets an over delay, and it sets no
                // reclose holdoff or dead band.
                case Analog.TriggerType.VOLTS_DC:
                    v_smoothing_tc = Math.Round(fault.GetVoltsDC_VoltageSmoothingTimeConstant(channel.dispatch_list_index), 2);
                    over_trigger = Math.Round(fault.GetVoltsDC_OverTrigger(channel.dispatch_list_index, channel.secondary_calibration), 2);
                    over_delay = Math.Round(fault.GetVoltsDC_OverTriggerDelay(channel.dispatch_list_index), 1);
                    under_trigger = Math.Round(fault.GetVoltsDC_UnderTrigger(channel.dispatch_list_index, channel.secondary_calibration), 1);
                    under_delay = Math.Round(fault.GetVoltsDC_UnderTriggerDelay(channel.dispatch_list_index), 1);
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// When built from a fault program this holds a name from Analog.TriggerTypes and never the
        /// name for FREQ_OFF.
        /// </summary>
        public string trigger_type { get; set; }
        public bool op_limit_force_max { get; set; }
        public bool op_limit_force_zero { get; set; }
        public double op_limit { get; set; }
        public double dead_band_upper_limit { get; set; }
        public double delta_delay { get; set; }
        public double delta_trigger { get; set; }
        public double hysteresis { get; set; }
        public double neg_seq_delay { get; set; }
        public double neg_seq_over_trigger { get; set; }
        public double over_delay { get; set; }
        public double over_trigger { get; set; }
        public double pos_seq_delay { get; set; }
        public double pos_seq_over_trigger { get; set; }
        public double pos_seq_under_delay { get; set; }
        public double pos_seq_under_trigger { get; set; }
        public double reclose_holdoff { get; set; }
        public double under_delay { get; set; }
        public double under_trigger { get; set; }
        public double v_smoothing_tc { get; set; }
        public double zero_seq_delay { get; set; }
        public double zero_seq_over_trigger { get; set; }
    }
}
