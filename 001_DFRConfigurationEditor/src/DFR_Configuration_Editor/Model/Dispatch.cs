namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// Dispatch list actions of a fault program's digital entries.
    /// </summary>
    public static class Dispatch
    {
        public enum Groups
        {
            /// <summary>
            /// A digital group of 16 inputs, with any-change, to-abnormal and while-abnormal
            /// triggers and a timer.
            /// </summary>
            Digitals_Group = 297
        };

        public enum Signals
        {
            /// <summary>
            /// Breaker monitor: a status-change record of normal states only.
            /// </summary>
            DMED_Stat_Change = 68,
            /// <summary>
            /// Sequence of events: any-change and to-abnormal triggers, no while-abnormal.
            /// </summary>
            SOE = 329
        };
    }
}
