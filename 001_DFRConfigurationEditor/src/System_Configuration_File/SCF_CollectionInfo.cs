/*
 * Exposes the collection fields of an SCF_File's binary record as pass-through properties, except
 * that line_frequency stores only 50 or 60.
 */
namespace System_Configuration_File {
    /// <summary>
    /// Works on the file's own record, so what is set here is what SCF_File.Save writes.
    /// </summary>
    internal class SCF_CollectionInfo {
        private SCF_File scf;
        private ref collection_info_t collection_info => ref scf.scf_binary.collection_info;
        public collection_info_t CollectionInfo { get { return collection_info; } }
        public ushort channel_count {
            get { return collection_info.channel_count; }
            set { collection_info.channel_count = value; }
        }
        public ushort output_rate {
            get { return collection_info.output_rate; }
            set { collection_info.output_rate = value; }
        }
        public ushort line_frequency {
            get { return collection_info.line_frequency; }
            // Any value other than 50, such as 0 or 55, is stored as 60.
            set { collection_info.line_frequency = value == 50 ? (ushort)50 : (ushort)60; } // Make sure something reasonable is stored!
        }
        public ushort input_rate {
            get { return collection_info.input_rate; }
            set { collection_info.input_rate = value; }
        }

        /// <summary>
        /// Returns the record's own array, so element writes such as those in CCF_File.Clear change
        /// the record.
        /// </summary>
        public ushort[] collection_order { get { return collection_info.collection_order; } }
        public SCF_CollectionInfo(SCF_File scf_file) {
            scf = scf_file;
        }
    }
}
