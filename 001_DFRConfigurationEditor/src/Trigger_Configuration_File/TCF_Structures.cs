/*
 * Describes the binary layout of a trigger configuration image as byte-packed sequential structs,
 * so the image can be marshalled to and from raw bytes field by field. tcf_structure is the whole
 * image: five 1152-byte program slots, two 512-word tables, the 382-byte recorder block and a
 * final word, 8192 bytes in all. Several structs are alternative views of the same bytes:
 * program_t and pmu_program_t share size and header, dseg_t, cdc_dseg_t and pmu_dseg_t are each 64
 * bytes, and parameters_t overlays two 12-byte parameter sets. recorder_t adds properties that
 * unpack its bit fields, speed codes and NUL-padded text.
 */
using System;
using System.Runtime;
using System.Runtime.InteropServices;

namespace Trigger_Configuration_File
{
    /// <summary>
    /// Named ushort words, all distinct and ascending in declaration order. cdc_action_t reuses
    /// five of them as its own constants, so a change here changes those as well.
    /// </summary>
    public static class PSEG
    {
        public const ushort send_time2 = 64000;
        public const ushort send_time = 64004;
        public const ushort copyover = 64007;
        public const ushort start_me_up = 64008;
        public const ushort dispatch = 64033;
        public const ushort Idle = 64036;
        public const ushort do_positive = 64040;
        public const ushort send_dgtl = 64044;
        public const ushort send_status = 64053;
        public const ushort send_sngl = 64061;
        public const ushort send_rounded = 64065;
        public const ushort pos_send_sqr = 64071;
        public const ushort send_squared_rounded = 64074;
        public const ushort pos_send = 64081;
        public const ushort send_2words = 64084;
        public const ushort dummy_out = 64090;
        public const ushort freq_sqr3 = 64092;
        public const ushort freq_sqr = 64094;
        public const ushort frequency3 = 64102;
        public const ushort freq_send3 = 64106;
        public const ushort freq_send = 64108;
        public const ushort frequency = 64115;
        public const ushort powers33 = 64172;
        public const ushort powers3 = 64175;
        public const ushort pwr_sqr33 = 64179;
        public const ushort pwr_sqr3 = 64182;
        public const ushort pwr_sqr = 64184;
        public const ushort power_send33 = 64192;
        public const ushort power_send3 = 64195;
        public const ushort power_send = 64197;
        public const ushort powers = 64204;
        public const ushort dispatchn = 64365;
        public const ushort dispatch2 = 64369;
        public const ushort dispatch1 = 64372;
        public const ushort jump_back = 64379;
        public const ushort short_end = 64382;
        public const ushort endthis = 64385;
        public const ushort direct_end = 64388;
        public const ushort many_dummy = 64390;
        public const ushort skip_dummy = 64397;
        public const ushort dummy_in = 64401;
        public const ushort direct = 64404;
        public const ushort phasors = 64427;
        public const ushort tcdigits = 64453;
        public const ushort do_digitals = 64471;
    }


    /// <summary>
    /// Values for the prog_type byte of program_t and pmu_program_t. OSC1 sits at 0xff and PMU at
    /// 32, outside the run 0 to 6 used by the others.
    /// </summary>
    public static class ProgType
    {
        public const byte NONE = 0;
        public const byte FAULT = 1;
        public const byte FREQUENCY = 2;
        public const byte IMPEDANCE = 3;
        public const byte HARMONICS = 4;
        public const byte CONTINUOUS = 5;
        public const byte OSC2 = 6;
        public const byte OSC1 = 0xff;
        public const byte PMU = 32;
    }


    /// <summary>
    /// 12 bytes: a 6-byte one_phase_t followed by a 6-byte amps_t.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct amps_1
    {
        public one_phase_t amps_one;
        public amps_t i1test;
    }


    /// <summary>
    /// 36 bytes: a 30-byte three_phase_t followed by the same 6-byte amps_t that amps_1 uses.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct amps_3
    {                            
        public three_phase_t amps_three;
        public amps_t i3test;
    }


