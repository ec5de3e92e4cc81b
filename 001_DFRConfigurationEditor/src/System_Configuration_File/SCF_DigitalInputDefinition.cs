/*
 * Wraps one discrete_digital_t record held in its own field and gives typed access to it, with the
 * text fields as NUL-padded ASCII. normal_state packs three things into one 0–7 number: the
 * Normal_State flag, whether nomenclature is nonzero, and the Invert_Nomenclature flag.
 * GetNormalStateString turns the same three bits into a label. The copy constructor builds a
 * separate record, which CCF_File.AddDiscreteDigitals clones before changing channel_id.
 */
using System;
using System.Runtime.InteropServices;

namespace System_Configuration_File {
    internal class SCF_DigitalInputDefinition {
        private discrete_digital_t discrete_digital;
        public discrete_digital_t digital { get { return discrete_digital; } }
        public ushort channel_id {
            get { return discrete_digital.channel_id; }
            set { discrete_digital.channel_id = value; }
        }
        public bool is_used { get { return channel_id != 65535; } }

        public ushort input_mask {
            get { return discrete_digital.input_mask; }
            set { discrete_digital.input_mask = value; }
        }
        public ushort flags {
            get { return discrete_digital.flags; }
            set { discrete_digital.flags = value; }
        }
        private static class FlagBits {
            public const ushort Invert_Nomenclature = 0x0010;
            public const ushort Level = 0x0008;
            public const ushort Change = 0x0004;
            public const ushort n_to_a = 0x0002;
            public const ushort Normal_State = 0x0001;
        }
        public int normal_state {
            // Bit 0 is Normal_State, bit 1 is a nonzero nomenclature and bit 2 is
            // Invert_Nomenclature, so nomenclature 1 with flags 0x11 gives 7.
            get { return (flags & FlagBits.Normal_State) | (nomenclature > 0 ? 0x0002 : 0) | ((flags & FlagBits.Invert_Nomenclature) > 0 ? 0x0004 : 0); }
            // Reverses the getter for values 0–7. For example, 6 stores nomenclature 1, sets
            // Invert_Nomenclature and clears Normal_State, leaving the other flag bits alone.
            set { nomenclature = (byte)((value >> 1) & 0x0001); flags &= unchecked((ushort)~(FlagBits.Invert_Nomenclature | FlagBits.Normal_State)); flags |= (byte)((value & 0x0004) > 0 ? FlagBits.Invert_Nomenclature : 0); flags |= (byte)((value & 0x0001) > 0 ? FlagBits.Normal_State : 0); }
        }
        public string normal_state_string {
            get { return GetNormalStateString(); }
        }
        public byte nomenclature {
            get { return discrete_digital.nomenclature; }
            set { discrete_digital.nomenclature = value; }
        }
        public int program_index { // used to group channels by program
            get { return channel_id >> 5; }
        }
        public string graph_label {
            get { string name = new string(discrete_digital.graph_label); return name.Split('\0')[0]; }
            // Pads to 10 characters, one more than a channel's graph label.
            set { discrete_digital.graph_label = System.Text.Encoding.ASCII.GetChars(System.Text.Encoding.ASCII.GetBytes(value.PadRight(10, '\0'))); }
        }

        public string identifier {
            get { string name = new string(discrete_digital.identifier); return name.Split('\0')[0]; }
            set { discrete_digital.identifier = System.Text.Encoding.ASCII.GetChars(System.Text.Encoding.ASCII.GetBytes(value.PadRight(30, '\0'))); }
        }
        /// <summary>
        /// Not part of the record; the copy constructor leaves it at 0.
        /// </summary>
        public int channel_number { get; set; } // For Event channels!
        public SCF_DigitalInputDefinition(int ch_number, discrete_digital_t scf_discrete_digital) {
            discrete_digital = scf_discrete_digital;
            channel_number = ch_number;
        }
        public SCF_DigitalInputDefinition(SCF_DigitalInputDefinition digital_input) {
            IntPtr ptr = Marshal.AllocHGlobal(Marshal.SizeOf(digital_input.digital));
            // Zeroed first: Mono's marshaller writes a char array only up to its first NUL.
            Marshal.Copy(new byte[Marshal.SizeOf(digital_input.digital)], 0, ptr, Marshal.SizeOf(digital_input.digital));
            Marshal.StructureToPtr(digital_input.digital, ptr, true);
            // The record read back from the zeroed block has char arrays separate from the
            // source's.
            discrete_digital = Marshal.PtrToStructure<discrete_digital_t>(ptr);
            Marshal.FreeHGlobal(ptr);
        }

        /// <summary>
        /// Nomenclature picks On/Off or Open/Closed, Invert_Nomenclature swaps the two words, and
        /// the leading digit is the Normal_State bit. For example, nomenclature 0, inverted, with
        /// state 1 gives "1 : Open".
        /// </summary>
        private string GetNormalStateString() {
           if(nomenclature > 0) { // On/Off
                if((flags & FlagBits.Invert_Nomenclature) > 0) {
                    return (flags & FlagBits.Normal_State) > 0 ? "1 : Off" : "0 : On";
                } else {
                    return (flags & FlagBits.Normal_State) > 0 ? "1 : On" : "0 : Off";
                }
            } else { // Open/Closed
                if((flags & FlagBits.Invert_Nomenclature) > 0) {
                    return (flags & FlagBits.Normal_State) > 0 ? "1 : Open" : "0 : Closed";
                } else {
                    return (flags & FlagBits.Normal_State) > 0 ? "1 : Closed" : "0 : Open";
                }
            }
        }
    }
}
