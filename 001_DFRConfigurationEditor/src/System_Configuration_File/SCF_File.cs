/*
 * Holds a system configuration file in memory: the fixed records in scf_binary, a list of discrete
 * digital records, and wrapper objects over each channel, graph and info block. Every other
 * constructor first runs the parameterless one, which blanks the records and builds the wrappers.
 * Only then does it read a stream or lay out a default set of boards, so the wrappers exist before
 * any data arrives. Read and Save walk the same fields in the same order and widths,
 * little-endian. Read ends by deriving each channel's collection and dispatch indexes in
 * SetIndexes. The lookups filter the wrapper list, and analog_signals and digital_groups build a
 * new list on each get.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace System_Configuration_File {
    /// <summary>
    /// A system configuration file in the layout PolyEdit reads and writes. The channel, graph
    /// and info wrappers work on scf_binary itself; the discrete digitals are the
    /// digital_inputs list.
    /// </summary>
    internal class SCF_File {
        /// <summary>
        /// The sum of the fixed records: 128 channel records, the collection info, 12 graphs and
        /// the configuration block. Read gives up on any stream with fewer bytes than this left
        /// from its position, because the digital records and the check that follow come in a
        /// varying count.
        /// </summary>
        private const int fixed_length = 128 * 66 + 264 + 12 * 884 + 33; // 19353 bytes
        /// <summary>
        /// A field rather than a property, so Read and Blank can assign members of its nested
        /// structs and arrays in place; assigning a member of a struct returned by a property does
        /// not compile.
        /// </summary>
        public scf_structure scf_binary;
        /// <summary>
        /// Null when fewer than four bytes followed the last whole digital record; Save writes it
        /// back only when it is present.
        /// </summary>
        private byte[] check; // the optional 4-byte tail, kept as read
        /// <summary>
        /// True for a blank or generated file. A read that stopped short or threw leaves it false.
        /// </summary>
        public bool is_valid { get; private set; }
        /// <summary>
        /// Wrap adds one wrapper for each of the 128 channel records, in record order, used or not;
        /// wrapper i stands for scf_binary.channel[i].
        /// </summary>
        public List<SCF_ChannelDefinition> signals { get; } = new List<SCF_ChannelDefinition>();
        public List<SCF_DigitalInputDefinition> digital_inputs { get; } = new List<SCF_DigitalInputDefinition>();
        public List<SCF_GraphDefinition> graphs { get; } = new List<SCF_GraphDefinition>();
        public List<SCF_GraphName> graph_names { get; } = new List<SCF_GraphName>();
        public SCF_ConfigurationInfo configuration_info { get; }
        public SCF_CollectionInfo collection_info { get; }
        /// <summary>
        /// Each get builds a new list of the used analog wrappers; adding to or removing from that
        /// list does not change the file.
        /// </summary>
        public List<SCF_ChannelDefinition> analog_signals {
            get { return signals.FindAll(signal => signal.is_used && signal.is_analog); }
        }
        public List<SCF_ChannelDefinition> digital_groups {
            get { return signals.FindAll(signal => signal.is_used && signal.is_digital && !signal.is_keyword); }
        }

        // An empty file: no channel used, nothing collected.
        public SCF_File() {
            configuration_info = new SCF_ConfigurationInfo(this);
            collection_info = new SCF_CollectionInfo(this);
            // Blank must run before Wrap, because Wrap hands the arrays that Blank creates to the
            // channel and graph wrappers.
            Blank();
            Wrap();
            is_valid = true;
        }
        /// <summary>
        /// The default layout for a number of analogs. Each fault board (1 for 16 analogs, 2 for
        /// 32, 4 for 48 and 64) has its analogs as words 1 up, its two digital groups as words 17
        /// and 18 and a counter as word 19; a channel id is 32 * board + word. The records hold
        /// the analogs first, then each board's groups and counter. The boards' words are
        /// collected in turn, one from each board, as PolyEdit deals them out; each board's in the
        /// order its DCM program scans them (TCF_File(n)), where a digital word stands between two
        /// analogs: A3...An-2, D17, An-1, D18, An, counter, A1, A2. So its dispatch list holds
        /// analog 1 first and ends (end of scan) at the counter, as PolyEdit maps the lines
        /// (SetIndexes).
        /// </summary>
        public SCF_File(int nAnalogs) : this() {
            // 16 or fewer analogs take one board, 17 to 32 take two, and more take four; so 20
            // analogs give 2 boards of 10, and 48 give 4 boards of 12.
            int nBoards = nAnalogs <= 16 ? 1 : nAnalogs <= 32 ? 2 : 4;
            int per_board = nAnalogs / nBoards;
            int record = 0;
            for(int n = 0; n < nAnalogs; n++) {
                SCF_ChannelDefinition channel = signals[record++];
                // The board goes in bits 5 and up and the word (from 1) in the low five bits. With
                // 32 analogs on 2 boards, n = 17 is board 1, word 2, giving id 34.
                channel.channel_id = (ushort)((n / per_board) << 5 | (n % per_board + 1));
                channel.flags = SCF_ChannelDefinition.FlagBits.Analog;
                channel.identifier = string.Format("Analog Input {0}", n + 1);
                channel.graph_label = string.Format("A{0:00}", n + 1);
                channel.graph_units = "";
                channel.ctpt_ratio = "1:1";
                channel.secondary_calibration = 1.0f;
                channel.primary_calibration = 1.0f;
            }
            // Counts discrete inputs across all boards, 16 per group and so 32 per board; it
            // becomes digitals_count below.
            int digital = 0;
            for(int b = 0; b < nBoards; b++) {
                // Words 0x11 and 0x12 are the board's two digital groups and 0x13 its counter,
                // each taking the next record after the analogs.
                for(int word = 0x11; word <= 0x13; word++) {
                    SCF_ChannelDefinition channel = signals[record++];
                    channel.channel_id = (ushort)(b << 5 | word);
                    if(word == 0x13) {
                        channel.flags = SCF_ChannelDefinition.FlagBits.Counter;
                        channel.identifier = string.Format("Counter {0}", b + 1);
                        channel.graph_label = string.Format("CNT{0}", b + 1);
                        continue;
                    }
                    // Groups are numbered from 1 across boards: board 0 has groups 1 and 2, and
                    // board 1 has groups 3 and 4.
                    int group = 2 * b + word - 0x10;
                    channel.flags = SCF_ChannelDefinition.FlagBits.Digital;
                    channel.group_number = group;
                    channel.identifier = string.Format("Digital Group {0}", group);
                    channel.graph_label = string.Format("DG{0}", group);
                    // Bit 15 comes first, so a group's first input has mask 0x8000 and its
                    // sixteenth has 0x0001. Input numbers run on across groups: 1 to 16 in group
                    // 1, 17 to 32 in group 2. NewDigital gives each input its own text arrays.
                    for(int bit = 15; bit >= 0; bit--) {
                        digital++;
                        SCF_DigitalInputDefinition input = new SCF_DigitalInputDefinition(digital, NewDigital());
                        input.channel_id = channel.channel_id;
                        input.input_mask = (ushort)(1 << bit);
                        input.identifier = string.Format("Digital Input {0}", digital);
                        input.graph_label = string.Format("D{0:00}", digital);
                        digital_inputs.Add(input);
                    }
                }
            }
            // For per_board 16 the range is words 3 to 16. Word 17 goes in at index 12, after word
            // 14, and word 18 at index 14, after word 15. That gives 3..14, 17, 15, 18, 16, then
            // 19, 1, 2: nineteen words.
            List<int> words = Enumerable.Range(3, per_board - 2).ToList();
            words.Insert(per_board - 4, 0x11);
            words.Insert(per_board - 2, 0x12);
            words.AddRange(new[] { 0x13, 1, 2 });
            int k = 0;
            // Each word is taken once from every board before the next word, so with two boards
            // the order starts 3, 35, 4, 36. k ends at words times boards: 19 × 2 = 38 for 32
            // analogs, or 15 × 4 = 60 for 48.
            foreach(int word in words)
                for(int b = 0; b < nBoards; b++)
                    collection_info.collection_order[k++] = (ushort)(b << 5 | word);
            collection_info.channel_count = (ushort)k;
            collection_info.line_frequency = 60;
            configuration_info.digitals_count = (ushort)digital;
            // Runs last, because it reads collection_order and channel_count, which must already
            // be filled, to number the collected channels.
            SetIndexes();
        }
        /// <summary>
        /// A missing or unreadable file, or any exception while reading, leaves is_valid false
        /// instead of reaching the caller.
        /// </summary>
        public SCF_File(string filename) : this() {
            try {
                using(FileStream stream = new FileStream(filename, FileMode.Open, FileAccess.Read))
                    Read(stream);
            } catch(Exception) {
                is_valid = false;
            }
        }
        /// <summary>
        /// Reads from the stream's current position, not its start, and leaves the stream open for
        /// the caller.
        /// </summary>
        public SCF_File(MemoryStream filestream) : this() {
            try {
                Read(filestream);
            } catch(Exception) {
                is_valid = false;
            }
        }

        /// <summary>
        /// An existing file is overwritten. Text is cut or padded to each field's width, so a saved
        /// file reads back to the same records apart from text past a field's width. The digital
        /// records come from digital_inputs, so their count on disk follows that list.
        /// </summary>
        public void Save(string filename) {
            using(BinaryWriter writer = new BinaryWriter(new FileStream(filename, FileMode.Create, FileAccess.Write))) {
                // All 128 channel records are written, used or not, 66 bytes each.
                foreach(channel_t c in scf_binary.channel) {
                    writer.Write(c.channel_id);
                    writer.Write(c.flags);
                    writer.Write(c.power_flags);
                    WriteText(writer, c.graph_label, 9);
                    writer.Write(c.calc_and_ivpair);
                    writer.Write(c.secondary_calibration);
                    writer.Write(c.secondary_windings);
                    writer.Write(c.decimal_shift);
                    writer.Write(c.primary_windings);
                    writer.Write(c.primary_calibration);
                    WriteText(writer, c.graph_units, 10);
                    WriteText(writer, c.identifier, 30);
                }
                collection_info_t ci = scf_binary.collection_info;
                writer.Write(ci.channel_count);
                writer.Write(ci.output_rate);
                writer.Write(ci.line_frequency);
                writer.Write(ci.input_rate);
                // All 128 order slots are written, including those past channel_count.
                foreach(ushort id in ci.collection_order)
                    writer.Write(id);
                // 12 graphs of 80 traces each are written; graph titles have no place in the
                // layout and are not written.
                foreach(graph_t g in scf_binary.graph) {
                    writer.Write(g.trace_count);
                    writer.Write(g.magnification);
                    foreach(trace_t t in g.trace) {
                        writer.Write(t.color);
                        writer.Write(t.channel_id);
                        writer.Write(t.height);
                        writer.Write(t.scale);
                    }
                }
                configuration_info_t cf = scf_binary.configuration_info;
                writer.Write(cf.irigb_offset);
                writer.Write(cf.irigb_mask);
                writer.Write(cf.irigb_polarity);
                writer.Write(cf.trip_mask);
                writer.Write(cf.num_trip_markers);
                writer.Write(cf.trip_high);
                writer.Write(cf.time_low);
                writer.Write(cf.screen_mode);
                writer.Write(cf.graph_mode);
                writer.Write(cf.upper_info_mode);
                writer.Write(cf.scf_type);
                writer.Write(cf.digitals_count);
                writer.Write(cf.time_high);
                writer.Write(cf.print_mag);
                writer.Write(cf.hard_graph);
                writer.Write(cf.whats_it);
                writer.Write(cf.init_qtrs);
                writer.Write(cf.last_qtrs);
                writer.Write(cf.flags);
                writer.Write(cf.saved_mag_factor);
                writer.Write(cf.spare1);
                foreach(SCF_DigitalInputDefinition input in digital_inputs) {
                    discrete_digital_t d = input.digital;
                    writer.Write(d.channel_id);
                    writer.Write(d.input_mask);
                    writer.Write(d.flags);
                    writer.Write(d.nomenclature);
                    writer.Write(d.nomenclature_high);
                    writer.Write(d.filter_time);
                    WriteText(writer, d.graph_label, 10);
                    WriteText(writer, d.identifier, 30);
                }
                if(check != null)
                    writer.Write(check);
            }
        }

        // Lookups; each returns null (or an empty list) when nothing matches.
        public SCF_ChannelDefinition GetSignalByCollectionOrderIndex(int index) {
            // Only channels in use match; Find returns the first match in record order.
            return signals.Find(signal => signal.is_used && signal.collection_order_index == index);
        }
        public SCF_ChannelDefinition GetSignalByChannelNumber(int channel_number) {
            // Unlike the other channel lookups, this one does not require is_used.
            return signals.Find(signal => signal.channel_number == channel_number);
        }
        public SCF_ChannelDefinition GetSignalByChannelID(int channel_id) {
            return signals.Find(signal => signal.is_used && signal.channel_id == channel_id);
        }
        // signal_type is a PowerFlagBits signal type (AmpsAC, VoltsPN...).
        public SCF_ChannelDefinition GetSignalByGroupAndPhase(int signal_type, int group_number, char phase) {
            return signals.Find(signal => signal.is_used && signal.is_analog && signal.signal_type == signal_type && signal.group_number == group_number && signal.phase_char == phase);
        }
        public SCF_ChannelDefinition GetSignalByIVPairAndPhase(int signal_type, int iv_pair, char phase) {
            return signals.Find(signal => signal.is_used && signal.is_analog && signal.signal_type == signal_type && signal.iv_pair == iv_pair && signal.phase_char == phase);
        }
        /// <summary>
        /// The used channels of a program (channel id / 32); in collection order when asked,
        /// else in record order.
        /// </summary>
        public List<SCF_ChannelDefinition> GetSignalListForProgram(int program_index, bool in_collection_order) {
            List<SCF_ChannelDefinition> list = signals.FindAll(signal => signal.is_used && signal.program_index == program_index);
            if(in_collection_order)
                list = list.OrderBy(signal => signal.collection_order_index < 1 ? int.MaxValue : signal.collection_order_index).ToList();
            return list;
        }
        public SCF_DigitalInputDefinition GetDiscreteDigitalInput(int channel_number) {
            return digital_inputs.Find(input => input.channel_number == channel_number);
        }
        public SCF_DigitalInputDefinition GetDiscreteDigitalInput(ushort channel_id, ushort input_mask) {
            return digital_inputs.Find(input => input.channel_id == channel_id && input.input_mask == input_mask);
        }
        public List<SCF_DigitalInputDefinition> GetDiscreteDigitalInputs(ushort channel_id) {
            return digital_inputs.FindAll(input => input.channel_id == channel_id);
        }

        /// <summary>
        /// Sets is_valid false first, so a short stream or an exception part way through leaves it
        /// false. It becomes true only once every record, the digitals and the check are read and
        /// SetIndexes has run.
        /// </summary>
        private void Read(Stream stream) {
            is_valid = false;
            // Returning here leaves the blank records from the constructor untouched.
            if(stream.Length - stream.Position < fixed_length) return;
            BinaryReader reader = new BinaryReader(stream);
            // Each record replaces an element of the array Blank made; the array itself is kept,
            // so the wrappers Wrap built on it see the new records.
            for(int i = 0; i < 128; i++) {
                channel_t c = new channel_t();
                c.channel_id = reader.ReadUInt16();
                c.flags = reader.ReadByte();
                c.power_flags = reader.ReadByte();
                c.graph_label = ReadText(reader, 9);
                c.calc_and_ivpair = reader.ReadByte();
                c.secondary_calibration = reader.ReadSingle();
                c.secondary_windings = reader.ReadByte();
                c.decimal_shift = reader.ReadByte();
                c.primary_windings = reader.ReadUInt16();
                c.primary_calibration = reader.ReadSingle();
                c.graph_units = ReadText(reader, 10);
                c.identifier = ReadText(reader, 30);
                scf_binary.channel[i] = c;
            }
            scf_binary.collection_info.channel_count = reader.ReadUInt16();
            scf_binary.collection_info.output_rate = reader.ReadUInt16();
            scf_binary.collection_info.line_frequency = reader.ReadUInt16();
            scf_binary.collection_info.input_rate = reader.ReadUInt16();
            for(int i = 0; i < 128; i++)
                scf_binary.collection_info.collection_order[i] = reader.ReadUInt16();
            // scf_binary.graph[g] is an array element, so its fields are set in place and not on a
            // copy.
            for(int g = 0; g < 12; g++) {
                scf_binary.graph[g].trace_count = reader.ReadUInt16();
                scf_binary.graph[g].magnification = reader.ReadUInt16();
                for(int i = 0; i < 80; i++) {
                    trace_t t = new trace_t();
                    t.color = reader.ReadByte();
                    t.channel_id = reader.ReadUInt16();
                    t.height = reader.ReadSingle();
                    t.scale = reader.ReadSingle();
                    scf_binary.graph[g].trace[i] = t;
                }
            }
            configuration_info_t cf = new configuration_info_t();
            cf.irigb_offset = reader.ReadUInt16();
            cf.irigb_mask = reader.ReadUInt16();
            cf.irigb_polarity = reader.ReadByte();
            cf.trip_mask = reader.ReadUInt16();
            cf.num_trip_markers = reader.ReadByte();
            cf.trip_high = reader.ReadByte();
            cf.time_low = reader.ReadUInt16();
            cf.screen_mode = reader.ReadByte();
            cf.graph_mode = reader.ReadByte();
            cf.upper_info_mode = reader.ReadByte();
            cf.scf_type = reader.ReadByte();
            cf.digitals_count = reader.ReadUInt16();
            cf.time_high = reader.ReadUInt16();
            cf.print_mag = reader.ReadUInt16();
            cf.hard_graph = reader.ReadUInt16();
            cf.whats_it = reader.ReadUInt16();
            cf.init_qtrs = reader.ReadByte();
            cf.last_qtrs = reader.ReadByte();
            cf.flags = reader.ReadUInt16();
            cf.saved_mag_factor = reader.ReadUInt16();
            cf.spare1 = reader.ReadUInt16();
            scf_binary.configuration_info = cf;
            // The rest is 50-byte digital records, then the check if 4 or more bytes are left.
            long remaining = stream.Length - stream.Position;
            digital_inputs.Clear();
            // Only whole 50-byte records are read, numbered from 1. With 1604 bytes left there are
            // 32 records and then a 4-byte check; with 1602 there are 32 records, and the last 2
            // bytes are neither read nor kept.
            for(int n = 1; n <= remaining / 50; n++) {
                discrete_digital_t d = new discrete_digital_t();
                d.channel_id = reader.ReadUInt16();
                d.input_mask = reader.ReadUInt16();
                d.flags = reader.ReadUInt16();
                d.nomenclature = reader.ReadByte();
                d.nomenclature_high = reader.ReadByte();
                d.filter_time = reader.ReadUInt16();
                d.graph_label = ReadText(reader, 10);
                d.identifier = ReadText(reader, 30);
                digital_inputs.Add(new SCF_DigitalInputDefinition(n, d));
            }
            check = remaining % 50 >= 4 ? reader.ReadBytes(4) : null;
            // The indexes depend on the just-read collection order, so this must follow the reads.
            SetIndexes();
            is_valid = true;
        }

        private void Blank() {
            // Every channel starts with id 65535, the same value that marks an unused collection
            // order slot, and with NUL text arrays of the field widths.
            scf_binary.channel = new channel_t[128];
            for(int i = 0; i < 128; i++)
                scf_binary.channel[i] = new channel_t { channel_id = 65535, graph_label = new char[9], graph_units = new char[10], identifier = new char[30] };
            scf_binary.collection_info.collection_order = Enumerable.Repeat((ushort)65535, 128).ToArray();
            scf_binary.graph = new graph_t[12];
            scf_binary.graph_name = new graph_name_t[12];
            for(int g = 0; g < 12; g++) {
                // trace_t is a struct, so each of the 80 array elements is its own copy, with
                // channel id 0xFFFF and every other field zero.
                scf_binary.graph[g].trace = Enumerable.Repeat(new trace_t { channel_id = 0xFFFF }, 80).ToArray();
                scf_binary.graph_name[g].title = new char[80];
            }
        }

        /// <summary>
        /// Builds the wrapper lists once; later reads only change the contents of the arrays handed
        /// over here.
        /// </summary>
        private void Wrap() {
            for(int i = 0; i < 128; i++)
                signals.Add(new SCF_ChannelDefinition(scf_binary.channel, i));
            for(int g = 0; g < 12; g++) {
                graphs.Add(new SCF_GraphDefinition(scf_binary.graph, g));
                graph_names.Add(new SCF_GraphName(scf_binary.graph_name[g]));
            }
        }

        /// <summary>
        /// collection_order_index is the 1-based place of a channel's id in the collection order;
        /// dispatch_list_index the entry of its board's dispatch list that holds its trigger, as
        /// PolyEdit's ScreenLineToTriggerLine finds it: the channel's line among its board's
        /// collected channels plus 3, or plus 2 when the channel at scan position 1 has non-zero
        /// flags, less the board's channel count once when past the last. The scan order is the
        /// board's collection order turned to start after its word 19 channel, as UndoScanOrder
        /// turns it. Both are -1 for a channel not collected.
        /// </summary>
        private void SetIndexes() {
            // Walks the first channel_count slots, bounded by the array length. A slot whose id
            // matches no used channel, or whose channel already has a place, is skipped, so only a
            // channel's first slot counts; skipped slots still count toward the 1-based numbers
            // that follow.
            ushort[] order = collection_info.collection_order;
            Dictionary<int, List<SCF_ChannelDefinition>> boards = new Dictionary<int, List<SCF_ChannelDefinition>>();
            for(int k = 0; k < collection_info.channel_count && k < order.Length; k++) {
                SCF_ChannelDefinition signal = GetSignalByChannelID(order[k]);
                if(signal == null || signal.collection_order_index > 0) continue;
                signal.collection_order_index = k + 1;
                // Collected channels are grouped by program_index, each group in collection order;
                // that order is the board's line order used below.
                if(!boards.ContainsKey(signal.program_index)) boards[signal.program_index] = new List<SCF_ChannelDefinition>();
                boards[signal.program_index].Add(signal);
            }
            foreach(List<SCF_ChannelDefinition> lines in boards.Values) {
                int n = lines.Count;
                int word19 = lines.FindIndex(signal => (signal.channel_id & 0x1F) == 19);
                int shift = lines[(word19 + 2) % n].flags != 0 ? 2 : 3;
                for(int line = 0; line < n; line++)
                    lines[line].dispatch_list_index = line + shift > n - 1 ? line + shift - n : line + shift;
            }
        }

        /// <summary>
        /// A blank digital record with its own NUL text arrays of the field widths.
        /// </summary>
        private static discrete_digital_t NewDigital() {
            return new discrete_digital_t { graph_label = new char[10], identifier = new char[30] };
        }

        // One byte per char, as PolyEdit's ChrW reads them.
        private static char[] ReadText(BinaryReader reader, int length) {
            // Each byte becomes the char with the same code, 0 to 255; trailing NULs are kept in
            // the array.
            return Array.ConvertAll(reader.ReadBytes(length), b => (char)b);
        }
        // Cut or padded with NULs to the field's length.
        private static void WriteText(BinaryWriter writer, char[] text, int length) {
            // The byte cast keeps only the low 8 bits of each char, and a null array writes all
            // NULs.
            for(int i = 0; i < length; i++)
                writer.Write(text != null && i < text.Length ? (byte)text[i] : (byte)0);
        }
    }
}
