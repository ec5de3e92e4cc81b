namespace DFR_Configuration_Editor.Model
{
    using System.Collections.Generic;
    using System.Linq;

    /// <summary>
    /// Calculation ids and display names for the PMU outputs of analog channels.
    /// </summary>
    public static class PMU
    {
        /// <summary>
        /// Flags the second (imaginary or rate-of-change) output of a calculation.
        /// </summary>
        public static int Imaginary = 128;

        /// <summary>
        /// A calculation id is the kind below plus the channel's collection order, so the kind sits
        /// in the high byte and the collection order in the low seven bits, clear of Imaginary.
        /// </summary>
        public enum Calc
        {
            undefined = 0x0000,
            phasor = 0x0100,
            frequency = 0x0200,
            direct = 0x0400
        };

        /// <summary>
        /// Analog calculation definitions: name (to display) and id (enumeration value). undefined
        /// has no entry.
        /// </summary>
        public static Dictionary<Calc, string> Calculations = new Dictionary<Calc, string>
        {
                {Calc.phasor, "Phasor"},
                {Calc.frequency, "Frequency"},
                {Calc.direct, "Direct Current"}
        };

        /// <summary>
        /// Reverse lookup by display name; an unknown name yields undefined.
        /// </summary>
        public static Calc GetCalc(string x)
        {
            return Calculations.FirstOrDefault(y => y.Value == x).Key;
        }
    }
}
