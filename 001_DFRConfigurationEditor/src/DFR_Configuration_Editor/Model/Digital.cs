namespace DFR_Configuration_Editor.Model
{
    using System.Collections.Generic;
    using System.Linq;

    /// <summary>
    /// Normal states and event (trigger) types of digital inputs, with the display names the
    /// configuration file stores.
    /// </summary>
    public static class Digital
    {
        /// <summary>
        /// The value is the SCF's normal_state code: bit 0 the normal level, bit 1 On/Off rather
        /// than Open/Closed naming, bit 2 inverted naming. The name is the state's word and level.
        /// </summary>
        public enum NormalState
        {
            Open_0 = 0,
            Closed_1 = 1,
            Off_0 = 2,
            On_1 = 3,
            Closed_0 = 4,
            Open_1 = 5,
            On_0 = 6,
            Off_1 = 7
        };

        /// <summary>
        /// Each type has two spellings that name one value.
        /// </summary>
        public enum EventType
        {
            None = 0,
            AnyChange = 1,
            Any_Change = AnyChange,
            ToAbnormal = 2,
            To_Abnormal = ToAbnormal,
            WhileAbnormal = 3,
            While_Abnormal = WhileAbnormal
        };

        /// <summary>
        /// The texts SCF_DigitalInputDefinition.normal_state_string gives for each code.
        /// </summary>
        public static Dictionary<NormalState, string> NormalStates { get; } = new Dictionary<NormalState, string>
        {
            { NormalState.Open_0, "0 : Open" },
            { NormalState.Closed_1, "1 : Closed" },
            { NormalState.Off_0, "0 : Off" },
            { NormalState.On_1, "1 : On" },
            { NormalState.Closed_0, "0 : Closed" },
            { NormalState.Open_1, "1 : Open" },
            { NormalState.On_0, "0 : On" },
            { NormalState.Off_1, "1 : Off" }
        };

        public static Dictionary<EventType, string> EventTypes { get; } = new Dictionary<EventType, string>
        {
            { EventType.None, "Not Used" },
            { EventType.AnyChange, "Any Change" },
            { EventType.ToAbnormal, "To Abnormal" },
            { EventType.WhileAbnormal, "While Abnormal" }
        };

        /// <summary>
        /// Reverse lookup by display name; unmatched text yields Open_0.
        /// </summary>
        public static NormalState GetNormalState(string x)
        {
            return NormalStates.FirstOrDefault(y => y.Value == x).Key;
        }

        /// <summary>
        /// Reverse lookup by display name; unmatched text yields None.
        /// </summary>
        public static EventType GetEventType(string x)
        {
            return EventTypes.FirstOrDefault(y => y.Value == x).Key;
        }
    }
}
