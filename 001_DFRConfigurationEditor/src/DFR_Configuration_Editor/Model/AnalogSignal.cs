/*
 * Models one analog input channel as an undoable, change-notifying record with validation. Most
 * setters ignore a value equal to the current one, hand the old value to PushUndoRedo before
 * overwriting, and then raise change notices, also re-announcing derived values such as
 * primary_max_value. Each validator builds a fresh error list and replaces that property's entry
 * in dataErrors, then calls OnPropertyErrorsChanged. Assigning a trigger registers ValidateTrigger
 * as the trigger's UpdateSignalErrors callback, so trigger errors also re-run the group and phase
 * checks. Validate uses the caller's member name to run the identifier or graph label checks, with
 * duplicate messages supplied by the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// This class contains all properties and validation methods associated with an Analog Input Channel
    /// </summary>
	class AnalogSignal : UndoableBaseModel
    {
        /// <summary>
        /// Accepted phase letters in either case; the phase setter stores the upper-case form and
        /// turns anything else into a space.
        /// </summary>
        public static char[] Phases = new char[] { 'A', 'B', 'C', 'a','b','c' };
        

        /// <summary>
        /// These plain auto-properties record no undo step and raise no change notice.
        /// </summary>
        public int channel_number { get; set; }
        public int collection_order { get; set; }

        private string fIdentifier;
        public string identifier
        {
            get => fIdentifier;
            set
            {
                // Skipping equal values keeps no-op assignments out of the undo history and avoids
                // redundant notifications.
                if (fIdentifier == value) return;
                PushUndoRedo(this, fIdentifier);
                fIdentifier = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// A blank identifier returns early, so duplicate messages are only added for non-blank
        /// names; dups holds ready-made message strings that are appended unchanged.
        /// </summary>
        private void ValidateIdentifier(List<string> dups, ref List<string> errors)
        {
            //Check for string errors
            if (String.IsNullOrEmpty(identifier)) { errors.Add("Description cannot be blank"); return; }
            else if (Invalid.Signal_Name(this.identifier)) errors.Add(Invalid.Description);

            if (dups != null)
                errors.AddRange(dups);
        }

        private string fGraphLabel;
        public string graph_label
        {
            get => fGraphLabel;
            set
            {
                if (fGraphLabel == value) return;
                PushUndoRedo(this, fGraphLabel);
                fGraphLabel = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Same pattern as ValidateIdentifier, but the Invalid.Label text is prefixed with "Graph
        /// ".
        /// </summary>
        private void ValidateGraphLabel(List<string> dups, ref List<string> errors)
        {
            //Check for string errors
            if (String.IsNullOrEmpty(this.graph_label)) { errors.Add("Graph Label cannot be blank"); return; }
            else if (Invalid.Signal_Name(this.graph_label)) errors.Add("Graph " + Invalid.Label);

            //check for duplicates
            if (dups != null)
                errors.AddRange(dups);
        }

        private string fGraphUnits;
        public string graph_units
        {
            get => fGraphUnits;
            set
            {
                if (fGraphUnits == value) return;
                PushUndoRedo(this, fGraphUnits);
                fGraphUnits = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// primary_turns and secondary_turns raise no notices themselves; the ctpt_ratio setter
        /// clamps them and announces the affected properties.
        /// </summary>
        public int primary_turns { get; set; }

        public int secondary_turns { get; set; }

        /// <summary>
        /// Exposes the two turn counts as one "primary:secondary" string.
        /// </summary>
        public string ctpt_ratio
        {
            get { return $"{primary_turns}:{secondary_turns}"; }

            set
            {
                var segs = value.Split(':');
                // Input without exactly one colon keeps only its first segment and uses 1 as the
                // secondary, e.g. "400" and "400:2:3" both become {"400","1"}.
                if (segs.Length != 2) segs = new string[2] { segs[0], "1" };
                // The raw text is compared with the formatted ratio, so "400" differs from "400:1"
                // and is still processed and pushed for undo.
                if (ctpt_ratio.Equals(value)) return;
                PushUndoRedo(this, ctpt_ratio);

                int p;
                // An unparsable segment leaves p at 0, which clamps to 1; the range is 1 to 16383,
                // so "20000:5" gives 16383:5.
                int.TryParse(segs[0], out p);
                if (p < 1) primary_turns = 1;
                else if (p > 16383) primary_turns = 16383;
                else primary_turns = p;

                int s;
                int.TryParse(segs[1], out s);
                // Secondary turns are clamped to 1 through 255.
                if (s < 1) secondary_turns = 1;
                else if (s > 255) secondary_turns = 255;
                else secondary_turns = s;

                OnPropertyChanged(nameof(ctpt_ratio));
                // primary_max_value depends on both turn counts, so it is re-announced with the
                // ratio.
                OnPropertyChanged(nameof(primary_max_value));
            }
        }

        private int fDecimalShift;
        public int decimal_shift
        {
            get => fDecimalShift;
            set
            {
                if (fDecimalShift == value) return;
                PushUndoRedo(this, fDecimalShift);
                fDecimalShift = value;
                OnPropertyChanged();
                // decimal_shift is the power-of-ten divisor in primary_max_value.
                OnPropertyChanged(nameof(primary_max_value));
            }
        }

        private float fSecondaryMaxValue;
        public float secondary_max_value
        {
            get => fSecondaryMaxValue;
            set
            {
                if (fSecondaryMaxValue == value) return;
                PushUndoRedo(this, fSecondaryMaxValue);
                fSecondaryMaxValue = value;
                // Copies the new full-scale value into the attached trigger so both stay in step.
                if (trigger != null) trigger.secondary_max_value = fSecondaryMaxValue;
                OnPropertyChanged();
                OnPropertyChanged(nameof(secondary_calibration));
                OnPropertyChanged(nameof(primary_max_value));
            }
        }

        /// <summary>
        /// This calibration value is used to convert a 16-bit integer into an equivalent 
        /// analog signal in Volts or Amps.
        /// </summary>
        public double secondary_calibration
        {
            // Example: a secondary_max_value of 10 gives 0.5; a value of 0 yields infinity from
            // floating-point division.
            get { return 5.0 / secondary_max_value; }
        }

        /// <summary>
        /// returns secondary_max_value scaled by the ctpt_ratio and the decimal_shift.  
        /// </summary>
        public double primary_max_value
        {
            // Example: secondary_max_value 5, ratio 1200:5, decimal_shift 2 gives 5 * 1200 / (5 *
            // 100) = 12.
            get { return secondary_max_value * primary_turns / (secondary_turns * Math.Pow(10, fDecimalShift)); }
        }

        private double fTimeDelay;
        /// <summary>
        /// Sample time delay in microseconds
        /// </summary>
        public double time_delay
        {
            get => fTimeDelay;
            set
            {
                if (fTimeDelay == value) return;
                PushUndoRedo(this, fTimeDelay);
                fTimeDelay = value;
                OnPropertyChanged();
            }
        }

        public double fADCscale;
        public double adc_scale
        {
            get => fADCscale;
            set
            {
                if (fADCscale == value) return;
                PushUndoRedo(this, fADCscale);
                fADCscale = value;
                OnPropertyChanged();
            }
        }

        public double fADCoffset;
        public double adc_offset
        {
            get => fADCoffset;
            set
            {
                if (fADCoffset == value) return;
                PushUndoRedo(this, fADCoffset);
                fADCoffset = value;
                OnPropertyChanged();
            }
        }

        public double fADCangle;
        public double phase_angle_adj
        {
            get => fADCangle;
            set
            {
                if (fADCangle == value) return;
                PushUndoRedo(this, fADCangle);
                fADCangle = value;
                OnPropertyChanged();
            }
        }

        private Analog.SignalType fSignalType;
        public Analog.SignalType signalType
        {
            get => fSignalType;
            set
            {
                if (fSignalType == value) return;
                PushUndoRedo(this, fSignalType);
                fSignalType = value;
                // The notice is raised under the string view signal_type, not signalType.
                OnPropertyChanged(nameof(signal_type));
                var propertyname = nameof(signal_type);
                // Changing the type clears any stored signal_type error instead of re-running
                // ValidateSignalType.
                if (dataErrors.ContainsKey(propertyname)) dataErrors.Remove(propertyname);
                OnPropertyErrorsChanged(propertyname);
            }
        }

        public string signal_type
        {
            // String view of signalType via Analog.SignalTypes; setting it goes through
            // Analog.GetSignalType and then the undoable signalType setter.
            get { return Analog.SignalTypes[fSignalType]; }
            set { signalType = Analog.GetSignalType(value); }
        }

        /// <summary>
        /// LINE triggers are exempt; any other trigger type must appear in
        /// Analog.SelectableTriggers for the current signal type.
        /// </summary>
        public void ValidateSignalType()
        {
            var errors = new List<string>();
            // Check that SELF Signal Type matches currently Selected trigger
            if (trigger != null
                && trigger.triggerType != Analog.TriggerType.LINE
                && !Analog.SelectableTriggers[signalType].Contains(trigger.triggerType))
                errors.Add("Invalid trigger type for " + signal_type);

            var propertyname = nameof(signal_type);
            // The notice is raised even when no errors remain, so a cleared error is also
            // announced.
            if (dataErrors.ContainsKey(propertyname)) dataErrors.Remove(propertyname);
            if (errors.Count > 0) dataErrors[propertyname] = errors;
            OnPropertyErrorsChanged(propertyname);
        }

        private int fGroup;
        public int group
        {
            get => fGroup;
            set
            {
                // Clamping to 0 through 15 happens before the equality test, so setting 20 while
                // the group is already 15 does nothing.
                if (value < 0) value = 0;
                else if (value > 15) value = 15;
                if (fGroup == value) return;
                PushUndoRedo(this, fGroup);
                fGroup = value;

                OnPropertyChanged();
                ValidateGroup();
            }
        }

        /// <summary>
        /// Group 0 counts as ungrouped, which is an error when the trigger is LINE, AMPS_3, VOLTS_3
        /// or VOLTS_3X.
        /// </summary>
        private void ValidateGroup()
        {
            var errors = new List<string>();
            //Check that three phase triggers have the proper group number
            if (trigger != null && (trigger.triggerType == Analog.TriggerType.LINE
                || trigger.triggerType == Analog.TriggerType.AMPS_3
                || trigger.triggerType == Analog.TriggerType.VOLTS_3
                || trigger.triggerType == Analog.TriggerType.VOLTS_3X))
                if (group == 0) errors.Add("Three phase triggers must be grouped");

            var propertyname = nameof(group);
            if (dataErrors.ContainsKey(propertyname)) dataErrors.Remove(propertyname);
            if (errors.Count > 0) dataErrors[propertyname] = errors;
            OnPropertyErrorsChanged(propertyname);
        }

        private char fPhase;
        public char phase
        {
            get => fPhase;
            set
            {
                // The input is upper-cased before comparing, so assigning 'a' while 'A' is stored
                // is a no-op.
                if (fPhase == Char.ToUpper(value)) return;
                PushUndoRedo(this, fPhase);
                fPhase = Phases.Contains(value) ? char.ToUpper(value) : ' ';
                OnPropertyChanged();
                ValidatePhase();
            }
        }

        /// <summary>
        /// LINE triggers need phase A or B; AMPS_3, VOLTS_3 and VOLTS_3X need phase C.
        /// </summary>
        private void ValidatePhase()
        {
            var errors = new List<string>();
            //Check that three phase triggers have the proper phases assigned
            if (trigger != null)
            {
                if (trigger.triggerType == Analog.TriggerType.LINE && phase != 'A' && phase != 'B')
                    errors.Add("Three phase lines must be assigned Phase A or Phase B");
                if (trigger.triggerType == Analog.TriggerType.AMPS_3
                    || trigger.triggerType == Analog.TriggerType.VOLTS_3
                    || trigger.triggerType == Analog.TriggerType.VOLTS_3X)
                    if (phase != 'C') errors.Add("Three phase triggers must be assigned on Phase C");
            }

            var propertyname = nameof(phase);
            if (dataErrors.ContainsKey(propertyname)) dataErrors.Remove(propertyname);
            if (errors.Count > 0) dataErrors[propertyname] = errors;
            OnPropertyErrorsChanged(propertyname);
        }

        private int fIVPair;
        public int iv_pair
        {
            get => fIVPair;
            set
            {
                // iv_pair is clamped to 0 through 63 before the equality check.
                if (value < 0) value = 0;
                else if (value > 63) value = 63;
                if (fIVPair == value) return;
                PushUndoRedo(this, fIVPair);
                fIVPair = value;

                OnPropertyChanged();
            }
        }

        private AnalogTrigger fTrigger;
        public AnalogTrigger trigger
        {
            get => fTrigger;
            set
            {
                this.fTrigger = value;
                // The callback is hooked and the trigger validated only when the trigger has no
                // callback yet, so a trigger already linked elsewhere keeps its existing one.
                if (fTrigger.UpdateSignalErrors == null)
                {
                    fTrigger.UpdateSignalErrors = ValidateTrigger;
                    fTrigger.ValidateTrigger();
                }
            }
        }

        /// <summary>
        /// Receives the trigger's own error list; group and phase are re-checked first because
        /// their rules depend on the trigger type.
        /// </summary>
        private void ValidateTrigger(List<string> errors)
        {
            ValidateGroup();
            ValidatePhase();
            var propertyname = "trigger_error";

            if (dataErrors.ContainsKey(propertyname)) dataErrors.Remove(propertyname);
            if (errors.Count > 0) dataErrors[propertyname] = errors;

            OnPropertyErrorsChanged(propertyname);

        }

        /// <summary>
        /// propertyName defaults to the calling member's name; only identifier and graph_label have
        /// checks, so other names just clear their stored errors. A null dup_errors means no
        /// duplicate messages.
        /// </summary>
        public void Validate(object dup_errors, [CallerMemberName] string propertyName = null)
        {
            var errors = new List<string>();
            switch (propertyName)
            {
                case nameof(identifier):
                    ValidateIdentifier((List<string>)dup_errors, ref errors);
                    break;

                case nameof(graph_label):
                    ValidateGraphLabel((List<string>)dup_errors, ref errors);
                    break;

                default:
                    break;
            }

            // Any earlier entry for this property is replaced, and the entry is only stored when
            // errors were found.
            if (dataErrors.ContainsKey(propertyName)) dataErrors.Remove(propertyName);
            if (errors.Count > 0) dataErrors[propertyName] = errors;
            OnPropertyErrorsChanged(propertyName);
        }
    }
}
