using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// The user's preferences: the limits the checks compare against and the defaults new
    /// triggers take. Preferences is the one the editor uses; the preferences file is this class
    /// as YAML, with file_check, its last key, holding the file's check.
    /// </summary>
    class Customer : INotifyPropertyChanged
    {
        public static Customer Preferences { get; } = new Customer();

        public event PropertyChangedEventHandler PropertyChanged;

        void Set<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            field = value;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        int fMinSampleClock;
        double fMinRecordLength;
        double fAnalogOpLimit;
        double fDeadBandMax;
        double fDeadBandMin;
        double fDigitalOpLimit;
        string fFileCheck;

        /// <summary>
        /// Lowest sample clock [Hz] that Memory accepts without an error.
        /// </summary>
        public int min_sample_clock { get => fMinSampleClock; set => Set(ref fMinSampleClock, value); }

        /// <summary>
        /// Shortest total record [s] that Memory accepts without an error.
        /// </summary>
        public double min_record_length { get => fMinRecordLength; set => Set(ref fMinRecordLength, value); }

        /// <summary>
        /// Operation limit [ms] a new or re-enabled analog trigger takes.
        /// </summary>
        public double analog_op_limit { get => fAnalogOpLimit; set => Set(ref fAnalogOpLimit, value); }

        /// <summary>
        /// Range [V] of the frequency trigger's dead band upper limit.
        /// </summary>
        public double dead_band_max { get => fDeadBandMax; set => Set(ref fDeadBandMax, value); }
        public double dead_band_min { get => fDeadBandMin; set => Set(ref fDeadBandMin, value); }

        /// <summary>
        /// Operation limit [ms] a new digital group takes.
        /// </summary>
        public double digital_op_limit { get => fDigitalOpLimit; set => Set(ref fDigitalOpLimit, value); }

        /// <summary>
        /// Must stay the last property: the file's check is written after this key.
        /// </summary>
        public string file_check { get => fFileCheck; set => Set(ref fFileCheck, value); }
    }
}
