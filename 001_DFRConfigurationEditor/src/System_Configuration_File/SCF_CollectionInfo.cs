namespace System_Configuration_File {
    /// <summary>
    /// Holds its own copy of the struct, so setters change only this copy; the collection order
    /// array is still shared.
    /// </summary>
    internal class SCF_CollectionInfo {
        private collection_info_t collection_info;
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
            // Any value other than 50 is stored as 60.
            set { collection_info.line_frequency = value == 50 ? (ushort)50 : (ushort)60; } // Make sure something reasonable is stored!
        }
        public ushort input_rate {
            get { return collection_info.input_rate; }
            set { collection_info.input_rate = value; }
        }

        public ushort[] collection_order { get { return collection_info.collection_order; } }
        public SCF_CollectionInfo(collection_info_t scf_collection_info) {
            collection_info = scf_collection_info;
        }
    }
}
