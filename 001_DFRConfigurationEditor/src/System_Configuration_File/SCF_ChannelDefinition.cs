/*
 * Presents one element of a channel_t array, chosen by index, as typed properties. Getters read
 * through channel, and setters write through channels[index], so edits land in the array passed to
 * the constructor. Several fields pack more than one value. The low two flag bits give the channel
 * type, and power_flags holds group, signal type and phase. calc_and_ivpair holds a calculation
 * kind and an IV pair number, and primary_windings carries two trigger bits above a 14-bit count.
 * The copy constructor instead builds a detached copy in its own one-element array.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace System_Configuration_File {
    internal class SCF_ChannelDefinition {
        private const byte IVPAIR = 0x3F; // used for masking only the iv_pair bits from calc_and_ivpair
        public static class FlagBits {
            public const byte CHANNEL_TYPE     = 0b00000011;
            public const byte Digital          = 0b00000000;
            public const byte Analog           = 0b00000001;
            public const byte Counter          = 0b00000010;
            public const byte Magnitude        = 0b00000011;
            public const byte SEC_COUNT_LOW    = 0b00000100;
            public const byte IED_FREQ         = 0b00000101;
            public const byte SEC_COUNT_HIGH   = 0b00000110;
            public const byte IED_TRIGGER      = 0b00001000;
            public const byte IED_BLOCKING     = 0b00001010;
            public const byte TIME_QUALITY     = 0b00001100;
            public const byte UNPARSED_DIGITAL = 0b00010000;
        }
        /// <summary>
        /// The group sits in the high nibble, the signal type in bits 2–3 and the phase in bits
        /// 0–1. The signal type constants are kept unshifted, so VoltsDC is 8, not 2.
        /// </summary>
        public static class PowerFlagBits {
            public const byte GROUP     = 0b11110000;
            public const byte SIGNAL_TYPE = 0b1100;
            public const byte VoltsPP   = 0b1100;
            public const byte VoltsDC   = 0b1000;
            public const byte VoltsPN   = 0b0100;
            public const byte AmpsAC    = 0b0000;
            public const byte PHASE     = 0b0011;
            public const byte PhaseA    = 0b0001;
            public const byte PhaseB    = 0b0010;
            public const byte PhaseC    = 0b0011;
        }
        private channel_t[] channels; // (array) reference
        private int index;            // index of represented channel
        public channel_t channel {
            get { return channels[index]; }
        }
        public ushort channel_id {
            get { return channel.channel_id; }
            set { channels[index].channel_id = value; }
        }
        /// <summary>
        /// Assigning true is ignored; a slot becomes used only when channel_id gets a value other
        /// than 65535.
        /// </summary>
        public bool is_used {
            get { return channel_id != 65535; }
            set { if(!value) channel_id = 65535; }
        }
        public byte flags {
            get { return channel.flags; }
            set { channels[index].flags = value; }
        }
        public bool is_analog {
            get { return (flags & FlagBits.CHANNEL_TYPE) == FlagBits.Analog; }
        }
        public bool is_counter {
            get { return (flags & FlagBits.CHANNEL_TYPE) == FlagBits.Counter; }
        }
        /// <summary>
        /// A channel whose type bits are Digital but whose calc_and_ivpair is nonzero answers false
        /// to all four type tests.
        /// </summary>
        public bool is_digital {
            get { return (flags & FlagBits.CHANNEL_TYPE) == FlagBits.Digital && do_digital; }
        }
        public bool is_magnitude {
            get { return (flags & FlagBits.CHANNEL_TYPE) == FlagBits.Magnitude; }
        }
        public bool is_keyword {
            get { return (flags & FlagBits.UNPARSED_DIGITAL) == FlagBits.UNPARSED_DIGITAL; }
        }
        public byte power_flags {
            get { return channel.power_flags; }
            set { channels[index].power_flags = value; }
        }
        /// <summary>
        /// The group is 0–15. The setter masks larger values and keeps the other bits, so 18 (0x120
        /// once shifted) stores group 2.
        /// </summary>
        public int group_number {
            get { return (power_flags & PowerFlagBits.GROUP) >> 4; }
            set { power_flags = (byte)((power_flags & ~PowerFlagBits.GROUP) | (value << 4 & PowerFlagBits.GROUP)); }
        }
        public int signal_type {
            get { return power_flags & PowerFlagBits.SIGNAL_TYPE; }
            // Also sets or clears is_Vdc_signal, so choosing VoltsDC (8) sets bit 14 of
            // primary_windings.
            set { power_flags = (byte)((power_flags & ~PowerFlagBits.SIGNAL_TYPE) | (value & PowerFlagBits.SIGNAL_TYPE)); is_Vdc_signal = (value & PowerFlagBits.SIGNAL_TYPE) == PowerFlagBits.VoltsDC; }
        }
        public string signal_type_string {
            // Shifting the unshifted type right by 2 gives indexes 0–3; for example, VoltsDC 8
            // gives 2, "DC (current or voltage)".
            get { return "AC Current;AC Voltage (phase-to-neutral);DC (current or voltage);AC Voltage (phase-to-phase)".Split(';')[signal_type >> 2]; }
        }
        public int phase {
            get { return power_flags & PowerFlagBits.PHASE; }
            set { power_flags = (byte)((power_flags & ~PowerFlagBits.PHASE) | (value & PowerFlagBits.PHASE)); }
        }
        public char phase_char {
            get { return new[] { ' ', 'A', 'B', 'C' }[phase]; }
            // Only uppercase 'A' to 'C' map to phases 1–3. Anything else, 'b' included, stores 0,
            // which reads back as ' '.
            set { int p = value - 'A'; if(p < 0 | p > 2) p = 0; else p++; phase = p; }
        }
        public string graph_label {
            // Text after the first NUL is dropped on read. The setter pads to 9 characters but
            // does not shorten longer values, and ASCII encoding turns non-ASCII characters into
            // '?'.
            get { string name = new string(channel.graph_label); return name.Split('\0')[0]; }
            set { channels[index].graph_label = System.Text.Encoding.ASCII.GetChars(System.Text.Encoding.ASCII.GetBytes(value.PadRight(9, '\0'))); }
        }
        public byte calc_and_ivpair {
            get { return channel.calc_and_ivpair; }
            set { channels[index].calc_and_ivpair = value; }
        }
        private bool do_digital {
            get { return calc_and_ivpair == 0; }
        }
        /// <summary>
        /// The pair number uses the low six bits, 0–63, and the setter keeps the two kind bits, so
        /// writing 65 stores 1.
        /// </summary>
        public int iv_pair {
            get { return calc_and_ivpair & IVPAIR; }
            set { calc_and_ivpair = (byte)((calc_and_ivpair & ~IVPAIR) | (value & IVPAIR)); }
        }
        public string identifier {
            get { string name = new string(channel.identifier); return name.Split('\0')[0]; }
            set { channels[index].identifier = System.Text.Encoding.ASCII.GetChars(System.Text.Encoding.ASCII.GetBytes(value.PadRight(30, '\0'))); }
        }
        public float secondary_calibration {
            get { return channel.secondary_calibration; }
            set { channels[index].secondary_calibration = value; }
        }
        public byte secondary_windings {
            get { return channel.secondary_windings; }
            set { channels[index].secondary_windings = value; }
        }
        public byte decimal_shift {
            get { return channel.decimal_shift; }
            set { channels[index].decimal_shift = value; }
        }
        public ushort primary_windings {
            // Bits 14 and 15 belong to is_Vdc_signal and is_Vdc_trigger, so the count is limited
            // to 0–16383 and the setter keeps those two bits.
            get { return (ushort)(channel.primary_windings & 0x3FFF); }
            set { channels[index].primary_windings = (ushort)((channel.primary_windings & 0xC000) | (value & 0x3FFF)); }
        }
        public float primary_calibration {
            get { return channel.primary_calibration; }
            set { channels[index].primary_calibration = value; }
        }
        public double secondary_max_value {
            // For example, a calibration of 0.5 gives 10.0; a calibration of 0 gives infinity.
            get { return 5.0 / secondary_calibration; }
        }
        public double primary_max_value {
            // Scales the secondary maximum by the winding ratio and the decimal shift. With 10.0,
            // secondary 5, primary 1000 and shift 1, the result is 10×5/(1000×10) = 0.005.
            get { return secondary_max_value * secondary_windings / (primary_windings * Math.Pow(10, decimal_shift)); }
        }
        public string ctpt_ratio {
            get {
                return $"{primary_windings}:{secondary_windings}";
            }
            // Clamps the primary to 1–16383 and the secondary to 1–255. A failed parse yields 0
            // and so becomes 1, which turns "abc" into 1:1, and "20000:300" becomes 16383:255.
            set {
                string[] split_ratio = value.Split(':');
                int primary_windings = 0;
                Int32.TryParse(split_ratio[0], out primary_windings);
                if(primary_windings < 1)
                    this.primary_windings = 1;
                else if(primary_windings > 16383)
                    this.primary_windings = 16383;
                else 
                    this.primary_windings = (ushort)primary_windings;
                int secondary_windings = 1;
                if(split_ratio.Length > 1) {
                    Int32.TryParse(split_ratio[1], out secondary_windings);
                }
                if(secondary_windings < 1)
                    this.secondary_windings = 1;
                else if(secondary_windings > 255)
                    this.secondary_windings = 255;
                else
                    this.secondary_windings = (byte)secondary_windings;
            }
        }
        /// <summary>
        /// The two bits are returned unshifted: 0, 0x4000, 0x8000 or 0xC000.
        /// </summary>
        public int acdc_trigger_bits {
            get { return channel.primary_windings & 0xC000; }
        }
        public bool is_Vdc_signal {
            get { return (channel.primary_windings & 0x4000) > 0; }
            set { channels[index].primary_windings = (ushort)((channels[index].primary_windings & ~0x4000) | (value ? 0x4000 : 0)); }
        }
        public bool is_Vdc_trigger {
            get { return (channel.primary_windings & 0x8000) > 0; }
            set { channels[index].primary_windings = (ushort)((channels[index].primary_windings & ~0x8000) | (value ? 0x8000 : 0)); }
        }
        public string graph_units {
            get { string temp = new string(channel.graph_units); return temp.Split('\0')[0]; }
            set { channels[index].graph_units = System.Text.Encoding.ASCII.GetChars(System.Text.Encoding.ASCII.GetBytes(value.PadRight(10, '\0'))); }
        }
        /// <summary>
        /// Reuses the four bytes of secondary_calibration to hold a 16-bit state, so writing state
        /// replaces the calibration and the reverse. Both directions use the same machine byte
        /// order, so a state value reads back unchanged.
        /// </summary>
        public ushort state {
            get {
                byte[] b = BitConverter.GetBytes(this.channel.secondary_calibration);
                return (ushort)((b[1] << 8) + b[0]);
            }
            set {
                byte[] b = new byte[] { (byte)value, (byte)(value >> 8), 0, 0 };
                this.channels[this.index].secondary_calibration = BitConverter.ToSingle(b, 0);
            }
        }
        // A calculation channel's id carries the collection order index of its source channel in
        // its low 7 bits; bit 7 marks the second channel of a pair (imaginary part, Q or time).
        public int dmaOrder() { return channel_id & 0x7F; }
        public bool isAssociatedChannel() { return (channel_id & 0x80) != 0; }
        // The top two bits of calc_and_ivpair give a calculation output's kind: 0x40 phasor, 0x80
        // frequency, 0xC0 power, neither a direct (DC) value.
        public bool doPhasor() { return (calc_and_ivpair & 0xC0) == 0x40; }
        public bool doFrequency() { return (calc_and_ivpair & 0xC0) == 0x80; }
        public bool doPower() { return (calc_and_ivpair & 0xC0) == 0xC0; }
        public bool doDC() { return (calc_and_ivpair & 0xC0) == 0; }
        /// <summary>
        /// Tested from the channel type bits, not from calc_and_ivpair like the four methods above.
        /// </summary>
        public bool doMagnitude() { return is_magnitude; }
        public int program_index {
            // channel_id divided by 32; for example, 70 gives 2, and an unused id of 65535 gives
            // 2047.
            get { return channel_id >> 5; }
        }
        public int channel_number {
            // A copy made by the copy constructor reports 1, since its index is 0.
            get { return index + 1; }
        }
        /// <summary>
        /// These indexes are kept on this object, not in channel_t, so the copy constructor does
        /// not carry them over and they start at -1.
        /// </summary>
        public int collection_order_index { get; set; } = -1;
        public int dispatch_list_index { get; set; } = -1;
        private SCF_ChannelDefinition() { // Private to discourage use.
            this.collection_order_index = -1;
            this.dispatch_list_index = -1;
        }
        /// <summary>
        /// An index out of range fails at the first property access, not here.
        /// </summary>
        public SCF_ChannelDefinition(channel_t[] scf_channels, int scf_index) : this() {
            channels = scf_channels;
            index = scf_index;
        }
        public SCF_ChannelDefinition(SCF_ChannelDefinition source) : this() {
            // A private one-element array, so writes to the copy never reach the source's array.
            channels = new channel_t[1];
            index = 0;
            IntPtr ptr = Marshal.AllocHGlobal(Marshal.SizeOf(source.channel));
            // Zeroed first: Mono's marshaller writes a char array only up to its first NUL.
            Marshal.Copy(new byte[Marshal.SizeOf(source.channel)], 0, ptr, Marshal.SizeOf(source.channel));
            Marshal.StructureToPtr(source.channel, ptr, true);
            // Reading the block back builds a new channel_t whose char arrays are separate from
            // the source's.
            channels[index] = Marshal.PtrToStructure<channel_t>(ptr);
            Marshal.FreeHGlobal(ptr);
        }
    }
}
