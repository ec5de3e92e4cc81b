/*
 * Views one graph_t in a shared array by index, as SCF_ChannelDefinition does for channels. It
 * writes trace_count and magnification back through the array and returns the graph's trace array.
 */
using System;
using System.Windows.Controls;

namespace System_Configuration_File {
    internal class SCF_GraphDefinition {
        private graph_t[] graphs; // (array) reference
        private int index;        // index of represented graph
        private graph_t graph {
            get { return graphs[index]; }
        }
        public ushort trace_count {
            get { return graph.trace_count; }
            set { graphs[index].trace_count = value; }
        }
        public ushort magnification {
            get { return graph.magnification; }
            set { graphs[index].magnification = value; }
        }
        public trace_t[] traces {
            get { return graph.trace; }
        }

        public SCF_GraphDefinition(graph_t[] scf_graphs, int scf_index) {
            graphs = scf_graphs;
            index = scf_index;
        }

        public static string GetTraceColor(int color) {
            // Only the low four bits choose one of the 16 names, so 0x1C gives 12, "Lt. Red".
            return "Black;Blue;Green;Cyan;Red;Magenta;Brown;White;Gray;Lt. Blue;Lt. Green;Lt. Cyan;Lt. Red;Lt. Magenta;Yellow;Bright White".Split(';')[color & 0x000F];
        }
    }
}
