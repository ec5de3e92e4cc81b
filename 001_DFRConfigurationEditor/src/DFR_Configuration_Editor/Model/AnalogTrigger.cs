namespace DFR_Configuration_Editor.Model
{
    using static Memory;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// Data model for an analog trigger.
    /// </summary>
    class AnalogTrigger : UndoableBaseModel
    {
        #region Properties

        /// <summary>
        /// Define all possible properties of each trigger type.
        /// </summary>
        public static Dictionary<Analog.TriggerType, List<string>> TriggerProperties { get; } = new Dictionary<Analog.TriggerType, List<string>>
        {
            { Analog.TriggerType.OFF,       new List<string> { "clear_errors" } },
            { Analog.TriggerType.LINE,      new List<string> { "clear_errors" } },
            { Analog.TriggerType.SP_TOT,    new List<string> { "op_limit", "over_trigger", "over_delay" } },
            { Analog.TriggerType.AMPS_3,    new List<string> { "op_limit", "neg_seq_over_trigger", "neg_seq_delay", "zero_seq_over_trigger", "zero_seq_delay", "pos_seq_over_trigger", "pos_seq_delay" } },
            { Analog.TriggerType.VOLTS_1,   new List<string> { "op_limit", "reclose_holdoff", "v_smoothing_tc", "dead_band_upper_limit", "delta_trigger", "delta_delay", "hysteresis", "over_trigger", "under_trigger", "under_delay" } },
            { Analog.TriggerType.VOLTS_1X,  new List<string> { "op_limit", "reclose_holdoff", "v_smoothing_tc", "dead_band_upper_limit", "over_trigger", "under_trigger", "under_delay" } },
            { Analog.TriggerType.VOLTS_3,   new List<string> { "op_limit", "reclose_holdoff", "v_smoothing_tc", "neg_seq_over_trigger", "neg_seq_delay", "zero_seq_over_trigger", "zero_seq_delay", "dead_band_upper_limit", "delta_trigger", "delta_delay", "hysteresis", "pos_seq_under_trigger", "pos_seq_under_delay", "pos_seq_over_trigger" } },
            { Analog.TriggerType.VOLTS_3X,  new List<string> { "op_limit", "reclose_holdoff", "v_smoothing_tc", "neg_seq_over_trigger", "neg_seq_delay", "zero_seq_over_trigger", "zero_seq_delay", "dead_band_upper_limit", "pos_seq_under_trigger", "pos_seq_under_delay", "pos_seq_over_trigger" } },
            { Analog.TriggerType.VOLTS_DC,  new List<string> { "op_limit", "v_smoothing_tc", "over_trigger", "over_delay", "under_trigger", "under_delay" } }
        };

        // Backing fields
        private double fSecondaryMaxValue;
        /// <summary>
        /// Each field is written only through its property setter, which records undo, raises
        /// change events and revalidates. The constructors and Copy rely on those setters.
        /// </summary>
        private Analog.TriggerType fTriggerType;
        private bool fOpLimitForceMax;
        private bool fOpLimitForceZero;
        private double fOpLimit;
        private double fDeadBandUpperLimit;
        private double fDeltaTrigger;
        private double fDeltaDelay;
        private double fHysteresis;
        private double fNegSeqOverTrigger;
        private double fNegSeqDelay;
        private double fOverTrigger;
        private double fOverDelay;
        private double fPosSeqOverTrigger;
        private double fPosSeqDelay;
        private double fPosSeqUnderTrigger;
        private double fPosSeqUnderDelay;
        private double fRecloseHoldoff;
        private double fUnderTrigger;
        private double fUnderDelay;
        private double fVSmoothingTc;
        private double fZeroSeqOverTrigger;
        private double fZeroSeqDelay;

        /// <summary>
        /// Secondary voltage or secondary RMS current.
        /// </summary>
        public double secondary_max_value
        {
            get => fSecondaryMaxValue;
            // A new maximum changes every sec_max_value and sec_max_rms bound, so the whole
            // trigger is revalidated. Undo is not recorded for this value.
            set { fSecondaryMaxValue = value; ValidateTrigger(); }
        }

        /// <summary>
        /// Secondary voltage or secondary RMS current.
        /// </summary>
        private double sec_max_value => Math.Round(secondary_max_value, 2);

        /// <summary>
        /// Secondary RMS voltage or secondary RMS current.
        /// </summary>
        private double sec_max_rms => Math.Round(0.707 * secondary_max_value, 2);

        /// <summary>
        /// Maximum analog record length. [ms]
        /// </summary>
        public double Tmax = Math.Round((UInt16.MaxValue * 1000.0) / Properties.sample_clock, 1);
        #region new trigger properties <v2.0.24>
        /// <summary>
        /// Trigger Type, see Analog.TriggerType
        /// </summary>
        public Analog.TriggerType triggerType
        {
            get => fTriggerType;
            set
            {
                // The early return keeps undo history and errors intact when the same type is set
                // again.
                if (fTriggerType == value) return;
                fTriggerType = value;
                // Undo is cleared rather than recorded, so a type change cannot be undone, and
                // entries for fields of the old type are dropped.
                ClearUndoRedo();
                OnPropertyChanged(nameof(triggerType));
                OnPropertyChanged(nameof(trigger_type));
                // Enabled state depends on the type: OFF and LINE are never enabled.
                OnPropertyChanged(nameof(trigger_enabled));
                // Revalidation clears every error and checks only the properties listed for the
                // new type.
                ValidateTrigger();
            }
        }

        /// <summary>
        /// Trigger type string used in the configuration file.
        /// </summary>
        public string trigger_type => Analog.TriggerTypes[fTriggerType];

        /// <summary>
        /// Force the Operating Limit to the maximum value of the waveform.
        /// </summary>
        public bool op_limit_force_max
        {
            get => fOpLimitForceMax;
            set
            {
                if (fOpLimitForceMax == value) return;
                // The old value is pushed before assignment so undo restores the state before the
                // edit.
                PushUndoRedo(this, fOpLimitForceMax, nameof(op_limit_force_max));
                fOpLimitForceMax = value;
                OnPropertyChanged(nameof(op_limit_force_max));
                OnPropertyChanged(nameof(trigger_enabled));
                OnPropertyChanged(nameof(trigger_status));
                // Enabled state gates every check in Validate, so all fields are rechecked when it
                // changes.
                ValidateTrigger();
            }
        }

        /// <summary>
        /// Force the Operating Limit to zero.
        /// </summary>
        public bool op_limit_force_zero
        {
            get => fOpLimitForceZero;
            set
            {
                if (fOpLimitForceZero == value) return;
                // The old value is pushed before assignment so undo restores the state before the
                // edit.
                PushUndoRedo(this, fOpLimitForceZero, nameof(op_limit_force_zero));
                fOpLimitForceZero = value;
                OnPropertyChanged(nameof(op_limit_force_zero));
                OnPropertyChanged(nameof(trigger_enabled));
                OnPropertyChanged(nameof(trigger_status));
                // Enabled state gates every check in Validate, so all fields are rechecked when it
                // changes.
                ValidateTrigger();
            }
        }

        /// <summary>
        /// Operating limit set point. Requires force max and force zero properties.</br>
        /// op_limit = 0.0: force_zero = true. op_limit = 5.0: force_max = false, force_zero = false. op_limit = SAMPLE_TIME: force_max = true, force_zero = false.</br>
        /// Minimum force zero value is 0.1.</br>
        /// Maximum value is clamped at Tmax.
        /// </summary>
        public double op_limit
        {
            get => fOpLimit;
            set
            {
                // Exact comparison of doubles: any bit difference counts as an edit.
                if (fOpLimit == value) return;
                // The undo entry is pushed even on the branches below that leave fOpLimit
                // unchanged.
                PushUndoRedo(this, fOpLimit, nameof(op_limit));
                // Values below 0.1 are not stored. They set force_zero through its own setter,
                // which records its own undo and events.
                if (value < 0.1)
                {
                    // Force zero has minimum of 0.1
                    op_limit_force_zero = true;
                }
                else if (value >= Tmax)
                {
                    // When coming from a disabled (near zero) limit, the stored value becomes
                    // Tmax. Otherwise the previous numeric limit is kept under force_max.
                    if (fOpLimit < 0.1)
                    {
                        // Forcing max from zero will reset op_limit
                        fOpLimit = Tmax;
                    }
                    // Setting force_max through its property raises trigger_enabled and
                    // trigger_status and revalidates.
                    op_limit_force_max = true;
                }
                else
                {
                    // op_limit: force_max = false, force_zero = false
                    fOpLimit = Math.Round(value, 1);
                    // Rounding can lift a value just under Tmax to above it, so it is clamped
                    // again.
                    if (fOpLimit > Tmax)
                    {
                        fOpLimit = Tmax;
                    }
                    OnPropertyChanged(nameof(op_limit));
                    OnPropertyChanged(nameof(trigger_enabled));
                    OnPropertyChanged(nameof(trigger_status));
                    ValidateTrigger();
                }
            }
        }

        /// <summary>
        /// Trigger enable status. Wraper for op_limit_force_zero property. Triggers must be enabled to save.
        /// </summary>
        public bool trigger_enabled
        {
            // Enabled requires a type other than OFF or LINE, no force_zero, and either force_max
            // or a positive limit.
            get => triggerType != Analog.TriggerType.OFF && triggerType != Analog.TriggerType.LINE && !op_limit_force_zero && (op_limit_force_max || (!op_limit_force_max && op_limit > 0d));
            set
            {
                // Disabling works only through force_zero, so op_limit is kept for a later
                // re-enable.
                op_limit_force_zero = !value;
                // Enabling with a zero limit would stay disabled, so the user preference is loaded
                // as the limit.
                if (value && op_limit == 0d)
                {
                    op_limit = Customer.Preferences.analog_op_limit;
                }
            }
        }

        /// <summary>
        /// Status string of trigger. Used by native trigger edit wizard.
        /// </summary>
        public string trigger_status => trigger_enabled ? "Enabled" : "Disabled";
        #endregion new trigger properties <v2.0.24>

        /// <summary>
        /// Dead band upper limit.[V]
        /// </summary>
        public double dead_band_upper_limit
        {
            get => fDeadBandUpperLimit;
            set
            {
                if (fDeadBandUpperLimit == value) return;
                PushUndoRedo(this, fDeadBandUpperLimit, nameof(dead_band_upper_limit));
                fDeadBandUpperLimit = value;
                OnPropertyChanged(nameof(dead_band_upper_limit));
                // Validate records errors only while the trigger is enabled; otherwise it clears
                // them.
                Validate(nameof(dead_band_upper_limit));
            }
        }

        /// <summary>
        /// Validate the dead band upper limit. Must be greater than or equal to zero and less than or equal to the secondary max value.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateDeadBandUpperLimit(ref List<string> errors)
        {
            if (dead_band_upper_limit < 0d)
            {
                errors.Add("Dead Band Upper Limit must be greater than or equal to zero");
            }
            // Compared with the rounded maximum, so 10.004 against a maximum of 10.0 fails.
            if (dead_band_upper_limit > sec_max_value)
            {
                errors.Add($"Dead Band Upper Limit must be less than or equal to {sec_max_value}");
            }
        }

        /// <summary>
        /// Rate of change trigger. [%]
        /// </summary>
        public double delta_trigger
        {
            get => fDeltaTrigger;
            set
            {
                if (fDeltaTrigger == value) return;
                PushUndoRedo(this, fDeltaTrigger, nameof(delta_trigger));
                fDeltaTrigger = value;
                OnPropertyChanged(nameof(delta_trigger));
                Validate(nameof(delta_trigger));
            }
        }

        /// <summary>
        /// Validate the Rate of Change Trigger. Must be greater than or equal to zero and less than 100%.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateDeltaTrigger(ref List<string> errors)
        {
            if (delta_trigger < 0d)
            {
                errors.Add("Rate of Change Trigger must be greater than or equal to zero");
            }
            // 100 itself is rejected: the range is [0, 100).
            if (delta_trigger >= 100.0d)
            {
                errors.Add("Rate of Change Trigger must be less than 100%");
            }
        }

        /// <summary>
        /// Rate of change trigger delay. [one-cycle]
        /// </summary>
        public double delta_delay
        {
            get => fDeltaDelay;
            set
            {
                if (fDeltaDelay == value) return;
                PushUndoRedo(this, fDeltaDelay, nameof(delta_delay));
                fDeltaDelay = value;
                OnPropertyChanged(nameof(delta_delay));
                Validate(nameof(delta_delay));
            }
        }

        /// <summary>
        /// Validate the Rate of Change Trigger Delay.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateDeltaDelay(ref List<string> errors)
        {
            if (delta_delay < 0d)
            {
                errors.Add("Rate of Change Delay must be greater than or equal to zero");
            }
            // The bound is half the record length, rounded to 0.1. For example, a Tmax of 6553.5
            // gives 3276.8.
            if (delta_delay > Math.Round(Tmax / 2.0, 1))
            {
                errors.Add($"Rate of Change Delay must be less than or euqal to {Math.Round(Tmax / 2.0, 1)}");
            }
        }

        /// <summary>
        /// Hysteresis for dead band. [V]
        /// </summary>
        public double hysteresis
        {
            get => fHysteresis;
            set
            {
                if (fHysteresis == value) return;
                PushUndoRedo(this, fHysteresis, nameof(hysteresis));
                fHysteresis = value;
                OnPropertyChanged(nameof(hysteresis));
                Validate(nameof(hysteresis));
            }
        }

        /// <summary>
        /// Validate the Hysteresis. Must be greater than or equal to zero.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateHysteresis(ref List<string> errors)
        {
            if (hysteresis < 0d)
            {
                errors.Add("Hysteresis must be greater than or equal to zero");
            }
            // Hysteresis is bounded by the record length, the same bound used for the delays.
            if (hysteresis > Tmax)
            {
                errors.Add($"Hysteresis must be less than or equal to {Tmax}");
            }
        }

        /// <summary>
        /// Negative sequence over trigger. [Amps]
        /// </summary>
        public double neg_seq_over_trigger
        {
            get => fNegSeqOverTrigger;
            set
            {
                if (fNegSeqOverTrigger == value) return;
                PushUndoRedo(this, fNegSeqOverTrigger, nameof(neg_seq_over_trigger));
                fNegSeqOverTrigger = value;
                OnPropertyChanged(nameof(neg_seq_over_trigger));
                Validate(nameof(neg_seq_over_trigger));
            }
        }

        /// <summary>
        /// Validate the Negative Sequence Over Trigger. Must be greater than zero and less than or equal to the secondary RMS value.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateNegSeqOverTrigger(ref List<string> errors)
        {
            // Zero is rejected: this threshold must be strictly positive.
            if (neg_seq_over_trigger <= 0d)
            {
                errors.Add("Negative Sequence Over Trigger must be greater than zero");
            }
            // Bounded by the RMS value, not the peak.
            if (neg_seq_over_trigger > sec_max_rms)
            {
                errors.Add($"Negative Sequence Over Trigger must be less than or equal to {sec_max_rms}");
            }
        }

        /// <summary>
        /// Negative sequence over trigger delay. [one-cycle]
        /// </summary>
        public double neg_seq_delay
        {
            get => fNegSeqDelay;
            set
            {
                if (fNegSeqDelay == value) return;
                PushUndoRedo(this, fNegSeqDelay, nameof(neg_seq_delay));
                fNegSeqDelay = value;
                OnPropertyChanged(nameof(neg_seq_delay));
                Validate(nameof(neg_seq_delay));
            }
        }

        /// <summary>
        /// Validate the Negative Sequence Over Trigger Delay.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateNegSeqDelay(ref List<string> errors)
        {
            if (neg_seq_delay < 0d)
            {
                errors.Add("Negative Sequence Delay must be greater than or equal to zero");
            }
            if (neg_seq_delay > Tmax)
            {
                errors.Add($"Negative Sequence Delay must be less than or equal to {Tmax}");
            }
        }

        /// <summary>
        /// RMS overvoltage trigger. [V]
        /// </summary>
        public double over_trigger
        {
            get => fOverTrigger;
            set
            {
                if (fOverTrigger == value) return;
                PushUndoRedo(this, fOverTrigger, nameof(over_trigger));
                fOverTrigger = value;
                OnPropertyChanged(nameof(over_trigger));
                Validate(nameof(over_trigger));
                // Under and over triggers check each other, so a change to one rechecks the other.
                // SP_TOT has no under trigger.
                if (triggerType != Analog.TriggerType.SP_TOT)
                {
                    Validate(nameof(under_trigger));
                }
            }
        }

        /// <summary>
        /// Validate the Over Trigger. Must be greater than zero and greater than under_trigger.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateOverTrigger(ref List<string> errors)
        {
            // SP_TOT has no under trigger, so only positivity and the RMS bound apply.
            if (triggerType == Analog.TriggerType.SP_TOT)
            {
                // SP_TOT: Secondary phase total
                if (over_trigger <= 0d)
                {
                    errors.Add("Over Trigger must be greater than zero");
                }
                if (over_trigger > sec_max_rms)
                {
                    errors.Add($"Over Trigger must be less than or equal to {sec_max_rms}");
                }
                return;
            }
            // For DC the under trigger may be negative. The band width is limited to the maximum,
            // and the over trigger must stay strictly below it.
            if (triggerType == Analog.TriggerType.VOLTS_DC)
            {
                if (over_trigger <= under_trigger)
                {
                    errors.Add("Over Trigger must be greater than Under Trigger");
                }
                // Strict bound here, unlike the other types, which allow equality.
                if (over_trigger >= sec_max_value)
                {
                    errors.Add($"Over Trigger must be less than {sec_max_value}");
                }
                // For example, with a maximum of 10, over 6 and under -5 is rejected because the
                // width is 11.
                if ((over_trigger - under_trigger) > sec_max_value)
                {
                    errors.Add($"The difference between Over Trigger and Under Trigger must be less than or equal to {sec_max_value}");
                }
                return;
            }
            // The other voltage types allow over_trigger to equal the maximum.
            if (over_trigger <= under_trigger)
            {
                errors.Add("Over Trigger must be greater than Under Trigger");
            }
            if (over_trigger > sec_max_value)
            {
                errors.Add($"Over Trigger must be less than or equal to {sec_max_value}");
            }
        }

        /// <summary>
        /// RMS overvoltage trigger delay. [one-cycle]
        /// </summary>
        public double over_delay
        {
            get => fOverDelay;
            set
            {
                if (fOverDelay == value) return;
                PushUndoRedo(this, fOverDelay, nameof(over_delay));
                fOverDelay = value;
                OnPropertyChanged(nameof(over_delay));
                Validate(nameof(over_delay));
            }
        }

        /// <summary>
        /// Validate the Over Trigger Delay.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateOverDelay(ref List<string> errors)
        {
            if (over_delay < 0d)
            {
                errors.Add("Over Trigger Delay must be greater than or equal to zero");
            }
            if (over_delay > Tmax)
            {
                errors.Add($"Over Trigger Delay must be less than or equal to {Tmax}");
            }
        }

        /// <summary>
        /// Positive sequence over trigger. [Amps]
        /// </summary>
        public double pos_seq_over_trigger
        {
            get => fPosSeqOverTrigger;
            set
            {
                if (fPosSeqOverTrigger == value) return;
                PushUndoRedo(this, fPosSeqOverTrigger, nameof(pos_seq_over_trigger));
                fPosSeqOverTrigger = value;
                OnPropertyChanged(nameof(pos_seq_over_trigger));
                Validate(nameof(pos_seq_over_trigger));
            }
        }

        /// <summary>
        /// Validate the Positive Sequence Over Trigger. Must be greater than zero.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidatePosSeqOverTrigger(ref List<string> errors)
        {
            // AMPS_3 is bounded by the RMS value; the voltage types by the peak value.
            if (triggerType == Analog.TriggerType.AMPS_3)
            {
                if (pos_seq_over_trigger <= 0d)
                {
                    errors.Add("Positive Sequence Over Trigger must be greater than zero");
                }
                if (pos_seq_over_trigger > sec_max_rms)
                {
                    errors.Add($"Positive Sequence Over Trigger must be less than or equal to {sec_max_rms}");
                }
                return;
            }
            if (pos_seq_over_trigger <= 0d)
            {
                errors.Add("Positive Sequence Over Trigger must be greater than zero");
            }
            if (pos_seq_over_trigger > sec_max_value)
            {
                errors.Add($"Positive Sequence Over Trigger must be less than or equal to {sec_max_value}");
            }
        }

        /// <summary>
        /// Positive sequence over trigger delay. [one-cycles]
        /// </summary>
        public double pos_seq_delay
        {
            get => fPosSeqDelay;
            set
            {
                if (fPosSeqDelay == value) return;
                PushUndoRedo(this, fPosSeqDelay, nameof(pos_seq_delay));
                fPosSeqDelay = value;
                OnPropertyChanged(nameof(pos_seq_delay));
                Validate(nameof(pos_seq_delay));
            }
        }

        /// <summary>
        /// Validate the Positive Sequence Over Trigger Delay.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidatePosSeqDelay(ref List<string> errors)
        {
            if (pos_seq_delay < 0d)
            {
                errors.Add("Positive Sequence Delay must be greater than or equal to zero");
            }
            if (pos_seq_delay > Tmax)
            {
                errors.Add($"Positive Sequence Delay must be less than or equal to {Tmax}");
            }
        }

        /// <summary>
        /// Positive sequence undervoltage trigger. [V]
        /// </summary>
        public double pos_seq_under_trigger
        {
            get => fPosSeqUnderTrigger;
            set
            {
                if (fPosSeqUnderTrigger == value) return;
                PushUndoRedo(this, fPosSeqUnderTrigger, nameof(pos_seq_under_trigger));
                fPosSeqUnderTrigger = value;
                OnPropertyChanged(nameof(pos_seq_under_trigger));
                Validate(nameof(pos_seq_under_trigger));
            }
        }

        /// <summary>
        /// Validate the Positive Sequence Under Trigger. Must be greater than or equal to zero.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidatePosSeqUnderTrigger(ref List<string> errors)
        {
            if (pos_seq_under_trigger < 0d)
            {
                errors.Add("Positive Sequence Under Trigger must be greater than or equal to zero");
            }
            // Strict bound: an under trigger equal to the maximum is rejected.
            if (pos_seq_under_trigger >= sec_max_value)
            {
                errors.Add($"Positive Sequence Under Trigger must be less than {sec_max_value}");
            }
        }

        /// <summary>
        /// Positive sequence undervoltage trigger delay. [one-cycle]
        /// </summary>
        public double pos_seq_under_delay
        {
            get => fPosSeqUnderDelay;
            set
            {
                if (fPosSeqUnderDelay == value) return;
                PushUndoRedo(this, fPosSeqUnderDelay, nameof(pos_seq_under_delay));
                fPosSeqUnderDelay = value;
                OnPropertyChanged(nameof(pos_seq_under_delay));
                Validate(nameof(pos_seq_under_delay));
            }
        }

        /// <summary>
        /// Validate the Positive Sequence Under Trigger Delay.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidatePosSeqUnderDelay(ref List<string> errors)
        {
            if (pos_seq_under_delay < 0d)
            {
                errors.Add("Positive Sequence Under Delay must be greater than or equal to zero");
            }
            if (pos_seq_under_delay > Tmax)
            {
                errors.Add($"Positive Sequence Under Delay must be less than or equal to {Tmax}");
            }
        }

        /// <summary>
        /// Reclose holdoff. [one-cycle]
        /// </summary>
        public double reclose_holdoff
        {
            get => fRecloseHoldoff;
            set
            {
                if (fRecloseHoldoff == value) return;
                PushUndoRedo(this, fRecloseHoldoff, nameof(reclose_holdoff));
                fRecloseHoldoff = value;
                OnPropertyChanged(nameof(reclose_holdoff));
                Validate(nameof(reclose_holdoff));
            }
        }

        /// <summary>
        /// Validate the Reclose Holdoff. Must be greater than or equal to zero.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateRecloseHoldoff(ref List<string> errors)
        {
            if (reclose_holdoff < 0d)
            {
                errors.Add("Reclose Holdoff must be greater than or equal to zero");
            }
            if (reclose_holdoff > Tmax)
            {
                errors.Add($"Reclose Holdoff must be less than or equal to {Tmax}");
            }
        }

        /// <summary>
        /// RMS undervoltage trigger. [V]
        /// </summary>
        public double under_trigger
        {
            get => fUnderTrigger;
            set
            {
                if (fUnderTrigger == value) return;
                PushUndoRedo(this, fUnderTrigger, nameof(under_trigger));
                fUnderTrigger = value;
                OnPropertyChanged(nameof(under_trigger));
                Validate(nameof(under_trigger));
                // Over and under triggers are checked against each other, so both entries are
                // refreshed.
                Validate(nameof(over_trigger));
            }
        }

        /// <summary>
        /// Validate the Under Trigger. Must be less than over_trigger.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateUnderTrigger(ref List<string> errors)
        {
            if (under_trigger >= over_trigger)
            {
                errors.Add("Under Trigger must be less than Over Trigger");
            }
            // DC permits negative under triggers down to, but not including, the negative maximum.
            if (triggerType == Analog.TriggerType.VOLTS_DC)
            {
                if (under_trigger <= -sec_max_value)
                {
                    errors.Add($"Under Trigger must be greater than negative secondary max value (-{sec_max_value})");
                }
                if ((over_trigger - under_trigger) > sec_max_value)
                {
                    errors.Add($"The difference between Over Trigger and Under Trigger must be less than or equal to {sec_max_value}");
                }
                return;
            }
            // Non-DC under triggers must be non-negative.
            if (under_trigger < 0d)
            {
                errors.Add("Under Trigger must be greater than or equal to zero");
            }
        }

        /// <summary>
        /// RMS undervoltage trigger delay. [one-cycles]
        /// </summary>
        public double under_delay
        {
            get => fUnderDelay;
            set
            {
                if (fUnderDelay == value) return;
                PushUndoRedo(this, fUnderDelay, nameof(under_delay));
                fUnderDelay = value;
                OnPropertyChanged(nameof(under_delay));
                Validate(nameof(under_delay));
            }
        }

        /// <summary>
        /// Validate the Under Delay. Must be greater than or equal to zero.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateUnderDelay(ref List<string> errors)
        {
            if (under_delay < 0d)
            {
                errors.Add("Under Trigger Delay must be greater than or equal to zero");
            }
            if (under_delay > Tmax)
            {
                errors.Add($"Under Trigger Delay must be less than or equal to {Tmax}");
            }
        }

        /// <summary>
        /// Voltage smoothing tau.
        /// </summary>
        public double v_smoothing_tc
        {
            get => fVSmoothingTc;
            set
            {
                if (fVSmoothingTc == value) return;
                PushUndoRedo(this, fVSmoothingTc, nameof(v_smoothing_tc));
                fVSmoothingTc = value;
                OnPropertyChanged(nameof(v_smoothing_tc));
                Validate(nameof(v_smoothing_tc));
            }
        }

        /// <summary>
        /// Validate the voltage smoothing time constant. Must be at least 0.01 and at most 1.0.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateVSmoothing(ref List<string> errors)
        {
            // The error text says "greater than zero", but the real lower bound is 0.01.
            if (v_smoothing_tc < 0.01d)
            {
                errors.Add("Voltage Smoothing must be greater than zero");
            }
            if (v_smoothing_tc > 1.0d)
            {
                errors.Add("Voltage Smoothing must be less than or equal to 1.0");
            }
        }

        /// <summary>
        /// Zero sequence over trigger. [Volts]
        /// </summary>
        public double zero_seq_over_trigger
        {
            get => fZeroSeqOverTrigger;
            set
            {
                if (fZeroSeqOverTrigger == value) return;
                PushUndoRedo(this, fZeroSeqOverTrigger, nameof(zero_seq_over_trigger));
                fZeroSeqOverTrigger = value;
                OnPropertyChanged(nameof(zero_seq_over_trigger));
                Validate(nameof(zero_seq_over_trigger));
            }
        }

        /// <summary>
        /// Validate the Zero Sequence Over Trigger.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateZeroSeqOverTrigger(ref List<string> errors)
        {
            if (zero_seq_over_trigger <= 0d)
            {
                errors.Add("Zero Sequence Over Trigger must be greater than zero");
            }
            if (zero_seq_over_trigger > sec_max_rms)
            {
                errors.Add($"Zero Sequence Over Trigger must be less than or equal to {sec_max_rms}");
            }
        }

        /// <summary>
        /// Zero sequence over trigger delay. [one-cycle]
        /// </summary>
        public double zero_seq_delay
        {
            get => fZeroSeqDelay;
            set
            {
                if (fZeroSeqDelay == value) return;
                PushUndoRedo(this, fZeroSeqDelay, nameof(zero_seq_delay));
                fZeroSeqDelay = value;
                OnPropertyChanged(nameof(zero_seq_delay));
                Validate(nameof(zero_seq_delay));
            }
        }

        /// <summary>
        /// Validate the Zero Sequence Over Trigger Delay.
        /// </summary>
        /// <param name="errors">Any error messages found are listed here.</param>
        private void ValidateZeroSeqDelay(ref List<string> errors)
        {
            if (zero_seq_delay < 0d)
            {
                errors.Add("Zero Sequence Delay must be greater than or equal to zero");
            }
            if (zero_seq_delay > Tmax)
            {
                errors.Add($"Zero Sequence Delay must be less than or equal to {Tmax}");
            }
        }
        #endregion Properties

        #region Methods
        /// <summary>
        /// Constructor using default values.
        /// </summary>
        /// <param name="sec_max">Secondary max voltage or current.</param>
        public AnalogTrigger(double sec_max)
        {
            // Set first because the bounds checked by later setters depend on it.
            secondary_max_value = sec_max;
            triggerType = Analog.TriggerType.OFF;
            // Defaults to force_max, so the trigger becomes enabled as soon as a real type is
            // chosen.
            op_limit_force_max = true;
            op_limit_force_zero = false;
            // Runs through the op_limit setter, so values under 0.1 or at or above Tmax become
            // force flags.
            op_limit = Customer.Preferences.analog_op_limit;
            dead_band_upper_limit = 1.0d;
            delta_trigger = 0.0d;
            delta_delay = 0.0d;
            hysteresis = 0.0d;
            neg_seq_over_trigger = 1.0d;
            neg_seq_delay = 0.0d;
            over_trigger = 1.0d;
            over_delay = 0.0d;
            pos_seq_over_trigger = 1.0d;
            pos_seq_delay = 0.0d;
            pos_seq_under_trigger = 0.0d;
            pos_seq_under_delay = 0.0d;
            reclose_holdoff = 0.0d;
            under_trigger = 0.0d;
            under_delay = 0.0d;
            v_smoothing_tc = 0.05d;
            zero_seq_over_trigger = 1.0d;
            zero_seq_delay = 0.0d;
        }

        /// <summary>
        /// Construct from the Configuration file.
        /// </summary>
        /// <param name="sec_max">Secondary max voltage or current.</param>
        /// <param name="trigger">Configuration file trigger to convert to an AnalogTrigger.</param>
        public AnalogTrigger(double sec_max, DFRconfig_Analog_Trigger trigger)
        {
            secondary_max_value = sec_max;
            // Held at OFF while loading so trigger_enabled is false, no per-field errors are
            // recorded, and field order does not matter.
            triggerType = Analog.TriggerType.OFF; // Force Type
            op_limit_force_max = trigger.op_limit_force_max;
            op_limit_force_zero = trigger.op_limit_force_zero;
            // Assigned after both force flags, because the op_limit setter can itself set them.
            op_limit = trigger.op_limit;
            dead_band_upper_limit = trigger.dead_band_upper_limit;
            delta_trigger = trigger.delta_trigger;
            delta_delay = trigger.delta_delay;
            hysteresis = trigger.hysteresis;
            neg_seq_over_trigger = trigger.neg_seq_over_trigger;
            neg_seq_delay = trigger.neg_seq_delay;
            over_trigger = trigger.over_trigger;
            over_delay = trigger.over_delay;
            pos_seq_over_trigger = trigger.pos_seq_over_trigger;
            pos_seq_delay = trigger.pos_seq_delay;
            pos_seq_under_trigger = trigger.pos_seq_under_trigger;
            pos_seq_under_delay = trigger.pos_seq_under_delay;
            reclose_holdoff = trigger.reclose_holdoff;
            under_trigger = trigger.under_trigger;
            under_delay = trigger.under_delay;
            v_smoothing_tc = trigger.v_smoothing_tc;
            zero_seq_over_trigger = trigger.zero_seq_over_trigger;
            zero_seq_delay = trigger.zero_seq_delay;
            // Set last: the type setter discards the undo entries pushed during loading and
            // validates all fields for the real type.
            triggerType = Analog.GetTriggerType(trigger.trigger_type);
        }

        /// <summary>
        /// Copy method for all known properties owned by an AnalogTrigger. Note: Does not allow copying from OFF and LINE triggers.
        /// </summary>
        /// <param name="from">Source AnalogTrigger to copy from.</param>
        /// <returns>False if the trigger types differ, otherwise true.</returns>
        public bool Copy(AnalogTrigger from)
        {
            // Only triggers of the same type are copied; false leaves this trigger unchanged.
            if (from.triggerType != triggerType)
            {
                return false;
            }
            // Copying goes through reflection over public properties. Each SetValue runs the
            // setter, so every copied field records undo and revalidates.
            foreach (var method in typeof(AnalogTrigger).GetProperties())
            {
                // OFF and LINE list only clear_errors, which matches no property, so nothing but
                // force_max is copied for them.
                if (TriggerProperties[triggerType].Contains(method.Name))
                {
                    method.SetValue(this, method.GetValue(from));
                }
                // force_max is copied for every type, including OFF and LINE, because no type
                // lists it.
                if (method.Name.Contains("op_limit_force_max")) // always copy op_limit_force_max
                {
                    method.SetValue(this, method.GetValue(from));
                }
            }
            return true;
        }

        /// <summary>
        /// Update the Tmax value using Properties.sample_clock and clamp op_limit to it.
        /// </summary>
        public void UpdateTmax()
        {
            // Same formula as the field initializer. Values limited by Tmax are revalidated
            // against the new bound below.
            Tmax = Math.Round((UInt16.MaxValue * 1000.0) / Properties.sample_clock, 1);
            if (op_limit > Tmax)
            {
                // Goes through the setter, which at or above Tmax sets force_max instead of
                // storing the number.
                op_limit = Tmax;
            }
            ValidateTrigger();
        }

        /// <summary>
        /// Validate all properties that belong to the current trigger type.
        /// </summary>
        public void ValidateTrigger()
        {
            // An undefined enum value has no TriggerProperties entry, so the indexer would throw;
            // such values skip validation.
            if (Enum.IsDefined(typeof(Analog.TriggerType), triggerType))
            {
                // All errors are cleared first, so errors from fields of a previous type do not
                // remain.
                dataErrors.Clear();
                foreach (string property in TriggerProperties[triggerType])
                {
                    Validate(property);
                }
            }
        }

        /// <summary>
        /// Validate the specified property of the trigger.
        /// </summary>
        /// <param name="propertyName">The name of the property to validate.</param>
        private void Validate([CallerMemberName] string propertyName = null)
        {
            List<string> errors = new List<string>();

            // When disabled, errors stays empty and the property's existing errors are removed
            // below.
            if (trigger_enabled)
            {
                switch (propertyName)
                {
                    case nameof(dead_band_upper_limit):
                        ValidateDeadBandUpperLimit(ref errors);
                        break;

                    case nameof(delta_trigger):
                        ValidateDeltaTrigger(ref errors);
                        break;

                    case nameof(delta_delay):
                        ValidateDeltaDelay(ref errors);
                        break;

                    case nameof(hysteresis):
                        ValidateHysteresis(ref errors);
                        break;

                    case nameof(neg_seq_over_trigger):
                        ValidateNegSeqOverTrigger(ref errors);
                        break;

                    case nameof(neg_seq_delay):
                        ValidateNegSeqDelay(ref errors);
                        break;

                    case nameof(over_trigger):
                        ValidateOverTrigger(ref errors);
                        break;

                    case nameof(over_delay):
                        ValidateOverDelay(ref errors);
                        break;

                    case nameof(pos_seq_over_trigger):
                        ValidatePosSeqOverTrigger(ref errors);
                        break;

                    case nameof(pos_seq_delay):
                        ValidatePosSeqDelay(ref errors);
                        break;

                    case nameof(pos_seq_under_trigger):
                        ValidatePosSeqUnderTrigger(ref errors);
                        break;

                    case nameof(pos_seq_under_delay):
                        ValidatePosSeqUnderDelay(ref errors);
                        break;

                    case nameof(reclose_holdoff):
                        ValidateRecloseHoldoff(ref errors);
                        break;

                    case nameof(under_trigger):
                        ValidateUnderTrigger(ref errors);
                        break;

                    case nameof(under_delay):
                        ValidateUnderDelay(ref errors);
                        break;

                    case nameof(v_smoothing_tc):
                        ValidateVSmoothing(ref errors);
                        break;

                    case nameof(zero_seq_over_trigger):
                        ValidateZeroSeqOverTrigger(ref errors);
                        break;

                    case nameof(zero_seq_delay):
                        ValidateZeroSeqDelay(ref errors);
                        break;

                    // Names with no validator, such as op_limit and clear_errors, only refresh the
                    // summary.
                    default:
                        break;
                }
            }

            if (dataErrors.ContainsKey(propertyName))
            {
                dataErrors.Remove(propertyName);
            }
            if (errors.Count > 0)
            {
                dataErrors[propertyName] = errors;
            }
            OnPropertyErrorsChanged(propertyName);
            // The summary entry is removed before reporting so the signal receives only field
            // names.
            if (dataErrors.ContainsKey(nameof(trigger_type)))
            {
                dataErrors.Remove(nameof(trigger_type));
            }
            // The signal gets the current list of field keys after each check; null means no
            // listener.
            UpdateSignalErrors?.Invoke(dataErrors.Keys.ToList());
            if (dataErrors.Count > 0)
            {
                // Any remaining field error marks the trigger type as failed, which surfaces it on
                // the type selector.
                dataErrors[nameof(trigger_type)] = new List<string> { "Trigger contains errors" };
            }
            OnPropertyErrorsChanged(nameof(trigger_type));
        }

        /// <summary>
        /// Action required when calling this class. This action provides a list of errors from *this trigger* to the calling signal.
        /// </summary>
        public Action<List<string>> UpdateSignalErrors;
        #endregion Methods
    }
}
