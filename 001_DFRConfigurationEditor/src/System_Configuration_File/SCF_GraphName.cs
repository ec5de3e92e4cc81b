/*
 * Holds one graph title record and converts its 80-character, NUL-padded title to and from a
 * string.
 */
using System;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Controls;

namespace System_Configuration_File {
    internal class SCF_GraphName {
        private graph_name_t graph_name;
        public string name {
            // Cuts the text at the first NUL and removes one leading word character plus hyphen,
            // so "A-Volts" reads as "Volts".
            get { return Regex.Replace(new string(graph_name.title).Split('\0')[0], @"^\w-", ""); }
            set {
                graph_name.title = System.Text.Encoding.ASCII.GetChars(System.Text.Encoding.ASCII.GetBytes(value.PadRight(80, '\0')));
            }
        }
        public SCF_GraphName(graph_name_t scf_graph_name) {
            graph_name = scf_graph_name;
        }
    }
}
