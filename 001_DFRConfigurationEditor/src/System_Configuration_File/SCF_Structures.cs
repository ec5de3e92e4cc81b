using System.Runtime.InteropServices;

namespace System_Configuration_File {
    /// <summary>
    /// The records of a system configuration file in the order PolyEdit reads them
    /// (ScfReaderModule): 128 channel records, the collection info, 12 graphs, the 33-byte
    /// configuration block, then 50-byte discrete digital records and an optional 4-byte check.
    /// Text fields hold one byte per char. Pack = 1: field order and widths are the file format.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1, CharSet = CharSet.Ansi)]
    internal struct channel_t { // 66 bytes
        public ushort channel_id;
        public byte flags;
        public byte power_flags;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 9)]
        public char[] graph_label;
        public byte calc_and_ivpair;
        public float secondary_calibration;
        public byte secondary_windings;   // low byte of PolyEdit's "second" word
        public byte decimal_shift;        // its high byte
        public ushort primary_windings;   // top two bits: DC trigger and DC signal flags
        public float primary_calibration;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10)]
        public char[] graph_units;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 30)]
        public char[] identifier;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct collection_info_t { // 264 bytes
        public ushort channel_count;      // ccnt
        public ushort output_rate;        // rate
        public ushort line_frequency;     // pfcnt
        public ushort input_rate;         // lkcnt
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 128)]
        public ushort[] collection_order; // channel ids in the order collected, 65535 unused
    }

    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct trace_t { // 11 bytes
        public byte color;
        public ushort channel_id;
        public float height;
        public float scale;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct graph_t { // 884 bytes
        public ushort trace_count;
        public ushort magnification;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 80)]
        public trace_t[] trace;
    }

    /// <summary>
    /// A graph title. PolyEdit's layout has no place for it, so it is not saved in the file.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1, CharSet = CharSet.Ansi)]
    internal struct graph_name_t {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 80)]
        public char[] title;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    internal struct configuration_info_t { // 33 bytes
        public ushort irigb_offset;       // time_trace
        public ushort irigb_mask;         // time_mask
        public byte irigb_polarity;       // irig_b
        public ushort trip_mask;
        public byte num_trip_markers;
        public byte trip_high;
        public ushort time_low;
        public byte screen_mode;
        public byte graph_mode;
        public byte upper_info_mode;
        public byte scf_type;
        public ushort digitals_count;     // active_digitals
        public ushort time_high;
        public ushort print_mag;
        public ushort hard_graph;
        public ushort whats_it;
        public byte init_qtrs;
        public byte last_qtrs;
        public ushort flags;
        public ushort saved_mag_factor;
        public ushort spare1;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 1, CharSet = CharSet.Ansi)]
    internal struct discrete_digital_t { // 50 bytes
        public ushort channel_id;         // the digital group's channel id
        public ushort input_mask;
        public ushort flags;
        public byte nomenclature;         // low byte of PolyEdit's nomenclature word
        public byte nomenclature_high;
        public ushort filter_time;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10)]
        public char[] graph_label;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 30)]
        public char[] identifier;
    }

    /// <summary>
    /// The fixed part of the file; the discrete digitals are held by SCF_File.digital_inputs.
    /// </summary>
    internal struct scf_structure {
        public channel_t[] channel;
        public collection_info_t collection_info;
        public graph_t[] graph;
        public configuration_info_t configuration_info;
        public graph_name_t[] graph_name;
    }
}
