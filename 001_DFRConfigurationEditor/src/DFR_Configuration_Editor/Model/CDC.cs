namespace DFR_Configuration_Editor.Model
{
    using System.Collections.Generic;
    using System.Linq;

    /// <summary>
    /// Calculation ids and display names for analog channels.
    /// </summary>
    public static class CDC
    {
        /// <summary>
        /// Indicates the Calculation is specific to imaginary values.
        /// </summary>
        public static int Imaginary = 128;

        /// <summary>
        /// Calculation state definition from XML
        /// </summary>
        public enum Calc
        {
            // These values must not change! They refer to XML enumeration definitions.
            direct_current = 0xFA41,
            magnitude = 0xFA4A,
            phasor = 0xFA54,
            frequency = 0xFA73,
            power = 0xFACC,
            /// <summary>
            /// This id lies outside the 0xFA range used by the other members.
            /// </summary>
            power3EQ = 0x01FF,
            magnitude3 = 0xFA47,
            positive_sequence = 0xFA51,
            frequency3 = 0xFA66,
            power3 = 0xFAAC,
            /// <summary>
            /// undefined has no entry in Calculations or isThreePhase, so indexing those
            /// dictionaries with it throws KeyNotFoundException.
            /// </summary>
            undefined = 0xFAAD
        };

        /// <summary>
        /// Analog calculation definitions: name (to display) and id (enumeration value).
        /// </summary>
        public static Dictionary<Calc, string> Calculations = new Dictionary<Calc, string> 
        {
                {Calc.magnitude, "Single-phase Magnitude"},
                {Calc.magnitude3, "3-phase Magnitude"},
                {Calc.frequency, "Single-phase Frequency"},
                {Calc.frequency3, "3-phase Frequency"},
                {Calc.power, "Single-phase Power"},
                {Calc.power3EQ, "Single-phase Power, 3-phase Equivalent"},
                {Calc.power3, "3-phase Power"},
                {Calc.phasor, "Phasor"},
                {Calc.positive_sequence, "Positive Sequence"},
                {Calc.direct_current, "Direct Current"}
        };

        /// <summary>
        /// Identify all possible observed phase signals.
        /// </summary>
        public static Dictionary<Calc, bool> isThreePhase = new Dictionary<Calc, bool>
        {
            // false: single channel, true: observe three channels
            {Calc.magnitude, false},
            {Calc.magnitude3, true},
            {Calc.frequency, false},
            {Calc.frequency3, true},
            {Calc.power, false},
            {Calc.power3EQ, false},
            {Calc.power3, true},
            {Calc.phasor, false},
            {Calc.positive_sequence, true},
            {Calc.direct_current, false}
        };

        /// <summary>
        /// Convert a Calculations value to the appropriate enum Calculation.
        /// </summary>
        /// <param name="x">Calculations value to convert.</param>
        /// <returns>The equivalent enum Calculation, or the default enum value if not found.</returns>
        public static Calc GetCalc(string x)
        {
            // Reverse lookup by display name; an unknown name yields the default key of the pair.
            return Calculations.FirstOrDefault(y => y.Value == x).Key;
        }
    }
}
