/*
 * Extends the base configuration file with helpers for editing calculation channels and digital
 * events. The five-argument constructor starts a new file by setting the type byte, counts and
 * rates. The other two constructors load a file from a path or from an in-memory stream through
 * the base class. Clear empties the first 128 channel slots and the digital list, and
 * AddKeyParameter, AddCalculation and AddDiscreteDigitals then refill them. The list properties
 * rescan signals on every read and return new lists, but the entries are the same definition
 * objects, so changing an entry's fields changes the file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;

namespace System_Configuration_File {
    internal class CCF_File : SCF_File {
        // Convenience list filters:
        public List<SCF_ChannelDefinition> power_list { get { return GetPowerList(); } }
        public List<SCF_ChannelDefinition> frequency_list { get { return GetFrequencyList(); } }
        public List<SCF_ChannelDefinition> phasor_list { get { return GetPhasorList(); } }
        public List<SCF_ChannelDefinition> magnitude_list { get { return GetMagnitudeList(); } }
        public List<SCF_ChannelDefinition> dc_list { get { return GetDCList(); } }
        public List<SCF_ChannelDefinition> event_list { get { return GetEventList(); } }
        // Default constructor:
        public CCF_File() : base() { }
        // New CCF file constructor:
        public CCF_File(int nAnalogs, int nCalcs, int nDigitalEvents, ushort input_rate, int output_rate) : base(nAnalogs) {
            configuration_info.scf_type = 5;
            // The int arguments are narrowed by casts to ushort; in the default unchecked context
            // 65537 becomes 1.
            configuration_info.digitals_count = (ushort)nDigitalEvents;
            // channel_count takes the calculation count, nCalcs; nAnalogs goes only to the base
            // constructor.
            collection_info.channel_count = (ushort)nCalcs;
            collection_info.input_rate = input_rate;
            collection_info.output_rate = (ushort)output_rate;
        }
        // File loading constructor:
        public CCF_File(string filename) : base(filename) { } // CCF input.
        public CCF_File(MemoryStream filestream) : base(filestream) { } // In-memory CCF.
        // Clears all the channel information in the CCF.
        public void Clear() {
            // The loop runs over a fixed 128 slots, so signals and collection_order must each hold
            // at least that many entries.
            for(int index = 0; index < 128; index++) {
                // 65535 is the same value that is_used treats as an empty channel id.
                collection_info.collection_order[index] = 65535;
                SCF_ChannelDefinition channel = signals[index];
                // These two indexes live on the wrapper object, not in the channel record, so they
                // are reset separately.
                channel.collection_order_index = -1;
                channel.dispatch_list_index = -1;
                // Setting false writes 65535 into channel_id, and setting true does nothing, so a
                // slot counts as used again only after a channel id is assigned.
                channel.is_used = false;
                channel.flags = 0;
                channel.power_flags = 0;
                channel.graph_label = "";
                channel.calc_and_ivpair = 0;
                channel.identifier = "";
                channel.secondary_calibration = 0;
                channel.secondary_windings = 0;
                channel.decimal_shift = 0;
                channel.primary_windings = 0;
                channel.primary_calibration = 0;
                channel.graph_units = "";
            }
            digital_inputs.Clear();
        }
        /// <summary>
        /// Stores the one-byte key as both the collection order entry and the channel id of the
        /// slot. Unlike AddCalculation, this leaves collection_order_index and the calibration
        /// fields as they were.
        /// </summary>
        public void AddKeyParameter(int index, byte key, byte flags, string graph_label, string identifier) {
            collection_info.collection_order[index] = key;
            SCF_ChannelDefinition channel = signals[index];
            channel.channel_id = key;
            channel.flags = flags;
            channel.graph_label = graph_label;
            channel.identifier = identifier;
            // A value of 0 for the time word makes the slot satisfy do_digital. A value of 1 gives
            // iv_pair 1 with the kind bits clear, so doDC() reports true.
            channel.calc_and_ivpair = graph_label.Equals("TIMEWORD") ? (byte)0 : (byte)1;
        }
        /// <summary>
        /// Copies each editable field from channel into the slot. The id comes from calc_id, and
        /// collection_order_index is set to index, so the source can be a detached copy.
        /// </summary>
        public void AddCalculation(int index, ushort calc_id, SCF_ChannelDefinition channel) {
            SCF_ChannelDefinition myChannel = signals[index];
            collection_info.collection_order[index] = calc_id;
            myChannel.collection_order_index = index;
            myChannel.channel_id = calc_id;
            myChannel.dispatch_list_index = channel.dispatch_list_index;
            myChannel.flags = channel.flags;
            myChannel.power_flags = channel.power_flags;
            myChannel.calc_and_ivpair = channel.calc_and_ivpair;
            myChannel.graph_label = channel.graph_label;
            myChannel.graph_units = channel.graph_units;
            myChannel.identifier = channel.identifier;
            myChannel.secondary_calibration = channel.secondary_calibration;
            myChannel.secondary_windings = channel.secondary_windings;
            myChannel.decimal_shift = channel.decimal_shift;
            // The primary_windings setter writes only the low 14 bits and keeps the slot's own top
            // two bits, so the source's is_Vdc_signal and is_Vdc_trigger bits are not copied.
            myChannel.primary_windings = channel.primary_windings;
            myChannel.primary_calibration = channel.primary_calibration;
        }
        /// <summary>
        /// Appends two clones of each input: first all the normal copies, then all the diagnostic
        /// copies. Three inputs therefore add six entries, with the diagnostic copies last, and the
        /// caller's objects are not changed.
        /// </summary>
        public void AddDiscreteDigitals(ushort event_id, List<SCF_DigitalInputDefinition> digitals) {
            // Normal channels:
            foreach(SCF_DigitalInputDefinition digital in digitals) {
                SCF_DigitalInputDefinition cloned_digital = new SCF_DigitalInputDefinition(digital);
                cloned_digital.channel_id = event_id;
                digital_inputs.Add(cloned_digital);
            }
            // Diagnostic channels:
            foreach(SCF_DigitalInputDefinition digital in digitals) {
                SCF_DigitalInputDefinition cloned_digital = new SCF_DigitalInputDefinition(digital);
                // An event_id of 5 gives 133.
                cloned_digital.channel_id = (ushort)(event_id | 128); // Add the bit used to flag diagnostic digital channels.
                digital_inputs.Add(cloned_digital);
            }
        }
        /// <summary>
        /// List.Find returns the first match, or null if none matches. A channel and its associated
        /// partner share the same low 7 bits, so whichever comes earlier in signals is returned. An
        /// unused slot (id 65535) has dmaOrder 127.
        /// </summary>
        public SCF_ChannelDefinition GetSignalByCollectionOrderIndex(int index) {
            return signals.Find(signal => signal.dmaOrder() == index);
        }
        public SCF_ChannelDefinition GetAssociated3PowerSignal(int iv_pair) {
            return signals.Find(signal => signal.signal_type == SCF_ChannelDefinition.PowerFlagBits.AmpsAC && // A type AC Current
                                          signal.phase_char == 'A' && // Phase A
                                          signal.iv_pair == iv_pair); // Matching IVPair number
        }
        /// <summary>
        /// Keeps used analog channels whose calculation kind is power, leaves out the second
        /// channel of each pair, and sorts by channel_number (slot index plus one). The frequency
        /// and phasor lists differ only in the kind test.
        /// </summary>
        private List<SCF_ChannelDefinition> GetPowerList() {
            List<SCF_ChannelDefinition> matching_channels = new List<SCF_ChannelDefinition>();
            foreach(SCF_ChannelDefinition channel in signals) {
                if(channel.is_used && channel.is_analog && channel.doPower() && !channel.isAssociatedChannel()) {
                    matching_channels.Add(channel);
                }
            }
            matching_channels.Sort((x,y) => x.channel_number.CompareTo(y.channel_number));
            return matching_channels;
        }
        private List<SCF_ChannelDefinition> GetFrequencyList() {
            List<SCF_ChannelDefinition> matching_channels = new List<SCF_ChannelDefinition>();
            foreach(SCF_ChannelDefinition channel in signals) {
                if(channel.is_used && channel.is_analog && channel.doFrequency() && !channel.isAssociatedChannel()) {
                    matching_channels.Add(channel);
                }
            }
            matching_channels.Sort((x, y) => x.channel_number.CompareTo(y.channel_number));
            return matching_channels;
        }
        private List<SCF_ChannelDefinition> GetPhasorList() {
            List<SCF_ChannelDefinition> matching_channels = new List<SCF_ChannelDefinition>();
            foreach(SCF_ChannelDefinition channel in signals) {
                if(channel.is_used && channel.is_analog && channel.doPhasor() && !channel.isAssociatedChannel()) {
                    matching_channels.Add(channel);
                }
            }
            matching_channels.Sort((x, y) => x.channel_number.CompareTo(y.channel_number));
            return matching_channels;
        }
        /// <summary>
        /// is_analog is not tested, because a magnitude channel's type bits (3) differ from
        /// Analog's (1). Associated channels are kept here.
        /// </summary>
        private List<SCF_ChannelDefinition> GetMagnitudeList() {
            List<SCF_ChannelDefinition> matching_channels = new List<SCF_ChannelDefinition>();
            foreach(SCF_ChannelDefinition channel in signals) {
                if(channel.is_used && channel.doMagnitude()) {
                    matching_channels.Add(channel);
                }
            }
            matching_channels.Sort((x, y) => x.channel_number.CompareTo(y.channel_number));
            return matching_channels;
        }
        /// <summary>
        /// Associated channels are kept here, unlike in the power, frequency and phasor lists.
        /// </summary>
        private List<SCF_ChannelDefinition> GetDCList() {
            List<SCF_ChannelDefinition> matching_channels = new List<SCF_ChannelDefinition>();
            foreach(SCF_ChannelDefinition channel in signals) {
                if(channel.is_used && channel.is_analog && channel.doDC()) {
                    matching_channels.Add(channel);
                }
            }
            matching_channels.Sort((x, y) => x.channel_number.CompareTo(y.channel_number));
            return matching_channels;
        }
        /// <summary>
        /// Unlike the other lists, this one is not sorted and stays in signals order.
        /// </summary>
        private List<SCF_ChannelDefinition> GetEventList() {
            List<SCF_ChannelDefinition> matching_channels = new List<SCF_ChannelDefinition>();
            foreach(SCF_ChannelDefinition channel in signals) {
                if(channel.is_used && channel.is_digital && !channel.isAssociatedChannel() && !channel.is_keyword) {
                    matching_channels.Add(channel);
                }
            }
            return matching_channels;
        }
    }
}
