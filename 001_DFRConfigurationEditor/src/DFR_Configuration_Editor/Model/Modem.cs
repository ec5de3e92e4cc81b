using System.Collections.Generic;
using System.Linq;

namespace DFR_Configuration_Editor
{
    /// <summary>
    /// The recorder's modem settings: type, the port it hangs on, that port's speed and when it
    /// stops dialling out. The enum values are the TCF's bits: type, port and speed are OR-ed into
    /// the recorder's modem byte, and the dial-out option sits in bits 4-5 of call_and_time.
    /// Each table gives the text the configuration file stores (the speed table the baud rate).
    /// The class sits in the root namespace, where the view models that name it find it.
    /// </summary>
    public static class Modem
    {
        public enum ModemType
        {
            No_Initialization = 0xC0,
            Telebit_Trailblazer = 0x00,
            Telebit_Worldblazer = 0x40,
            Hayes_Ultra = 0x80,
            US_Robotics = 0x20
        };

        public enum CommPort
        {
            COM0 = 0x00,
            COM1 = 0x08,
            COM2 = 0x10,
            COM3 = 0x18
        };

        public enum CommPortSpeed
        {
            bps9600 = 0x01,
            bps19200 = 0x00,
            bps38400 = 0x05,
            bps57600 = 0x04
        };

        public enum DialOutOption
        {
            Anybody = 0x00,
            Either_Master = 0x10,
            Master_One = 0x20,
            Disabled = 0x30
        };

        public static Dictionary<ModemType, string> ModemTypes { get; } = new Dictionary<ModemType, string>
        {
            { ModemType.No_Initialization, "No default initialization" },
            { ModemType.Telebit_Trailblazer, "Telebit Trailblazer" },
            { ModemType.Telebit_Worldblazer, "Telebit Worldblazer" },
            { ModemType.Hayes_Ultra, "Hayes Ultra" },
            { ModemType.US_Robotics, "US Robotics Compatible" }
        };

        public static Dictionary<CommPort, string> CommPorts { get; } = new Dictionary<CommPort, string>
        {
            { CommPort.COM0, "Host Port (COM 0)" },
            { CommPort.COM1, "Recorder COM1 (AUX COM)" },
            { CommPort.COM2, "Recorder COM2" },
            { CommPort.COM3, "Recorder COM3 (Internal)" }
        };

        public static Dictionary<CommPortSpeed, int> CommPortSpeeds { get; } = new Dictionary<CommPortSpeed, int>
        {
            { CommPortSpeed.bps9600, 9600 },
            { CommPortSpeed.bps19200, 19200 },
            { CommPortSpeed.bps38400, 38400 },
            { CommPortSpeed.bps57600, 57600 }
        };

        public static Dictionary<DialOutOption, string> DialOutOptions { get; } = new Dictionary<DialOutOption, string>
        {
            { DialOutOption.Anybody, "Anybody is reached" },
            { DialOutOption.Either_Master, "A Master is reached" },
            { DialOutOption.Master_One, "Master1 is reached" },
            { DialOutOption.Disabled, "Disabled" }
        };

        /// <summary>
        /// Lookups by stored text or baud rate. Unmatched values yield the enum's 0 member
        /// (Telebit Trailblazer, COM0, 19200, Anybody).
        /// </summary>
        public static ModemType GetModemType(string x)
        {
            return ModemTypes.FirstOrDefault(y => y.Value == x).Key;
        }

        public static CommPort GetCommPort(string x)
        {
            return CommPorts.FirstOrDefault(y => y.Value == x).Key;
        }

        public static CommPortSpeed GetCommPortSpeed(int x)
        {
            return CommPortSpeeds.FirstOrDefault(y => y.Value == x).Key;
        }

        public static DialOutOption GetDialOutOption(string x)
        {
            return DialOutOptions.FirstOrDefault(y => y.Value == x).Key;
        }
    }
}
