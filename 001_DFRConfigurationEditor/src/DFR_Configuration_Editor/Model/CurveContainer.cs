using System;

namespace DFR_Configuration_Editor
{
    /// <summary>
    /// Helpers for scaling secondary values to primary ones when the configuration is printed.
    /// </summary>
    static class CurveContainer
    {
        /// <summary>
        /// A CT/PT turns ratio made from its "primary:secondary" text, as AnalogSignal.ctpt_ratio
        /// gives it.
        /// </summary>
        public class CTPT_TurnsRatio
        {
            public int primary { get; }
            public int secondary { get; }

            public CTPT_TurnsRatio(string ratio)
            {
                string[] segs = ratio.Split(':');
                primary = int.Parse(segs[0]);
                secondary = int.Parse(segs[1]);
            }

            /// <summary>
            /// The primary value of a secondary one, as printed text; e.g. 1.5 at 600:5 gives
            /// "180.00".
            /// </summary>
            public string GetPrimary(double secondary_value)
            {
                return (secondary_value * primary / secondary).ToString("0.00");
            }
        }
    }
}
