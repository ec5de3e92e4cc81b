using System;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// The recorder's serial ports and modem. The enum-valued properties are the values; the
    /// snake_case ones are the same values as the configuration file stores them.
    /// </summary>
    class Communications : UndoableBaseModel
    {
        /// <summary>
        /// Speeds of the recorder's COM1 and COM2; the value is the baud rate.
        /// </summary>
        public enum ComPortSpeed
        {
            bps9600 = 9600,
            bps19200 = 19200,
            bps38400 = 38400,
            bps57600 = 57600,
            bps115200 = 115200
        };

        /// <summary>
        /// An unknown baud rate gives the default, 115200.
        /// </summary>
        public static ComPortSpeed GetComPortSpeed(int baud_rate)
        {
            return Enum.IsDefined(typeof(ComPortSpeed), baud_rate) ? (ComPortSpeed)baud_rate : ComPortSpeed.bps115200;
        }

        public static ComPortSpeed[] ComPortSpeeds { get; } = (ComPortSpeed[])Enum.GetValues(typeof(ComPortSpeed));

        ComPortSpeed fCom1PortSpeed;
        ComPortSpeed fCom2PortSpeed;
        Modem.ModemType fModem;
        Modem.CommPort fModemPort;
        Modem.CommPortSpeed fModemPortSpeed;
        string fModemInitString;
        string fModemDialString;
        Modem.DialOutOption fDialOutOption;

        /// <summary>
        /// The base Set, and a change also announced under alias.
        /// </summary>
        void Set<T>(ref T field, T value, string alias, [CallerMemberName] string propertyName = null)
        {
            if (base.Set(ref field, value, propertyName) && alias != null) OnPropertyChanged(alias);
        }

        public ComPortSpeed com1PortSpeed { get => fCom1PortSpeed; set => Set(ref fCom1PortSpeed, value, nameof(com1_port_speed)); }
        public int com1_port_speed => (int)fCom1PortSpeed;

        public ComPortSpeed com2PortSpeed { get => fCom2PortSpeed; set => Set(ref fCom2PortSpeed, value, nameof(com2_port_speed)); }
        public int com2_port_speed => (int)fCom2PortSpeed;

        public Modem.ModemType modem { get => fModem; set => Set(ref fModem, value, nameof(modem_type)); }
        public string modem_type => Modem.ModemTypes[fModem];

        public Modem.CommPort modemPort { get => fModemPort; set => Set(ref fModemPort, value, nameof(modem_port)); }
        public string modem_port => Modem.CommPorts[fModemPort];

        public Modem.CommPortSpeed modemPortSpeed { get => fModemPortSpeed; set => Set(ref fModemPortSpeed, value, nameof(modem_port_speed)); }
        public int modem_port_speed => Modem.CommPortSpeeds[fModemPortSpeed];

        public string modem_init_string { get => fModemInitString; set => Set(ref fModemInitString, value, null); }
        public string modem_dial_string { get => fModemDialString; set => Set(ref fModemDialString, value, null); }

        public Modem.DialOutOption dialOutOption { get => fDialOutOption; set => Set(ref fDialOutOption, value, nameof(dial_out_until)); }
        public string dial_out_until => Modem.DialOutOptions[fDialOutOption];
    }
}
