/*
 * Maps the header fields of an SCF_File's binary record to properties that read and write the
 * record in place through a ref accessor. Most values pass straight through. The IRIG-B polarity
 * byte is shown as a bool and a label. The two 16-bit time halves are joined into one timestamp,
 * and the type byte is named from a fixed table.
 */
using System.Windows.Controls;

namespace System_Configuration_File {
    /// <summary>
    /// Works on the file's own header record, so what is set here is what SCF_File.Save writes.
    /// </summary>
    internal class SCF_ConfigurationInfo {
        private SCF_File scf;
        /// <summary>
        /// Evaluated through scf on every access, so a later replacement of scf_binary is followed.
        /// </summary>
        private ref configuration_info_t configuration_info => ref scf.scf_binary.configuration_info;
        public ushort irigb_offset {
            get { return configuration_info.irigb_offset; }
            set { configuration_info.irigb_offset = value; }
        }
        public ushort irigb_mask {
            get { return configuration_info.irigb_mask; }
            set { configuration_info.irigb_mask = value; }
        }
        public bool irigb_inverted {
            // A stored polarity of 0 means inverted, and any other stored value reads as
            // non-inverted. The setter writes only 0 or 1.
            get { return configuration_info.irigb_polarity == 0; }
            set { configuration_info.irigb_polarity = value ? (byte)0 : (byte)1; }
        }
        public string irigb_polarity {
            get { return irigb_inverted ? "Inverted" : "Non-Inverted"; }
        }
        private ushort time_low {
            get { return configuration_info.time_low; }
            set { configuration_info.time_low = value; }
        }
        public byte scf_type {
            get { return configuration_info.scf_type; }
            set { configuration_info.scf_type = value; }
        }
        public string scf_type_string {
            get { return GetSCF_Type(); }
        }
        public ushort digitals_count {
            get { return configuration_info.digitals_count; }
            set { configuration_info.digitals_count = value; }
        }
        private ushort time_high {
            get { return configuration_info.time_high; }
            set { configuration_info.time_high = value; }
        }
        public uint timestamp {
            // time_high is the upper 16 bits, so high 1 and low 2 give 65538; the setter splits a
            // value the same way.
            get { return ((uint)time_high << 16) | time_low; }
            set { time_low = (ushort)value; time_high = (ushort)(value >> 16); }
        }
        public ushort print_magnification {
            get { return configuration_info.print_mag; }
            set { configuration_info.print_mag = value; }
        }
        public byte initial_time {
            get { return configuration_info.init_qtrs; }
            set { configuration_info.init_qtrs = value; }
        }
        public byte last_time {
            get { return configuration_info.last_qtrs; }
            set { configuration_info.last_qtrs = value; }
        }
        public ushort options {
            get { return configuration_info.flags; }
            set { configuration_info.flags = value; }
        }
        public SCF_ConfigurationInfo(SCF_File scf_file) {
            scf = scf_file;
        }
        private string GetSCF_Type() {
            string[] types = new[] { "DFR", "undefined", "IED 01", "IED 02", "COM MTI", "Continuous" };
            // Type 1 and any type above 5 both read as "undefined".
            if(scf_type > types.Length-1) return "undefined";
            return types[scf_type];
        }
    }
}
