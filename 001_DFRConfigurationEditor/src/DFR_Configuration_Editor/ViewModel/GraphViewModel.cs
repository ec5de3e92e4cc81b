/*
 * Builds, loads and exports the list of display graphs, each made of a name, a magnification and a
 * list of traces. New generates a default layout from the DCM and analog counts: one analog graph
 * per board, one digital groups graph, one digital events graph per board and a counters graph. It
 * then adds spare graphs until there are eleven in all. Load copies graphs read from a
 * configuration list, and Export writes the list into the SCF binary's graph tables.
 */
using System;
using System.Collections.Generic;
using DFR_Configuration_Editor.Model;
using System_Configuration_File;

namespace DFR_Configuration_Editor.ViewModel {
    internal class GraphViewModel {

        public List<Graph> graphs { get; set; }

        public GraphViewModel() {
            graphs = new List<Graph>();
            New();
        }

        public void New() {
            Graph g;
            int i;

            // Integer division: 32 analogs over 2 DCMs gives 16 per board, and any remainder
            // channels get no trace.
            int channels_per_board = Information.Properties.number_of_analogs / Information.Properties.number_of_DCMs;
            int[] colors = new int[] { 7, 9, 10, 11, 12, 13, 14, 15 };

            graphs.Clear();

            int c;
            for (int b = 0; b < Information.Properties.number_of_DCMs; b++) {
                // First channel number shown in this board's title; with 16 per board, board index
                // 1 starts at 17, giving "Analog Channels 17-32".
                c = b * channels_per_board + 1;
                g = new Graph() {
                    name = String.Format("Analog Channels {0}-{1}", c, c + (channels_per_board - 1)),
                    magnification = 1
                };
                g.traces = new List<Graph.Trace>();
                for (i = 0; i < channels_per_board; i++) {
                    // Because + binds tighter than |, the id is (b << 5) | (i + 1): the board
                    // index sits above bit 5 and the 1-based channel below it, so b = 1, i = 0
                    // gives 33. i & 0x07 cycles through the eight colors.
                    g.traces.Add(new Graph.Trace() {
                        channel_id = (b << 5) | i + 1,
                        color = colors[i & 0x07],
                        height = 1.0f,
                        scale = 1.0f
                    });
                }
                // Each analog graph also gets one trace per board, built from the board index
                // shifted left 5 and OR'd with 0x13, drawn in color 11.
                for (i = 0; i < Information.Properties.number_of_DCMs; i++) {
                    g.traces.Add(new Graph.Trace() {
                        channel_id = (i << 5) | 0x13,
                        color = 11,
                        height = 1.0f,
                        scale = 1.0f
                    });
                }
                graphs.Add(g);
            }

            g = new Graph {
                name = "Digital Groups",
                magnification = 1
            };
            g.traces = new List<Graph.Trace>();
            for (i = 0; i < Information.Properties.number_of_DCMs; i++) {
                for (int j = 0; j < 2; j++) {
                    // Two traces per board with ids (i << 5) | (0x11 + j) for j = 0 and 1; the
                    // color index advances by two per board.
                    g.traces.Add(new Graph.Trace() {
                        channel_id = (i << 5) | 0x11 + j,
                        color = colors[(2 * i) + j],
                        height = 1.0f,
                        scale = 1.0f
                    });
                }
            }
            for (i = 0; i < Information.Properties.number_of_DCMs; i++) {
                g.traces.Add(new Graph.Trace() {
                    channel_id = (i << 5) | 0x13,
                    color = 11,
                    height = 1.0f,
                    scale = 1.0f
                });
            }
            graphs.Add(g);

            for (int b = 0; b < Information.Properties.number_of_DCMs; b++) {
                // Titles count events in blocks of 32 per board; for example, board index 1 shows
                // "Digital Events 33-64".
                c = 32 * b + 1;
                g = new Graph() {
                    name = String.Format("Digital Events {0}-{1}", c, c + 31),
                    magnification = 1
                };
                g.traces = new List<Graph.Trace>();
                for (i = 0; i < 32; i++) {
                    // Ids count up from 0x8000, 32 per board, with no shift; i % 7 uses only the
                    // first seven colors.
                    g.traces.Add(new Graph.Trace() {
                        channel_id = 0x8000 + 32 * b + i,
                        color = colors[i % 7],
                        height = 1.0f,
                        scale = 1.0f
                    });
                }
                for (i = 0; i < Information.Properties.number_of_DCMs; i++) {
                    g.traces.Add(new Graph.Trace() {
                        channel_id = (i << 5) | 0x13,
                        color = 11,
                        height = 1.0f,
                        scale = 1.0f
                    });
                }
                graphs.Add(g);
            }

            g = new Graph {
                name = "Counters",
                magnification = 1
            };
            g.traces = new List<Graph.Trace>();
            for (i = 0; i < Information.Properties.number_of_DCMs; i++) {
                g.traces.Add(new Graph.Trace() {
                    channel_id = (i << 5) | 0x13,
                    color = colors[i],
                    height = 1.0f,
                    scale = 1.0f
                });
            }
            graphs.Add(g);

            int name = 1;
            // Pads with spare graphs until eleven exist, each with a single trace on channel id
            // 0x0001; if eleven or more were already built, none are added.
            while (graphs.Count < 11) {
                g = new Graph() {
                    name = String.Format("Spare Graph {0}", name++),
                    magnification = 1
                };
                g.traces = new List<Graph.Trace>();
                g.traces.Add(new Graph.Trace() {
                    channel_id = 0x0001,
                    color = 14,
                    height = 1.0f,
                    scale = 1.0f
                });
                graphs.Add(g);
            }
        }