    /// <summary>
    /// Wraps a single glitch_t, so it is 6 bytes and lays out exactly like one.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct amps_t
    {
        public glitch_t highi;
    }


    /// <summary>
    /// 12 bytes, the size of event_params_t, which parameters_t overlays at the same offset. Only
    /// angle_base is signed.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct analog_params_t
    {
        public ushort vi_pwrA;
        public ushort options;
        public ushort time_offset;
        public ushort scale_mplyer;
        public ushort signal_offset;
        public short angle_base;
    }


    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_Xfreq_t
    {

        /// <summary>
        /// Private, yet it still takes its 4 bytes in the sequential layout, so the accumulators
        /// start at byte 4. Removing or reordering any field here, public or not, shifts every
        /// later offset.
        /// </summary>
        cdc_phasor_t dsp_Ophas;
        /// <summary>
        /// The marshaller reads and writes exactly three elements, giving a size of 4 + 3 × 4 = 16
        /// bytes.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
        public cdc_accum_t[] dsp_FAccum;
    }

    
    /// <summary>
    /// 16 bytes: two dsp_PAccum entries, then two dsp_QAccum entries, 4 bytes each.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_Xpower_t
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        public cdc_accum_t[] dsp_PAccum;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        public cdc_accum_t[] dsp_QAccum;
    }

    /// <summary>
    /// A 4-byte pair with dsp_low placed before dsp_high. Both fields are private, so only
    /// marshalling fills or reads them.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_accum_t
    {
        ushort dsp_low;
        ushort dsp_high;
    }

 
    /// <summary>
    /// 4 bytes, with action before data_ptr. This is the reverse of the first two words of dispatx,
    /// so one can't be marshalled as the other.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_action_t
    {
        // Output actions of the three-phase and power calculations, by their PSEG entries.
        public const ushort PMU_PROCESS_PQ = PSEG.powers;
        public const ushort PMU_PROCESS_M3 = PSEG.pos_send_sqr;
        public const ushort PMU_PROCESS_P3 = PSEG.pos_send;
        public const ushort PMU_PROCESS_Freq3 = PSEG.frequency3;
        public const ushort PMU_PROCESS_P33 = PSEG.powers33;

        public ushort action;
        public ushort data_ptr;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_digital_t
    {
        public ushort Odata;
        public ushort Pword;
        public ushort Gword;
    }

    /// <summary>
    /// 10 bytes: a raw-data word followed by the 8-byte cdc_freq_t. cdc_power3_t uses the same
    /// prefix-then-body pattern.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_freq3_t
    {
        public ushort dsp_aRawData;
        public cdc_freq_t freq;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_freq_t
    {
        public ushort aData;
        public ushort atXfreq;
        public ushort dead_band;
        public ushort holdoff;
    }


    /// <summary>
    /// 4 bytes, real before imaginary. It has the same layout as complex_t, but both words are
    /// public here.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_phasor_t
    {
        public ushort real;
        public ushort imaginary;
    }
    
    /// <summary>
    /// 16 bytes: the 4-byte cdc_sPositive_t, then the 12-byte cdc_power3_t, which wraps the 10-byte
    /// cdc_power_t after its own raw-data word.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_power33_t
    {
        public cdc_sPositive_t dsp_aVolts3;
        public cdc_power3_t power3;
    }

    
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_power3_t
    {
        public ushort dsp_aRawData;
        public cdc_power_t power;
    }

    
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_power_t
    {
        public ushort dsp_atI;
        public ushort dsp_atV;
        public ushort cosine;
        public ushort sine;
        public ushort dsp_atXpower;
    }

    
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_sPositive_t
    {
        public ushort dsp_aRawData;
        public ushort PPhasor;
    }

    
    /// <summary>
    /// 4 bytes with both words private. Structs that embed it carry the value through marshalling,
    /// but C# code can't reach its parts.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct complex_t
    {
        ushort real;
        ushort imag;
    }


    /// <summary>
    /// 12 bytes of six unsigned words, with data_ptr first.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct dispatx
    {
        public ushort data_ptr;
        public ushort action;
        public ushort blockX;
        public ushort blockY;
        public ushort oplim0;
        public ushort op_lim;
    }


    /// <summary>
    /// The same 12 bytes as analog_params_t. Through parameters_t, vi_pwrE shares offset 0 with
    /// vi_pwrA, states shares with options, and so on word for word.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct event_params_t
    {
        public ushort vi_pwrE;
        public ushort states;
        public ushort any;
        public ushort mask;
        public ushort unused01;
        public ushort unused02;
    }

  
    /// <summary>
    /// 4 bytes: a base word, then a count word. Embedded in glitch_t, freq_data_t, volts_t and
    /// voltsx_t.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct fast_count_t
    {
        public ushort fbase;
        public ushort fcount;
    }


    /// <summary>
    /// 24 bytes: three words, the 4-byte Fact at byte 6, a private complex_t and two private words,
    /// then the 6-byte flimit at byte 18.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct freq_data_t
    {
        public ushort fflt_code;
        public ushort new_value;
        public short deadfreq;

        public fast_count_t Fact;
        complex_t old_value;
        ushort old_freq11;
        ushort old_freq12;
        public glitch_t flimit;
    }

    
    /// <summary>
    /// 6 bytes: a signed level, then the 4-byte counter.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct glitch_t
    {
        public short level;
        public fast_count_t counter;
    }

    
    /// <summary>
    /// 6 bytes. The complex value after flt_code is private, so only flt_code is reachable from C#.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct one_phase_t
    {
        public ushort flt_code;
        complex_t value;
    }

    
    /// <summary>
    /// Both views start at offset 0 and are 12 bytes long, so the union is 12 bytes and writing one
    /// view overwrites the other. Nothing in the struct records which view applies.
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Pack = 1)]
    internal struct parameters_t
    {
        [FieldOffset(0)] public analog_params_t analog_params;
        [FieldOffset(0)] public event_params_t event_params;
    }


    /// <summary>
    /// Same 32-byte header and 1152-byte total as program_t. uart_prog, output_width, the typed
    /// xseg and pmu_dseg_t take the places of dcm_prog, slowdown, the word array and dseg_t, so a
    /// slot's bytes can be marshalled as either struct.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct pmu_program_t
    {
        public byte prefault;
        public byte postfault;
        public byte minfault;
        public byte maxfault;

        public byte boards;
        public byte cminus1;
        public byte pseg_select;
        public byte dpm_address_high;

        /// <summary>
        /// Exactly 16 bytes when marshalled, occupying bytes 8 to 23. output_width follows at byte
        /// 24.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16)]
        public byte[] uart_prog;

        public byte output_width;
        public byte prog_type;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
        public byte[] unused;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
        public byte[] union;
        /// <summary>
        /// Starts at byte 32 and fills 1024 bytes, just as program_t's 512-word xseg does.
        /// </summary>
        public pmu_xseg_t xseg;
        public pmu_dseg_t dseg;
        public gseg_t gseg;
    }


    /// <summary>
    /// 4 header bytes, 84 channel entries of 12 bytes, then 6 spare words: 4 + 1008 + 12 = 1024
    /// bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct pmu_xseg_t
    {
        public byte CONFIG_0;
        public byte scan_width;
        public byte irig_offset;
        public byte CONFIG_1;

        /// <summary>
        /// Element i sits at byte 4 + 12 × i of this block; for example, channel 83 starts at byte
        /// 1000.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 84)]
        public parameters_t[] channel_params;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 6)]
        public ushort[] unused;
    }

    /// <summary>
    /// A 32-byte header, the 1024-byte xseg at byte 32, dseg at byte 1056 and gseg at 1120, for
    /// 1152 bytes in all.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct program_t
    {
        public byte prefault;
        public byte postfault;
        public byte minfault;
        public byte maxfault;

        public byte boards;
        public byte cminus1;
        public byte pseg_select;
        public byte dpm_address_high;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16)]
        public byte[] dcm_prog;

        /// <summary>
        /// slowdown sits at byte 24 and prog_type at byte 25, the same offsets as output_width and
        /// prog_type in pmu_program_t.
        /// </summary>
        public byte slowdown;
        public byte prog_type;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
        public byte[] unused;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
        public byte[] union;

        /// <summary>
        /// A DSP address from gseg_t maps to index address − 1536; for example, address 1600 is
        /// xseg[64].
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 512)]
        public ushort[] xseg;
        public dseg_t dseg;
        public gseg_t gseg;
    }


    /// <summary>
    /// 6 bytes: sbase, a private count word, then shyster. Among these structs only volts_t embeds
    /// it.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct slow_count_t
    {
        public ushort sbase;
        ushort scount;
        public ushort shyster;
    }


    /// <summary>
    /// Program slots occupy bytes 0 to 5759, pseg1 starts at 5760, pseg2 at 6784, recorder at 7808
    /// and crc_sum at 8190, for an 8192-byte image.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct tcf_structure
    {
        /// <summary>
        /// Each slot is 1152 bytes, so slot k begins at byte 1152 × k; slot 4 begins at 4608.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 5)]
        public program_t[] program;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 512)]
        public ushort[] pseg1;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 512)]
        public ushort[] pseg2;
        public recorder_t recorder;
        /// <summary>
        /// The last two bytes of the image. Nothing in these structs computes or checks this word.
        /// </summary>
        public ushort crc_sum;
    }

    
    /// <summary>
    /// 30 bytes: flt_code, three private phase values stored in C, B, A order, two 6-byte glitch
    /// blocks, then the 4-byte pos_seq.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct three_phase_t
    {
        public ushort flt_code;
        complex_t phaseC;
        complex_t phaseB;
        complex_t phaseA;
        public glitch_t zero_seq;
        public glitch_t neg_seq;
        public complex_t pos_seq;
    }

    
    /// <summary>
    /// 38 bytes: the 6-byte one_phase_t plus the 32-byte volts_t.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct volts_1
    {
        public one_phase_t volts_one;
        public volts_t v1test;
    }

    
    /// <summary>
    /// 26 bytes: the same prefix with the 20-byte voltsx_t. volts_1 and volts_1x therefore differ
    /// in size and can't stand in for each other.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct volts_1x
    {
        public one_phase_t volts_one;
        public voltsx_t v1test;
    }

    
    /// <summary>
    /// 62 bytes: three_phase_t (30) plus volts_t (32).
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct volts_3
    {
        public three_phase_t volts_three;
        public volts_t v3test;
    }

    
    /// <summary>
    /// 50 bytes: three_phase_t (30) plus voltsx_t (20).
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct volts_3x
    {
        public three_phase_t volts_three;
        public voltsx_t v3test;
    }

    
    /// <summary>
    /// 20 bytes: two public words and two private words, then the low and high glitch blocks at
    /// bytes 8 and 14.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct volts_dc
    {
        public ushort flt_code;
        public ushort DCfct;
        ushort DCvalue11;
        ushort DCvalue12;
        public glitch_t DClow;
        public glitch_t DChigh;
    }

   
    /// <summary>
    /// 32 bytes. voltsx_t keeps the same field order but drops the second accumulator pair, dv_band
    /// and dv_count, 12 bytes in all.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct volts_t
    {
        public short dv_factor;
        public short deadvolts;
        ushort dv_accum11;
        ushort dv_accum12;
        ushort dv_accum21;
        ushort dv_accum22;
        public ushort dv_band;
        public fast_count_t Vact;
        public slow_count_t dv_count;
        public short low_volt;
        public fast_count_t low_count;
        public short hi_volt;
    }

    
    /// <summary>
    /// 20 bytes. Vact sits at byte 8 here but at byte 14 in volts_t.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct voltsx_t
    {
        public short dv_factor;
        public short deadvolts;
        ushort dv_accum11;
        ushort dv_accum12;
        public fast_count_t Vact;
        public short low_volt;
        public fast_count_t low_count;
        public short hi_volt;
    }


    /// <summary>
    /// A fault program's 32 data-segment words in the order PolyEdit's FltDsegStr gives them,
    /// SIGN at word 0 to PhB at word 29, then two spare words: 64 bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct dseg_t
    {
        /// <summary>
        /// Each word's byte offset is twice its position, so PhB is at byte 58 and the private
        /// spares fill bytes 60 to 63.
        /// </summary>
        public ushort SIGN;
        public ushort ZERO;
        public ushort FFF0;
        public ushort ALL_ONES;
        public ushort Crr;
        public ushort Cri;
        public ushort Crd;
        public ushort Cir;
        public ushort Cii;
        public ushort Cid;
        public ushort seq0;
        public ushort seq1;
        public ushort seq2;
        public ushort seq3;
        public ushort seq4;
        public ushort seq5;
        public ushort THIRD;
        public ushort COSLIM;
        public ushort Fshift;
        public ushort Freq1;
        public ushort Freq2;
        public ushort Ffact;
        public ushort VUP;
        public ushort VDN;
        public ushort VOLTS;
        public ushort FAULT0;
        public ushort INDATA;
        public ushort COS;
        public ushort BIAS;
        public ushort PhB;
        ushort spare30;
        ushort spare31;
    }


    /// <summary>
    /// The same 64 bytes as dseg_t, read as a continuous (CDC) program's settings. The fourteen
    /// named words come first; the rest are spare.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct cdc_dseg_t
    {
        /// <summary>
        /// TIME_SPACING through ADC_OFFSET match pmu_dseg_t in order and type, so the first 20
        /// bytes read the same through either struct.
        /// </summary>
        public short TIME_SPACING;
        public short TIME_SHIFT;
        public short uFreq;
        public short uPower;
        public short uDirect;
        public ushort FREQSHIFT;
        public ushort POWERSCALE;
        public ushort FREQSCALE;
        public ushort FREQ_HOLD_OFF;
        public short ADC_OFFSET;
        /// <summary>
        /// DIGITAL_ADDRESS through SEQUESTER_ADDRESS occupy bytes 20 to 27; pmu_dseg_t has spare
        /// words at these offsets.
        /// </summary>
        public short DIGITAL_ADDRESS;
        public short NO_TO_CLEAR;
        public short NO_TO_XFER;
        public short SEQUESTER_ADDRESS;
        /// <summary>
        /// 18 words fill bytes 28 to 63. The private array is still marshalled at its full size.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 18)]
        ushort[] spare;
    }


    /// <summary>
    /// The same 64 bytes as dseg_t, read as a PMU program's settings: the filter and scaling
    /// words in cdc_dseg_t's places, the rest spare.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct pmu_dseg_t
    {
        public short TIME_SPACING;
        public short TIME_SHIFT;
        public short uFreq;
        public short uPower;
        public short uDirect;
        public ushort FREQSHIFT;
        public ushort POWERSCALE;
        public ushort FREQSCALE;
        public ushort FREQ_HOLD_OFF;
        public short ADC_OFFSET;
        /// <summary>
        /// 22 spare words, from byte 20 to 63.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 22)]
        public ushort[] spare;
    }


    /// <summary>
    /// 16 words, 32 bytes. Word 3 holds the entry the DSP dispatches to and word 4 the start of
    /// the output dispatch list, as a DSP address (xseg index + 1536).
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct gseg_t
    {
        /// <summary>
        /// The three private words before dispatch keep it at byte 6 and disp_start at byte 8.
        /// </summary>
        ushort gseg0;
        ushort gseg1;
        ushort gseg2;
        public ushort dispatch;
        public ushort disp_start;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 11)]
        ushort[] gseg5;
    }


    /// <summary>
    /// The recorder block, 382 bytes, in the order PolyEdit reads it (RecorderStruct). Text is
    /// kept as raw bytes, so a byte above 127 reads back unchanged.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct recorder_t
    {
        /// <summary>
        /// 256 private filler bytes, so timestamp starts at byte 256 of the block.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 256)]
        byte[] dummy1;
        public uint timestamp;                  // SCF_Time
        public ushort scm_sample_clock_rate;    // RTC_Sample_rate
        public ushort scm_cable_delay;          // RTC_Cable_delay
        public ushort scm_glitch_filter;        // RTC_Glitch_cntr
        /// <summary>
        /// A signed 32-bit value at byte 266, after timestamp and three 16-bit words.
        /// </summary>
        public int scm_irigb_out_shift;         // RTC_Irigb_out_shift
        /// <summary>
        /// Filler at bytes 270 to 279; options follows at byte 280.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10)]
        byte[] dummy2;
        /// <summary>
        /// PolyEdit leaves this byte alone: bit 0 inhibits the IRIG-B alarm, bit 1 the mass
        /// storage alarm, bit 2 selects odd IRIG-B input parity.
        /// </summary>
        byte options;
        /// <summary>
        /// Bit 1 selects the fast IRIG-B state; bits 4 and 5 the dial-out option.
        /// </summary>
        byte call_and_time;
        /// <summary>
        /// COM1 speed code in the low nibble, COM2 in the high; a code is 115200 / bps, 0 read
        /// as 6 (19200).
        /// </summary>
        byte portspeeds;
        /// <summary>
        /// Private with no accessor; it keeps memory_limit at byte 284.
        /// </summary>
        byte floppy;
        public ushort memory_limit;
        public ushort overwrite_mask;
        /// <summary>
        /// Fixed-size text fields at bytes 288, 320 and 324, read and written through the string
        /// properties below.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
        byte[] station;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 4)]
        byte[] label;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 50)]
        byte[] phone;
        /// <summary>
        /// Modem type in bits 5-7, modem port in bits 3-4, modem port speed in bits 0-2.
        /// </summary>
        public byte modem;
        byte overview_compression;
        short overview_set;
        public byte irigb_offset;
        public byte irigb_mask;
        /// <summary>
        /// The IRIG-B rate: the scan rate, negative when not inverted, as PolyEdit reads it.
        /// </summary>
        public short irigb_rate;

        /// <summary>
        /// These properties need the backing arrays to exist, as they do after marshalling from
        /// bytes; on a default struct the arrays are null and the accessors throw. The arrays are
        /// references, so copies of a recorder_t share them: text set through one copy shows in the
        /// others, while the bit-field setters change only the copy they run on.
        /// </summary>
        public string station_name { get { return GetText(station); } set { SetText(station, value); } }
        public string record_label { get { return GetText(label); } set { SetText(label, value); } }
        public string dial_string { get { return GetText(phone); } set { SetText(phone, value); } }

        /// <summary>
        /// The setter flips the sign and keeps the magnitude, so 100 becomes −100 when set to
        /// false; it does nothing if the value already matches. A rate of 0 reads as inverted.
        /// </summary>
        public bool irigb_inverted {
            get { return irigb_rate >= 0; }
            set { if(value != irigb_inverted) irigb_rate = (short)-irigb_rate; }
        }
        /// <summary>
        /// Each option setter ORs its bit in or masks it out, leaving the other bits alone; for
        /// example, options 0x06 with this set to true becomes 0x07.
        /// </summary>
        public bool irigb_alarm_inhibit {
            get { return (options & 0x01) != 0; }
            set { options = (byte)(value ? options | 0x01 : options & ~0x01); }
        }
        public bool mass_storage_alarm_inhibit {
            get { return (options & 0x02) != 0; }
            set { options = (byte)(value ? options | 0x02 : options & ~0x02); }
        }
        public bool scm_odd_parity {
            get { return (options & 0x04) != 0; }
            set { options = (byte)(value ? options | 0x04 : options & ~0x04); }
        }

        /// <summary>
        /// Each setter replaces only its own nibble. Setting COM1 to 9600 on 0x60 gives 0x6C, and
        /// COM2 still reads 19200.
        /// </summary>
        public int com1_port_speed {
            get { return PortSpeed(portspeeds & 0x0F); }
            set { portspeeds = (byte)((portspeeds & 0xF0) | PortCode(value)); }
        }
        public int com2_port_speed {
            get { return PortSpeed(portspeeds >> 4); }
            set { portspeeds = (byte)((portspeeds & 0x0F) | (PortCode(value) << 4)); }
        }
        /// <summary>
        /// Code 12 gives 9600, 1 gives 115200, and the largest nibble, 15, gives 7680.
        /// </summary>
        private static int PortSpeed(int code) { return 115200 / (code == 0 ? 6 : code); }
        /// <summary>
        /// The quotient is cut to four bits: 38400 gives 3 and 9600 gives 12, while 300 gives 384,
        /// stored as 384 &amp; 0x0F = 0. Zero or negative speeds store 6.
        /// </summary>
        private static int PortCode(int speed) { return speed > 0 ? (115200 / speed) & 0x0F : 6; }

        // The texts PolyEdit shows for the modem byte's fields.
        public string modem_type {
            // Only bits 5 to 7 count. Four of their eight patterns have named texts; the other
            // four fall to the default.
            get {
                switch(modem & 0xE0) {
                    case 0x00: return "Telebit Trailblazer";
                    case 0x40: return "Telebit Worldblazer";
                    case 0x80: return "Hayes Ultra";
                    case 0x20: return "US Robotics Compatible";
                    default: return "No default initialization";
                }
            }
        }
        public string modem_port {
            // Bits 3 and 4 give an index from 0 to 3, so the lookup always finds an entry. A new
            // array is built on each read.
            get { return new[] { "Host Port (COM 0)", "Recorder COM1 (AUX COM)", "Recorder COM2", "Recorder COM3 (Internal)" }[(modem >> 3) & 0x03]; }
        }
        public int modem_port_speed {
            // Only bits 0 to 2 count: codes 0, 5 and 4 give 19200, 38400 and 57600, and the other
            // five codes all read as 9600.
            get {
                switch(modem & 0x07) {
                    case 0: return 19200;
                    case 5: return 38400;
                    case 4: return 57600;
                    default: return 9600;
                }
            }
        }
        public string dial_out_until {
            // Bits 4 and 5 index the four texts, so 0x30 reads as the last one.
            get { return new[] { "Anybody is reached", "A Master is reached", "Master1 is reached", "Disabled" }[(call_and_time >> 4) & 0x03]; }
        }
        /// <summary>
        /// Takes the dial-out bits (0x00, 0x10, 0x20 or 0x30) and keeps the IRIG-B state bit.
        /// </summary>
        public void SetDialOutUntil(byte value)
        {
            // value is masked to 0x30 first, so any other bits in it are dropped, and only bits 4
            // and 5 of the stored byte change; for example, 0x02 with 0x20 gives 0x22.
            call_and_time = (byte)((call_and_time & ~0x30) | (value & 0x30));
        }

        private static string GetText(byte[] bytes)
        {
            // Each byte maps to the char with the same code, 0 to 255.
            string text = new string(Array.ConvertAll(bytes, b => (char)b));
            // The text ends at the first NUL. A field with no NUL returns all its bytes, for
            // example all 32 for the station.
            return text.Split('\0')[0];
        }
        /// <summary>
        /// Every byte of the field is written, so shorter text clears what was there before. Each
        /// char is stored as its low byte, so codes up to 255 read back unchanged through GetText.
        /// </summary>
        private static void SetText(byte[] bytes, string text)
        {
            // Cut to the field and padded with NULs.
            for(int i = 0; i < bytes.Length; i++)
                bytes[i] = i < text.Length ? (byte)text[i] : (byte)0;
        }
    }
}
