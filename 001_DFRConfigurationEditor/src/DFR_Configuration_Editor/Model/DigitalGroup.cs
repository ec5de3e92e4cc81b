/*
 * Models one digital group: its names, which are checked only when the view model calls Validate
 * with duplicate messages, and two timers whose setters check them against Tmax, the milliseconds
 * 65535 samples take at the current sample clock. Every change hands the old value to PushUndoRedo
 * before assigning, then raises PropertyChanged. Validate rebuilds the errors of one property in
 * dataErrors and raises ErrorsChanged. Tmax is only recomputed in UpdateTmax, which must be called
 * when Memory's sample clock changes.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// A digital group: one 16-input word of a DCM, with the operation limiter and while-abnormal
    /// timer its fault program applies to all 16 inputs.
    /// </summary>
    class DigitalGroup : UndoableBaseModel
    {
        public int group_number { get; set; }
        public int collection_order { get; set; }
        public int channel_id { get; set; }

        private string fIdentifier;
        public string identifier
        {
            get => fIdentifier;
            set
            {
                if (fIdentifier == value) return;
                // PushUndoRedo is given the old value, so it runs before the assignment; an
                // unchanged value returns first and records nothing.
                PushUndoRedo(this, fIdentifier);
                fIdentifier = value;
                OnPropertyChanged();
            }
        }

        private void ValidateIdentifier(List<string> dups, ref List<string> errors)
        {
            // A blank name returns early, so duplicate messages are not added to it.
            if (String.IsNullOrEmpty(identifier)) { errors.Add("Group Description cannot be blank"); return; }
            else if (Invalid.Signal_Name(identifier)) errors.Add(Invalid.Description);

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

        private void ValidateGraphLabel(List<string> dups, ref List<string> errors)
        {
            if (String.IsNullOrEmpty(graph_label)) { errors.Add("Group Label cannot be blank"); return; }
            else if (Invalid.Signal_Name(graph_label)) errors.Add("Graph " + Invalid.Label);

            if (dups != null)
                errors.AddRange(dups);
        }

        private double fAbnormalDelay;
        /// <summary>
        /// While-abnormal timer. [ms]
        /// </summary>
        public double abnormal_delay
        {
            get => fAbnormalDelay;
            set
            {
                if (fAbnormalDelay == value) return;
                PushUndoRedo(this, fAbnormalDelay);
                fAbnormalDelay = value;
                OnPropertyChanged();
                // CallerMemberName passes "abnormal_delay", so only this property's errors are
                // rebuilt.
                Validate(null);
            }
        }

        private void ValidateAbnormalDelay(ref List<string> errors)
        {
            if (abnormal_delay < 0d) errors.Add("While Abnormal Delay must be greater than or equal to zero");
            // Both bounds are inclusive: 0 and exactly Tmax pass.
            if (abnormal_delay > Tmax) errors.Add($"While Abnormal Delay must be less than or equal to {Tmax}");
        }

        private double fOpLimit;
        /// <summary>
        /// Operation limiter. [ms]
        /// </summary>
        public double op_limit
        {
            get => fOpLimit;
            set
            {
                if (fOpLimit == value) return;
                PushUndoRedo(this, fOpLimit);
                fOpLimit = value;
                OnPropertyChanged();
                Validate(null);
            }
        }

        private void ValidateOpLimit(ref List<string> errors)
        {
            if (op_limit < 0d) errors.Add("Operation Limiter must be greater than or equal to zero");
            if (op_limit > Tmax) errors.Add($"Operation Limiter must be less than or equal to {Tmax}");
        }

        /// <summary>
        /// Maximum record length [ms], the same bound AnalogTrigger uses.
        /// </summary>
        public double Tmax = Math.Round((UInt16.MaxValue * 1000.0) / Memory.Properties.sample_clock, 1);

        /// <summary>
        /// Takes the new Tmax after a sample clock change, holds the limiter to it and checks the
        /// timers again.
        /// </summary>
        public void UpdateTmax()
        {
            // E.g. a 5000 Hz clock gives 65535 * 1000 / 5000 = 13107.0 ms; a 0 Hz clock gives
            // infinity, so the upper check never fails.
            Tmax = Math.Round((UInt16.MaxValue * 1000.0) / Memory.Properties.sample_clock, 1);
            // Going through the setter makes the clamp undoable and validated; abnormal_delay is
            // not clamped, only checked.
            if (op_limit > Tmax) op_limit = Tmax;
            // Both are checked again here, since an op_limit already at or under the new Tmax
            // skips the setter.
            Validate(null, nameof(op_limit));
            Validate(null, nameof(abnormal_delay));
        }

        /// <summary>
        /// dup_errors (a List&lt;string&gt; or null) are the view model's duplicate messages for
        /// identifier and graph_label; the timers need none.
        /// </summary>
        public void Validate(object dup_errors, [CallerMemberName] string propertyName = null)
        {
            var errors = new List<string>();
            switch (propertyName)
            {
                case nameof(identifier):
                    // The cast throws InvalidCastException for anything but a List<string> or
                    // null.
                    ValidateIdentifier((List<string>)dup_errors, ref errors);
                    break;

                case nameof(graph_label):
                    ValidateGraphLabel((List<string>)dup_errors, ref errors);
                    break;

                case nameof(abnormal_delay):
                    ValidateAbnormalDelay(ref errors);
                    break;

                case nameof(op_limit):
                    ValidateOpLimit(ref errors);
                    break;

                default:
                    break;
            }

            // Old errors are removed first so messages from an earlier check don't linger; a
            // property with no errors keeps no entry, which HasErrors relies on.
            if (dataErrors.ContainsKey(propertyName)) dataErrors.Remove(propertyName);
            if (errors.Count > 0) dataErrors[propertyName] = errors;
            // Raised on every call, whether or not the errors changed.
            OnPropertyErrorsChanged(propertyName);
        }
    }
}