        public void Load(List<DFRconfig_Graph> graph_list) {
            graphs.Clear();

            // Copies field by field into new Graph and Trace objects, keeping the file's order.
            foreach (DFRconfig_Graph dg in graph_list) {
                Graph g = new Graph {
                    name = dg.name,
                    magnification = dg.magnification
                };
                g.traces = new List<Graph.Trace>();

                foreach (DFRconfig_Graph.DFRconfig_Trace dt in dg.traces) {
                    Graph.Trace t = new Graph.Trace() {
                        channel_id = dt.channel_id,
                        color = dt.color,
                        height = dt.height,
                        scale = dt.scale
                    };

                    g.traces.Add(t);
                }

                graphs.Add(g);
            }
        }

        public void Export(SCF_File scf) {
            int i;

            for (int g = 0; g < graphs.Count; g++) {
                Graph graph = graphs[g];
                // Titles are padded with NUL characters to 80; a longer name is cut to its first
                // 80 characters by the copy length.
                Array.Copy(graph.name.PadRight(80, '\0').ToCharArray(), scf.scf_binary.graph_name[g].title, 80);
                scf.scf_binary.graph[g].magnification = (ushort)graph.magnification;
                scf.scf_binary.graph[g].trace_count = (ushort)graph.trace_count;
                // Fills the first trace_count slots from the graph's traces list.
                for (i = 0; i < graph.trace_count; i++) {
                    Graph.Trace trace = graph.traces[i];
                    scf.scf_binary.graph[g].trace[i].channel_id = (ushort)trace.channel_id;
                    scf.scf_binary.graph[g].trace[i].color = (byte)trace.color;
                    scf.scf_binary.graph[g].trace[i].height = trace.height;
                    scf.scf_binary.graph[g].trace[i].scale = trace.scale;
                }
                // The remaining slots up to 80 get channel id 0xFFFF and zeroed color, height and
                // scale, so earlier contents of the binary are overwritten.
                for (; i < 80; i++) {
                    scf.scf_binary.graph[g].trace[i].channel_id = 0xFFFF;
                    scf.scf_binary.graph[g].trace[i].color = 0x00;
                    scf.scf_binary.graph[g].trace[i].height = 0.0f;
                    scf.scf_binary.graph[g].trace[i].scale = 0.0f;
                }
            }
        }
    }
}
