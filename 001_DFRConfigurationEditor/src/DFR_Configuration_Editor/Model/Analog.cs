/*
 * Holds the analog channel signal types and trigger types, the display text for each, and which
 * trigger types may be chosen for each signal type. GetSignalType and GetTriggerType turn text
 * back into enum values by searching those text tables, so text is recognised only when it matches
 * a table entry exactly.
 */
using System.Collections.Generic;
using System.Linq;

namespace DFR_Configuration_Editor.Model
{
    public static class Analog
    {
        public enum SignalType
        {
            AC_Current = 0,
            AC_Voltage_pn = 4,
            AC_Voltage_pp = 12,
            DC = 8,
            // Other names of the AC current code.
            AC = AC_Current,
            CURRENT = AC_Current
        };

        /// <summary>
        /// FREQ_TEST and FREQ_OFF have no entry in TriggerTypes, so they have no display text and
        /// GetTriggerType never returns them.
        /// </summary>
        public enum TriggerType
        {
            OFF = 272,
            LINE = 496,
            SP_TOT = 347,
            AMPS_3 = 504,
            VOLTS_1 = 87,
            VOLTS_1X = 203,
            VOLTS_3 = 500,
            VOLTS_3X = 508,
            VOLTS_DC = 362,
            FREQ_TEST = 13,     //Frequency Trigger, that isn't selectable
            FREQ_OFF = 181      //Off, but is the value for frequency trigger signals.
        }

        /// <summary>
        /// Text that matches no entry, null included, gives the default pair, whose Key is 0, that
        /// is AC_Current, so unknown text reads as AC current.
        /// </summary>
        public static SignalType GetSignalType(string x)
        {
            return SignalTypes.FirstOrDefault(y => y.Value == x).Key;
        }

        /// <summary>
        /// Unmatched text gives (TriggerType)0, a value that no member of the enum has.
        /// </summary>
        public static TriggerType GetTriggerType(string x)
        {
            return TriggerTypes.FirstOrDefault(y => y.Value == x).Key;
        }

        public static Dictionary<SignalType, string> SignalTypes { get; } = new Dictionary<SignalType, string>()
        {
            { SignalType.AC_Current, "AC Current" },
            { SignalType.AC_Voltage_pn, "AC Voltage (phase-to-neutral)" },
            { SignalType.AC_Voltage_pp, "AC Voltage (phase-to-phase)" },
            { SignalType.DC, "DC Voltage" }
        };

        public static Dictionary<TriggerType, string> TriggerTypes { get; } = new Dictionary<TriggerType, string>()
        {
            { TriggerType.OFF, "Off" },
            { TriggerType.LINE, "Line (Three Phase)" },
            { TriggerType.AMPS_3, "Amps (Three Phase)" },
            { TriggerType.SP_TOT, "Single Phase, Timed Over-Trigger" },
            { TriggerType.VOLTS_1X, "Volts (Single Phase)" },
            { TriggerType.VOLTS_1, "Volts (Single Phase, with ROC)" },
            { TriggerType.VOLTS_3X, "Volts (Three Phase)" },
            { TriggerType.VOLTS_3, "Volts (Three Phase, with ROC)" },
            { TriggerType.VOLTS_DC, "Volts DC" }
        };

        /// <summary>
        /// AC and CURRENT equal AC_Current, so looking up either one finds the AC_Current list.
        /// </summary>
        public static Dictionary<SignalType, List<TriggerType>> SelectableTriggers = new Dictionary<SignalType, List<TriggerType>>()
        {
            { SignalType.AC_Current, new List<TriggerType>() { TriggerType.OFF, TriggerType.SP_TOT, TriggerType.AMPS_3  } },
            { SignalType.AC_Voltage_pn, new List<TriggerType>() { TriggerType.OFF, TriggerType.VOLTS_1X, TriggerType.VOLTS_1, TriggerType.SP_TOT, TriggerType.VOLTS_3X, TriggerType.VOLTS_3  } },
            { SignalType.AC_Voltage_pp, new List<TriggerType>() { TriggerType.OFF, TriggerType.VOLTS_1X, TriggerType.VOLTS_1, TriggerType.SP_TOT, TriggerType.VOLTS_3X, TriggerType.VOLTS_3 } },
            { SignalType.DC, new List<TriggerType>() { TriggerType.OFF, TriggerType.VOLTS_DC } }
        };
    }
}
