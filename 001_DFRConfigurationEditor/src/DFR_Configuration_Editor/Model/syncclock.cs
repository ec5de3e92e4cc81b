/*
 * Holds one shared set of time-synchronization settings: sample clock, cable delay, glitch filter,
 * irigb input parity and output offset. Setters record the old value for undo and raise change
 * notifications. The sample clock is clamped and then forwarded to Memory so that its
 * clock-dependent values refresh. Cable delay and glitch filter are stored as given and checked by
 * Validate, which files any errors under the calling property's name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    class SyncClock : UndoableBaseModel
    {
        int fSampleClock;
        int fCableDelay;
        int fGlitchFilter;
        bool fOddParity;
        int fIRIGB_OutOffset;

        public int sample_clock 
        {
            get { return fSampleClock; }
            set
            {
                // Zero selects the 5760 Hz default. Other values are clamped to 600..21600, so 500
                // becomes 600, a negative value becomes 600, and 30000 becomes 21600.
                if (value == 0) value = 5760; // Default
                else if (value < 600) value = 600;
                else if (value > 21600) value = 21600;

                if (fSampleClock == value) return;

                PushUndoRedo(this, fSampleClock);

                fSampleClock = value;

                OnPropertyChanged();

                // The value passed is ignored by Memory. The assignment makes it re-announce and
                // revalidate everything derived from the clock.
                Memory.Properties.sample_clock = sample_clock;
            }
        }

        public int cable_delay
        {
            get { return fCableDelay; }
            set
            { 
                // No clamping here. An out-of-range value is stored and then flagged by Validate;
                // for example, 70000 is kept with an error.
                if (fCableDelay == value) return;
                
                PushUndoRedo(this, fCableDelay);
                fCableDelay = value;
                OnPropertyChanged();
                Validate();
            }
        }

        private void ValidateCableDelay(ref List<string> errors)
        {
            // Accepts 0 through 65535 inclusive.
            if (cable_delay < 0 || cable_delay > 65535) errors.Add("Cable Delay out of range. Value must be from 0 to 65535");
        }

        public int glitch_filter
        {
            get { return fGlitchFilter; }
            set
            {
                if (fGlitchFilter == value) return;

                PushUndoRedo(this, fGlitchFilter);

                fGlitchFilter = value;
                OnPropertyChanged();
                Validate();
            }
        }

        private void ValidateGlitchFilter(ref List<string> errors)
        {
            // Accepts 0 through 65535 inclusive.
            if (glitch_filter < 0 || glitch_filter > 65535) errors.Add("Glitch Filter out of range. Value must be from 0 to 65535");
        }

        public bool is_Odd
        {
            get { return fOddParity; }
            set
            {
                if (fOddParity == value) return;

                PushUndoRedo(this, fOddParity);

                fOddParity = value;
                OnPropertyChanged();
                OnPropertyChanged(nameof(is_Even));
            }
        }

        public bool is_Even
        {
            get { return !fOddParity; }
            // Inverse view for an odd/even radio pair. Setting it goes through is_Odd, so undo and
            // notification happen there.
            set { is_Odd = !value; }
        }

        public string irigb_in_parity
        {
            get { return is_Odd ? "Odd" : "Even"; ; }
        }

        public int irigb_out_offset
        {
            get { return fIRIGB_OutOffset; }
            set
            {
                if (fIRIGB_OutOffset == value) return;

                PushUndoRedo(this, fIRIGB_OutOffset);

                fIRIGB_OutOffset = value;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// The property name comes from the calling setter. A name other than the two handled cases
        /// gets no errors, but its existing entry is still cleared and re-announced.
        /// </summary>
        private void Validate([CallerMemberName] string propertyName = null)
        {
            List<string> errors = new List<string>();

            switch (propertyName)
            { 
                case "cable_delay":
                    ValidateCableDelay(ref errors);
                    break;
                case "glitch_filter":
                    ValidateGlitchFilter(ref errors);
                    break;
            }

            if (dataErrors.ContainsKey(propertyName))
                dataErrors.Remove(propertyName);
            if (errors.Count > 0)
                dataErrors[propertyName] = errors;
            OnPropertyErrorsChanged(propertyName);
        }

        static SyncClock instance = null;
        static object sync_lock = new object();

        SyncClock() { }

        public static SyncClock Properties
        {
            get
            {
                // The lock makes sure concurrent first calls create only one instance.
                lock (sync_lock)
                {
                    if (instance == null)
                        instance = new SyncClock();
                }
                return instance;
            }

        }

    }
}
