/*
 * Names the 16-bit action codes found in CDC dispatch lists, and gives each member of the two
 * dispatch enums the value of a PSEG entry. CDC_Program uses action_table to reject input dispatch
 * lists that hold codes it does not list, and GetDescription turns a code into display text.
 */
using static Trigger_Configuration_File.CDC_Program;
using System.Collections.Generic;
using System;

namespace Trigger_Configuration_File
{
    public static class CDC_Actions
    {
        /// <summary>
        /// Keys are the action words read from xseg pairs. CDC_Program marks a program invalid when
        /// an input-list action is not a key here, but it checks output-list actions in its own
        /// switch instead.
        /// </summary>
        public static Dictionary<ushort, string> action_table = new Dictionary<ushort, string>
        {
            { 64000, "Send Time 2" },
            { 64004, "Send Time" },
            { 64007, "Copy Over" },
            { 64008, "Start" },
            { 64033, "Dispatch" },
            { 64036, "Idle" },
            { 64040, "Do Positive" },
            { 64044, "Send Digital" },
            { 64053, "Send status" },
            { 64061, "Send Single" },
            { 64065, "Send Rounded" },
            { 64071, "Pos Send Squared" },
            { 64074, "Send Squared Rounded" },
            { 64081, "Positive Send" },
            { 64084, "Send Two Words" },
            { 64090, "dummy out" },
            { 64092, "Frequency Squared 3" },
            { 64094, "Frequency Squared" },
            { 64102, "Frequency 3"  },
            { 64106, "Frequency Send 3" },
            { 64108, "Frequency Send" },
            { 64115, "Frequency" },
            { 64172, "Powers 33" },
            { 64175, "Powers 3" },
            { 64179, "Power Squared 33" },
            { 64182, "Power Squared 3" },
            { 64184, "Power Squared" },
            { 64192, "Power Send 33" },
            { 64195, "Power Send 3" },
            { 64197, "Power Send" },
            { 64204, "Powers" },
            { 64365, "Intake" },
            { 64369, "Dispatch 2" },
            { 64372, "Dispatch 1" },
            { 64379, "Jump back" },
            { 64382, "Short End" },
            { 64385, "End of List" },
            { 64388, "Direct End" },
            { 64390, "many dummies" },
            { 64397, "skip dummy" },
            { 64401, " " },
            { 64404, "Direct" },
            { 64427, "Phasors" },
            { 64453, "TC Digits" },
            { 64471, "Do Digitals"}
        };

        /// <summary>
        /// Returns the name for a known code and the text "undefined" for any other, so an unknown
        /// code does not throw here.
        /// </summary>
        public static string GetDescription( ushort action )
        {
            string str = "";
            // On a miss, TryGetValue leaves str null, which is why the miss returns its own text
            // rather than str.
            if( !action_table.TryGetValue( action, out str ) )
            {
                return "undefined";
            }
            return str;
        }
    }

    /// <summary>
    /// Input dispatch actions, one per collected channel, by their PSEG entries. CDC_Program
    /// reads the list up to FREQ_no_data_out and takes FREQ_no_digital_code_out as the IRIG-B
    /// word.
    /// </summary>
    internal enum cdc_completion_t : ushort
    {
        /// <summary>
        /// Each member takes its number from a PSEG constant, so two members share a value if their
        /// PSEG entries do.
        /// </summary>
        FREQ_todo_5s = PSEG.dummy_in,
        FREQ_no_data_out = PSEG.endthis,
        FREQ_sSum = PSEG.direct,
        FREQ_sPositive_60 = PSEG.phasors,
        FREQ_no_error_code_out = PSEG.do_digitals,
        FREQ_no_digital_code_out = PSEG.tcdigits
    }

    /// <summary>
    /// Output dispatch actions by their PSEG entries. CDC_Program reads the list up to
    /// return_to_main; sSplitTimeStamp carries a tick count, not an address.
    /// </summary>
    internal enum cdc_subroutine_t : ushort
    {
        sSplitTimeStamp = PSEG.dispatchn,
        sSum = PSEG.send_rounded,
        sPositive_Magnitude = PSEG.send_squared_rounded,
        sPositive_Phasor = PSEG.send_2words,
        sPositive_Frequency = PSEG.frequency,
        DIGITAL_FILTER = PSEG.send_dgtl,
        return_to_main = PSEG.send_time
    }
}
