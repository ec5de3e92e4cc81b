using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// One fault (DCM) board's processor settings and its frequency trigger. The trigger watches
    /// the analog channel channel_number (0: no frequency trigger); signal is that channel, set
    /// by the view model.
    /// </summary>
    class FaultProcessor : UndoableBaseModel
    {
        int fBoardNumber;
        int fAdcOffset;
        double fBaseFrequency;
        double fBandpassFilter;
        double fCosLimit;
        int fVUp;
        int fVDown;
        double fFrequencySmoothing;
        int fFrequencyLeftShift;
        int fChannelNumber;
        double fOpLimit;
        double fRecloseHoldoff;
        double fDeadBandUpperLimit;
        double fFrequencyDeviation;
        double fTriggerDelay;

        public int board_number { get => fBoardNumber; set => Set(ref fBoardNumber, value); }
        public int adc_offset { get => fAdcOffset; set => Set(ref fAdcOffset, value); }
        public double base_frequency { get => fBaseFrequency; set => Set(ref fBaseFrequency, value); }
        public double bandpass_filter { get => fBandpassFilter; set => Set(ref fBandpassFilter, value); }
        public double cos_limit { get => fCosLimit; set => Set(ref fCosLimit, value); }
        public int v_up { get => fVUp; set => Set(ref fVUp, value); }
        public int v_down { get => fVDown; set => Set(ref fVDown, value); }
        public double frequency_smoothing { get => fFrequencySmoothing; set => Set(ref fFrequencySmoothing, value); }
        public int frequency_left_shift { get => fFrequencyLeftShift; set => Set(ref fFrequencyLeftShift, value); }

        /// <summary>
        /// The view model sets signal while this change is announced, so the check that follows
        /// sees the new channel.
        /// </summary>
        public int channel_number
        {
            get => fChannelNumber;
            set
            {
                if (!Set(ref fChannelNumber, value)) return;
                OnPropertyChanged(nameof(trigger_enabled));
                ValidateFreqTrigger();
            }
        }

        public AnalogSignal signal { get; set; }

        /// <summary>
        /// The frequency trigger is on when it watches a channel.
        /// </summary>
        public bool trigger_enabled => channel_number > 0;

        /// <summary>
        /// Operation limiter. [ms]
        /// </summary>
        public double op_limit
        {
            get => fOpLimit;
            set { if (Set(ref fOpLimit, value)) Validate(); }
        }

        /// <summary>
        /// Reclose holdoff. [ms]
        /// </summary>
        public double reclose_holdoff
        {
            get => fRecloseHoldoff;
            set { if (Set(ref fRecloseHoldoff, value)) Validate(); }
        }

        /// <summary>
        /// Dead band upper limit of the watched voltage. [V secondary]
        /// </summary>
        public double dead_band_upper_limit
        {
            get => fDeadBandUpperLimit;
            set { if (Set(ref fDeadBandUpperLimit, value)) Validate(); }
        }

        /// <summary>
        /// Deviation from the base frequency that triggers. [Hz]
        /// </summary>
        public double frequency_deviation
        {
            get => fFrequencyDeviation;
            set { if (Set(ref fFrequencyDeviation, value)) Validate(); }
        }

        /// <summary>
        /// How long the deviation must last. [ms]
        /// </summary>
        public double trigger_delay
        {
            get => fTriggerDelay;
            set { if (Set(ref fTriggerDelay, value)) Validate(); }
        }

        /// <summary>
        /// Maximum record length [ms], the same bound AnalogTrigger uses.
        /// </summary>
        public double Tmax = Math.Round((UInt16.MaxValue * 1000.0) / Memory.Properties.sample_clock, 1);

        /// <summary>
        /// Takes the new Tmax after a sample clock change, holds the limiter to it and checks the
        /// trigger again.
        /// </summary>
        public void UpdateTmax()
        {
            Tmax = Math.Round((UInt16.MaxValue * 1000.0) / Memory.Properties.sample_clock, 1);
            if (op_limit > Tmax) op_limit = Tmax;
            ValidateFreqTrigger();
        }

        /// <summary>
        /// Checks every frequency trigger value; called again when the watched channel or its
        /// trigger changes.
        /// </summary>
        public void ValidateFreqTrigger()
        {
            Validate(nameof(channel_number));
            Validate(nameof(op_limit));
            Validate(nameof(reclose_holdoff));
            Validate(nameof(dead_band_upper_limit));
            Validate(nameof(frequency_deviation));
            Validate(nameof(trigger_delay));
        }

        private void ValidateChannel(ref List<string> errors)
        {
            if (signal == null)
                errors.Add($"Analog channel {channel_number} does not exist");
            else if (signal.signalType != Analog.SignalType.AC_Voltage_pn && signal.signalType != Analog.SignalType.AC_Voltage_pp)
                errors.Add("The frequency trigger must watch an AC voltage channel");
        }

        private void ValidateTime(string name, double value, ref List<string> errors)
        {
            if (value < 0d) errors.Add($"{name} must be greater than or equal to zero");
            if (value > Tmax) errors.Add($"{name} must be less than or equal to {Tmax}");
        }

        private void ValidateDeadBand(ref List<string> errors)
        {
            if (dead_band_upper_limit < Customer.Preferences.dead_band_min || dead_band_upper_limit > Customer.Preferences.dead_band_max)
                errors.Add($"Dead Band Upper Limit must be from {Customer.Preferences.dead_band_min} to {Customer.Preferences.dead_band_max}");
            if (signal != null && dead_band_upper_limit > signal.secondary_max_value)
                errors.Add($"Dead Band Upper Limit must be less than or equal to {signal.secondary_max_value}");
        }

        /// <summary>
        /// Errors are kept only while the trigger is on; otherwise the property's errors are
        /// cleared.
        /// </summary>
        private void Validate([CallerMemberName] string propertyName = null)
        {
            List<string> errors = new List<string>();

            if (trigger_enabled)
            {
                switch (propertyName)
                {
                    case nameof(channel_number):
                        ValidateChannel(ref errors);
                        break;
                    case nameof(op_limit):
                        ValidateTime("Operation Limiter", op_limit, ref errors);
                        break;
                    case nameof(reclose_holdoff):
                        ValidateTime("Reclose Holdoff", reclose_holdoff, ref errors);
                        break;
                    case nameof(dead_band_upper_limit):
                        ValidateDeadBand(ref errors);
                        break;
                    case nameof(frequency_deviation):
                        if (frequency_deviation <= 0d) errors.Add("Frequency Deviation must be greater than zero");
                        break;
                    case nameof(trigger_delay):
                        ValidateTime("Trigger Delay", trigger_delay, ref errors);
                        break;
                }
            }

            if (dataErrors.ContainsKey(propertyName)) dataErrors.Remove(propertyName);
            if (errors.Count > 0) dataErrors[propertyName] = errors;
            OnPropertyErrorsChanged(propertyName);
        }
    }
}
