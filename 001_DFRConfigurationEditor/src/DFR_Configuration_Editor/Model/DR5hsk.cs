using Trigger_Configuration_File;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// DR5 housekeeping codes: the PSEG entry points a CDC program's data-out dispatch list calls,
    /// and the fault program's frequency trigger action.
    /// </summary>
    public static class DR5hsk
    {
        /// <summary>
        /// Data-out actions. The first eleven are the routines the editor's own CDC export writes
        /// (cdc_subroutine_t, cdc_action_t.PMU_PROCESS_*), so an exported program reads back; the
        /// rest, which the editor never writes, take the PSEG entries left over.
        /// </summary>
        public enum CDC_Action : ushort
        {
            Timestamp_GMT_H = PSEG.dispatchn,
            Average = PSEG.send_rounded,
            True_RMS = PSEG.send_squared_rounded,
            Phasor = PSEG.send_2words,
            Frequency = PSEG.frequency,
            Digital_Event = PSEG.send_dgtl,
            Power = PSEG.powers,
            RMS = PSEG.pos_send_sqr,
            Positive_Sequence = PSEG.pos_send,
            Period = PSEG.frequency3,
            Power3 = PSEG.powers33,
            Timestamp_GMT_L = PSEG.send_time2,
            Timestamp_DLC_H = PSEG.send_sngl,
            Timestamp_DLC_L = PSEG.send_status,
            Negative_Sequence = PSEG.freq_send3,
            Zero_Sequence = PSEG.freq_send,
            Forced_Offset = PSEG.direct,
            Subtract = PSEG.power_send,
            Load_Compensate = PSEG.power_send3,
            Line_Temperature = PSEG.power_send33,
            Uart3_Execute = PSEG.copyover,
            Write_Binary_Packet_LE = PSEG.freq_sqr,
            Write_Binary_File_LE = PSEG.freq_sqr3
        };

        /// <summary>
        /// Fault program actions, the same codes as Analog.TriggerType.
        /// </summary>
        public enum FaultAction : byte
        {
            /// <summary>
            /// The board's frequency trigger (FREQ_TEST).
            /// </summary>
            Post_Freq = (byte)Analog.TriggerType.FREQ_TEST
        };
    }
}
