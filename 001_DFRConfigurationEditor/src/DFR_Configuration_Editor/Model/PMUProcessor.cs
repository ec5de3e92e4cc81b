/*
 * Keeps the PMU processor board's settings in one shared instance, reached only through Properties
 * because the constructor is private. Each setter goes through Set from UndoableBaseModel.
 * comPortSpeed also raises a change for baud_rate, which is computed from it. GetComPortSpeed
 * turns a stored baud rate back into the enum and falls back to the fastest speed.
 */
using System;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// Singleton model of the PMU processor board's settings.
    /// </summary>
    class PMUProcessor : UndoableBaseModel
    {
        /// <summary>
        /// Serial speeds of the board; the value is the baud rate.
        /// </summary>
        public enum ComPortSpeed
        {
            bps57600 = 57600,
            bps115200 = 115200,
            bps230400 = 230400
        };

        /// <summary>
        /// An unknown baud rate gives the default, 230400.
        /// </summary>
        public static ComPortSpeed GetComPortSpeed(int baud_rate)
        {
            // Enum.IsDefined compares the int with the enum's values: 115200 gives bps115200,
            // while 9600 has no member and gives bps230400.
            return Enum.IsDefined(typeof(ComPortSpeed), baud_rate) ? (ComPortSpeed)baud_rate : ComPortSpeed.bps230400;
        }

        /// <summary>
        /// Enum.GetValues returns the three speeds in ascending value order, 57600 first, for a
        /// selector to list.
        /// </summary>
        public static ComPortSpeed[] ComPortSpeeds { get; } = (ComPortSpeed[])Enum.GetValues(typeof(ComPortSpeed));

        int fBoardNumber;
        ComPortSpeed fComPortSpeed;
        UInt16 fPhasorRate;
        int fFastPhasorRate;
        int fSlowPhasorRate;
        double fDirectCurrentTc;
        double fPowerTc;
        UInt16 fPowerScale;
        double fFrequencyTc;
        UInt16 fFrequencyScale;
        UInt16 fFrequencyShift;
        double fFrequencyHoldOff;
        short fAdcOffset;

        public int board_number { get => fBoardNumber; set => Set(ref fBoardNumber, value); }

        public ComPortSpeed comPortSpeed
        {
            get => fComPortSpeed;
            // baud_rate has no field or setter of its own, so without this raise views bound to it
            // would keep showing the old rate.
            set { Set(ref fComPortSpeed, value); OnPropertyChanged(nameof(baud_rate)); }
        }

        /// <summary>
        /// The enum values are the baud rates themselves, so the cast gives the rate directly, e.g.
        /// bps57600 gives 57600.
        /// </summary>
        public int baud_rate => (int)fComPortSpeed;

        public UInt16 phasor_rate { get => fPhasorRate; set => Set(ref fPhasorRate, value); }
        public int fast_phasor_rate { get => fFastPhasorRate; set => Set(ref fFastPhasorRate, value); }
        public int slow_phasor_rate { get => fSlowPhasorRate; set => Set(ref fSlowPhasorRate, value); }
        public double direct_current_tc { get => fDirectCurrentTc; set => Set(ref fDirectCurrentTc, value); }
        public double power_tc { get => fPowerTc; set => Set(ref fPowerTc, value); }
        public UInt16 power_scale { get => fPowerScale; set => Set(ref fPowerScale, value); }
        public double frequency_tc { get => fFrequencyTc; set => Set(ref fFrequencyTc, value); }
        public UInt16 frequency_scale { get => fFrequencyScale; set => Set(ref fFrequencyScale, value); }
        public UInt16 frequency_shift { get => fFrequencyShift; set => Set(ref fFrequencyShift, value); }
        public double frequency_hold_off { get => fFrequencyHoldOff; set => Set(ref fFrequencyHoldOff, value); }
        public short adc_offset { get => fAdcOffset; set => Set(ref fAdcOffset, value); }

        static PMUProcessor instance = null;
        static object sync_lock = new object();

        PMUProcessor() { }

        public static PMUProcessor Properties
        {
            get
            {
                // The lock makes concurrent first reads create a single instance; every later read
                // returns that same object.
                lock (sync_lock)
                {
                    if (instance == null)
                        instance = new PMUProcessor();
                }
                return instance;
            }
        }
    }
}
