using System.Collections.Generic;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// One of the SCF's graphs: a title, a magnification and its traces in display order.
    /// </summary>
    class Graph
    {
        public class Trace
        {
            public int channel_id { get; set; }
            public int color { get; set; }
            public float height { get; set; }
            public float scale { get; set; }
        }

        public string name { get; set; }
        public int magnification { get; set; }
        /// <summary>
        /// Follows the traces list; traces must be set before this is read.
        /// </summary>
        public int trace_count { get { return traces.Count; } }
        public List<Trace> traces { get; set; }
    }
}
