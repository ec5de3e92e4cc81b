using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Trigger_Configuration_File
{
    /// <summary>
    /// A PMU (phasor) program: the board's program record read as pmu_program_t. Its xseg holds
    /// one 12-byte parameter record per collected channel, in collection order (record n for
    /// collection_order_index n + 1): an
    /// analog's ADC adjustments and output options, or a digital group's event words.
    /// The dseg holds the filter and scaling words in cdc_dseg_t's places; the rates the PMU
    /// needs for its time constants sit in the spare words (see the constants below).
    /// </summary>
    class PMU_Program
    {
        public TCF_Program tcf_prog;

        public pmu_program_t program;

        public List<PMU_Analog_Signal> analog_signals { get; } = new List<PMU_Analog_Signal>();

        public List<PMU_Unused_Channel> unused_channels { get; } = new List<PMU_Unused_Channel>();

        public int index => tcf_prog.index;

        // pmu_dseg_t spare words
        private const int PHASOR_RATE = 0, FAST_PHASOR_RATE = 1, SLOW_PHASOR_RATE = 2, SAMPLE_RATE = 3, IRIGB_INVERTED = 4;

        // an event record has the top bit of its first word set
        public const ushort EVENT = 0x8000;

        public PMU_Program(TCF_Program tcf_program)
        {
            tcf_prog = tcf_program;
            program = Convert<program_t, pmu_program_t>(tcf_prog.program);

            for (int n = 0; n < program.xseg.scan_width && n < program.xseg.channel_params.Length; ++n)
            {
                analog_params_t a = program.xseg.channel_params[n].analog_params;
                if ((a.vi_pwrA & EVENT) != 0) continue;
                if (a.options != 0)
                    analog_signals.Add(new PMU_Analog_Signal(n + 1, a));
                else
                    unused_channels.Add(new PMU_Unused_Channel(n + 1, a));
            }
        }

        /// <summary>
        /// Starts a new program on the board's record: its header is kept, the channel records
        /// and the dseg are cleared, and the scan is scan_width words wide.
        /// </summary>
        public PMU_Program(TCF_Program tcf_program, int scan_width) : this(tcf_program)
        {
            analog_signals.Clear();
            unused_channels.Clear();
            program.xseg.channel_params = new parameters_t[program.xseg.channel_params.Length];
            program.xseg.scan_width = (byte)scan_width;
            program.dseg = new pmu_dseg_t { spare = new ushort[22] };
        }

        /// <summary>
        /// Copies the program back into the board's record of the file.
        /// </summary>
        public void Export(List<TCF_Program> programs)
        {
            programs[index].program = Convert<pmu_program_t, program_t>(program);
        }

        private static TOut Convert<TIn, TOut>(TIn value)
        {
            int nb = Marshal.SizeOf<TIn>();
            IntPtr p = Marshal.AllocHGlobal(nb);
            try
            {
                Marshal.StructureToPtr(value, p, false);
                return Marshal.PtrToStructure<TOut>(p);
            }
            finally
            {
                Marshal.FreeHGlobal(p);
            }
        }

        private bool HasRecord(System_Configuration_File.SCF_ChannelDefinition channel) =>
            channel != null && channel.collection_order_index > 0 && channel.collection_order_index <= program.xseg.channel_params.Length;

        private ref parameters_t Record(System_Configuration_File.SCF_ChannelDefinition channel) =>
            ref program.xseg.channel_params[channel.collection_order_index - 1];

        /// <summary>
        /// The channel's ADC adjustments: time delay and scale in 1/4096, offset in 1/4096 of a
        /// thousandth, phase angle in 10^-4 rad with half a count added.
        /// </summary>
        public void SetADC(System_Configuration_File.SCF_ChannelDefinition channel, double time_delay, double adc_scale, double adc_offset, double phase_angle_adj)
        {
            if (!HasRecord(channel)) return;
            ref analog_params_t a = ref Record(channel).analog_params;
            a.time_offset = unchecked((ushort)Math.Round(time_delay * 4096.0));
            a.scale_mplyer = unchecked((ushort)Math.Round(adc_scale * 4096.0));
            a.signal_offset = unchecked((ushort)(short)Math.Round(adc_offset * 4096.0 / 1000.0));
            a.angle_base = (short)Math.Round(phase_angle_adj * 174.532925 + 0.5);
        }

        /// <summary>
        /// Adds an output of the channel: 1 phasor, 2 direct, 48 frequency.
        /// </summary>
        public void SetOutputOption(System_Configuration_File.SCF_ChannelDefinition channel, ushort option)
        {
            if (!HasRecord(channel)) return;
            Record(channel).analog_params.options |= option;
        }

        /// <summary>
        /// Makes the digital group's record an event on any change of its 16 inputs.
        /// </summary>
        public void SetDigitalEvent(System_Configuration_File.SCF_ChannelDefinition channel)
        {
            if (!HasRecord(channel)) return;
            ref event_params_t e = ref Record(channel).event_params;
            e.vi_pwrE = unchecked((ushort)(EVENT | channel.channel_id));
            e.any = 0xFFFF;
            e.mask = 0xFFFF;
        }

        #region settings

        private ushort Spare(int n) => program.dseg.spare == null ? (ushort)0 : program.dseg.spare[n];

        private void SetSpare(int n, int value)
        {
            if (program.dseg.spare == null) program.dseg.spare = new ushort[22];
            program.dseg.spare[n] = unchecked((ushort)value);
        }

        /// <summary>
        /// Indexed by the low three bits of byte 3 of the UART program, as in CDC_Program.
        /// </summary>
        private static readonly int[] baud_rates = new int[] { 0, 230400, 115200, 0, 57600, 0, 0, 0 };

        public int baud_rate
        {
            get => baud_rates[program.uart_prog[3] & 0x07];
            set
            {
                int code = Array.IndexOf(baud_rates, value);
                if (value == 0 || code < 0) return;
                program.uart_prog[3] = (byte)((program.uart_prog[3] & ~0x07) | code);
            }
        }

        public int sample_rate
        {
            get => Spare(SAMPLE_RATE);
            set => SetSpare(SAMPLE_RATE, value);
        }

        public ushort phasor_rate
        {
            get => Spare(PHASOR_RATE);
            set => SetSpare(PHASOR_RATE, value);
        }

        public byte fast_phasor_rate
        {
            get => (byte)Spare(FAST_PHASOR_RATE);
            set => SetSpare(FAST_PHASOR_RATE, value);
        }

        public byte slow_phasor_rate
        {
            get => (byte)Spare(SLOW_PHASOR_RATE);
            set => SetSpare(SLOW_PHASOR_RATE, value);
        }

        public byte irigb_offset
        {
            get => program.xseg.irig_offset;
            set => program.xseg.irig_offset = value;
        }

        /// <summary>
        /// Bit of the IRIG-B word, counted from its low end; stored as CDC_Program's time shift,
        /// the mask being 0x8000 >> shift.
        /// </summary>
        public byte irigb_bit
        {
            get => (byte)(15 - program.dseg.TIME_SHIFT);
            set => program.dseg.TIME_SHIFT = (short)(15 - value);
        }

        public bool irigb_inverted
        {
            get => Spare(IRIGB_INVERTED) != 0;
            set => SetSpare(IRIGB_INVERTED, value ? 1 : 0);
        }

        public ushort frequency_shift
        {
            get => program.dseg.FREQSHIFT;
            set => program.dseg.FREQSHIFT = value;
        }

        /// <summary>
        /// Stored scale fields are offset by two, as in CDC_Program.
        /// </summary>
        public ushort power_scale
        {
            get => (ushort)(2 + program.dseg.POWERSCALE);
            set => program.dseg.POWERSCALE = (ushort)(value - 2);
        }

        public ushort frequency_scale
        {
            get => (ushort)(2 + program.dseg.FREQSCALE);
            set => program.dseg.FREQSCALE = (ushort)(value - 2);
        }

        public short adc_offset
        {
            get => program.dseg.ADC_OFFSET;
            set => program.dseg.ADC_OFFSET = value;
        }

        // seconds -> filter word, the inverse of Extenders.ToTC
        private static short FromTC(double seconds, ushort rate)
        {
            if (seconds == 0 || rate == 0) return 0;
            double t = 32768.0 / rate / seconds;
            return t > short.MaxValue ? short.MaxValue : (short)Math.Round(t);
        }

        /// <summary>
        /// Direct (DC) smoothing in seconds, at the sample rate.
        /// </summary>
        public double direct_current_tc
        {
            get => program.dseg.uDirect.ToTC((ushort)sample_rate);
            set => program.dseg.uDirect = FromTC(value, (ushort)sample_rate);
        }

        /// <summary>
        /// Power smoothing in ms, at the phasor rate.
        /// </summary>
        public double power_tc
        {
            get => 1000.0 * program.dseg.uPower.ToTC(phasor_rate);
            set => program.dseg.uPower = FromTC(value / 1000.0, phasor_rate);
        }

        /// <summary>
        /// Frequency smoothing in seconds, at the phasor rate.
        /// </summary>
        public double frequency_tc
        {
            get => program.dseg.uFreq.ToTC(phasor_rate);
            set => program.dseg.uFreq = FromTC(value, phasor_rate);
        }

        /// <summary>
        /// Hold-off in seconds: FREQ_HOLD_OFF counts phasors plus one.
        /// </summary>
        public double frequency_hold_off
        {
            get => phasor_rate == 0 ? 0 : (1 + program.dseg.FREQ_HOLD_OFF) / (double)phasor_rate;
            set => program.dseg.FREQ_HOLD_OFF = (ushort)Math.Max(0, Math.Round(value * phasor_rate) - 1);
        }

        #endregion
    }

    /// <summary>
    /// A collected channel's ADC adjustments in the PMU program, in raw counts: time delay and
    /// scale in 1/4096, offset in 1/4096 of a thousandth, angle in 10^-4 rad plus a half.
    /// </summary>
    class PMU_Unused_Channel
    {
        public int channel_index;
        public ushort time_delay;
        public ushort adc_scale;
        public short adc_offset;
        public short angle_base;

        internal PMU_Unused_Channel(int collection_order_index, analog_params_t a)
        {
            channel_index = collection_order_index;
            time_delay = a.time_offset;
            adc_scale = a.scale_mplyer;
            adc_offset = unchecked((short)a.signal_offset);
            angle_base = a.angle_base;
        }
    }

    /// <summary>
    /// An analog channel the PMU sends out (options: 1 phasor, 2 direct, 48 frequency).
    /// </summary>
    class PMU_Analog_Signal : PMU_Unused_Channel
    {
        public ushort options;

        internal PMU_Analog_Signal(int collection_order_index, analog_params_t a) : base(collection_order_index, a)
        {
            options = a.options;
        }
    }
}
