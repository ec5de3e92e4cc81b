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
        /// gives it. Text without a colon counts as primary:1; a part that does not parse counts
        /// as 1.
        /// </summary>
        public class CTPT_TurnsRatio
        {
            public int primary { get; }
            public int secondary { get; }

            public CTPT_TurnsRatio(string ratio)
            {
                string[] segs = (ratio ?? "").Split(':');
                int p, s;
                primary = int.TryParse(segs[0], out p) && p > 0 ? p : 1;
                secondary = segs.Length > 1 && int.TryParse(segs[1], out s) && s > 0 ? s : 1;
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
