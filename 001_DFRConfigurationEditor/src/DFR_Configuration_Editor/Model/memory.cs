/*
 * Holds one shared set of recorder memory settings and turns whole-buffer counts into seconds and
 * line cycles for display. The buffer counts are the stored values. Each seconds or cycles
 * property reads its buffer count through data_rate, which comes from channel counts in
 * Information and from whichever sample clock is selected, and it writes back by rounding up to
 * whole buffers. Most setters record the old value through PushUndoRedo, raise change
 * notifications for every derived property, and rerun the matching validators, which keep their
 * messages in dataErrors. SyncClock pushes clock changes in through sample_clock.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace DFR_Configuration_Editor.Model
{
    class Memory : UndoableBaseModel
    {

        /// <summary>
        /// Some values are sums of others: Always is 1 + 8, Either_Master is 256 + 512 and
        /// Any_Overview is 128 + 1024 + 2048. Even so, overwriteOption accepts only values that
        /// have a name here.
        /// </summary>
        public enum OverwriteOption
        {
            Never = 0,
            In_Memory = 1,
            Comm_Done = 2,
            On_Hard_Disk = 8,
            Always = 9,
            Local_Comm_Done = 16,
            Overview_Done = 128,
            Master_One = 256,
            Master_Two = 512,
            Either_Master = 768,
            Anybody = 786,
            Master_One_Overview = 1024,
            Local_Overview_Done = 2048,
            Any_Overview = 3200
        }

        /// <summary>
        /// Reverse lookup from display label to option. An unknown label matches nothing, so
        /// FirstOrDefault yields a default pair whose Key is 0, which is Never.
        /// </summary>
        public static OverwriteOption GetOverwriteOption(string x)
        {
            return OverwriteOptions.FirstOrDefault(y => y.Value.Item2 == x).Key;
        }

        /// <summary>
        /// Pairs every OverwriteOption member with a Visibility and a display label. Six entries
        /// are Visible and eight are Collapsed. The labels are all distinct, so GetOverwriteOption
        /// can look up by label.
        /// </summary>
        public static Dictionary<OverwriteOption,Tuple<Visibility,string>> OverwriteOptions
        {
            get;
        } = new Dictionary<OverwriteOption, Tuple<Visibility, string>>
        {
            { OverwriteOption.Never, Tuple.Create(Visibility.Visible, "No Memory Overwrite") },
            { OverwriteOption.Always, Tuple.Create(Visibility.Visible, "Overwrite All Records") },
            { OverwriteOption.In_Memory, Tuple.Create(Visibility.Collapsed, "In Memory") },
            { OverwriteOption.On_Hard_Disk, Tuple.Create(Visibility.Collapsed, "On Hard Disk") },
            { OverwriteOption.Comm_Done, Tuple.Create(Visibility.Collapsed, "Comm Done") },
            { OverwriteOption.Local_Comm_Done, Tuple.Create(Visibility.Collapsed, "Local Comm Done") },
            { OverwriteOption.Master_One, Tuple.Create(Visibility.Visible, "If Fully Transferred to Master One") },
            { OverwriteOption.Master_Two, Tuple.Create(Visibility.Visible, "If Fully Transferred to Master Two") },
            { OverwriteOption.Either_Master, Tuple.Create(Visibility.Visible, "If Fully Transferred to Either Master") },
            { OverwriteOption.Anybody, Tuple.Create(Visibility.Visible, "If Fully Transferred to Anybody") },
            { OverwriteOption.Overview_Done, Tuple.Create(Visibility.Collapsed, "Overview Done") },
            { OverwriteOption.Master_One_Overview, Tuple.Create(Visibility.Collapsed, "Master One Overview") },
            { OverwriteOption.Local_Overview_Done, Tuple.Create(Visibility.Collapsed, "Local Overview") },
            { OverwriteOption.Any_Overview, Tuple.Create(Visibility.Collapsed, "Any Overview") }
        };

        /// <summary>
        /// fLineFreq true means 50 Hz. fUseBusClock false means the SCM sample clock is selected.
        /// </summary>
        bool fPRC028;
        bool fLineFreq;
        bool fUseBusClock;
        int fPreFaultBuffers;
        int fPostFaultBuffers;
        int fMinFaultBuffers;
        int fMaxFaultBuffers;
        double fMinRecordRequired;
        int fMemoryLimitBuffers;

        OverwriteOption fOverwriteOption;

        /// <summary>
        /// All three validators use this flag to pick their thresholds, so ValidateAll runs after
        /// each change. This setter pushes no undo entry.
        /// </summary>
        public bool prc_028
        {
            get { return fPRC028; }
            set
            {
                if (fPRC028 == value) return;
                fPRC028 = value;
                OnPropertyChanged();
                ValidateAll();
            }
        }

        /// <summary>
        /// Seconds values do not depend on line frequency, so only the cycle values are
        /// re-announced here.
        /// </summary>
        public bool is_50Hz
        {
            get { return fLineFreq; }
            set
            {
                if (fLineFreq == value) return;

                PushUndoRedo(this, fLineFreq);
                fLineFreq = value;
                OnPropertyChanged();
                OnPropertyChanged(nameof(is_60Hz));
                OnPropertyChanged(nameof(line_frequency));
                OnPropertyChanged(nameof(prefault_cycles));
                OnPropertyChanged(nameof(postfault_cycles));
                OnPropertyChanged(nameof(minfault_cycles));
                OnPropertyChanged(nameof(maxfault_cycles));
            }
        }

        /// <summary>
        /// Inverse view for a 50/60 Hz radio pair. Setting it goes through is_50Hz, so undo and
        /// notification happen there once.
        /// </summary>
        public bool is_60Hz
        {
            get { return !fLineFreq; }
            set { is_50Hz = !value; }
        }

        public int line_frequency
        {
            get { return is_50Hz ? 50 : 60; }
        }

        public bool use_bus_clock 
        { 
            get { return fUseBusClock; }
            set
            {
                if (fUseBusClock == value) return;

                PushUndoRedo(this, fUseBusClock);
                fUseBusClock = value;
                OnPropertyChanged();
                OnPropertyChanged(nameof(use_scm_clock));
                OnPropertyChanged(nameof(sample_clock_source));
                // Nothing is stored by this assignment. The sample_clock setter only re-announces
                // and revalidates the clock-dependent values, which is needed because switching
                // the source changes what sample_clock reads.
                sample_clock = 0;
            }
        }

        public bool use_scm_clock
        {
            get { return !fUseBusClock; }
            set { use_bus_clock = !value; }
        }

        public string sample_clock_source
        {
            get { return use_bus_clock ? "Bus Clock" : "SCM Sample Clock"; }
        }

        /// <summary>
        /// Reads the bus scan rate from Information or the sample clock from SyncClock, depending
        /// on use_bus_clock. The setter ignores the assigned value and acts only as a refresh and
        /// revalidation signal.
        /// </summary>
        public int sample_clock
        {
            get { return use_bus_clock ? Information.Properties.bus_scan_rate : SyncClock.Properties.sample_clock; }
            set
            {
                OnPropertyChanged();
                OnPropertyChanged(nameof(data_rate));
                OnPropertyChanged(nameof(prefault_cycles));
                OnPropertyChanged(nameof(postfault_cycles));
                OnPropertyChanged(nameof(minfault_cycles));
                OnPropertyChanged(nameof(maxfault_cycles));
                OnPropertyChanged(nameof(prefault_seconds));
                OnPropertyChanged(nameof(postfault_seconds));
                OnPropertyChanged(nameof(minfault_seconds));
                OnPropertyChanged(nameof(maxfault_seconds));
                OnPropertyChanged(nameof(min_record_size));
                OnPropertyChanged(nameof(minfault_warning));
                OnPropertyChanged(nameof(min_size_warning));
                ValidateSampleRate();
                ValidateMinRecordSize();
            }
        }

        /// <summary>
        /// Allows 5% slack below each minimum. For PRC-028 the cutoff is 3840 × 0.95 = 3648 Hz, so
        /// 3700 Hz passes and 3600 Hz fails.
        /// </summary>
        void ValidateSampleRate()
        {
            List<string> errors = new List<string>();

            if (prc_028)
            {
                if (sample_clock < 3840 * 0.95) errors.Add("A sample clock of at least 3840 Hz is required for PRC-028.");
            }
            else if (sample_clock < 0.95 * Customer.Preferences.min_sample_clock)
                errors.Add("The sample clock is less than the minimum specified in Preferences.");

            string propName = nameof(sample_clock);
            if (dataErrors.ContainsKey(propName))
                dataErrors.Remove(propName);
            if (errors.Count > 0)
                dataErrors[propName] = errors;
            OnPropertyErrorsChanged(propName);

            // The same error list is also filed under whichever clock-source option is currently
            // selected, so that choice shows the error and the unselected one is cleared.
            propName = nameof(use_bus_clock);
            if (dataErrors.ContainsKey(propName))
                dataErrors.Remove(propName);
            if (use_bus_clock && errors.Count > 0)
                dataErrors[propName] = errors;
            OnPropertyErrorsChanged(propName);

            propName = nameof(use_scm_clock);
            if (dataErrors.ContainsKey(propName))
                dataErrors.Remove(propName);
            if (use_scm_clock && errors.Count > 0)
                dataErrors[propName] = errors;
            OnPropertyErrorsChanged(propName);
        }

        /// <summary>
        /// Each DCM counts as three channels, and every channel contributes 2 units per sample. For
        /// example, 32 analogs, 0 DCMs and a 5760 Hz clock give 64 × 5760 = 368640 per second.
        /// </summary>
        public int data_rate
        {
            get { return (Information.Properties.number_of_analogs + 3 * Information.Properties.number_of_DCMs) * 2 * sample_clock; }
        }

        public int prefault_buffers
        {
            get { return fPreFaultBuffers; }
            set
            {
                // Clamps to 0..255 before the equality test, so an input that clamps to the
                // current value changes nothing and pushes no undo.
                if (value <= 0) value = 0; 
                else if (value > 255) value = 255; 
                if (fPreFaultBuffers == value) return;

                PushUndoRedo(this, fPreFaultBuffers);
                fPreFaultBuffers = value;

                OnPropertyChanged();
                OnPropertyChanged(nameof(prefault_warning));
                OnPropertyChanged(nameof(prefault_cycles));
                OnPropertyChanged(nameof(prefault_seconds));
                OnPropertyChanged(nameof(min_record_size));
                OnPropertyChanged(nameof(min_size_warning));
                ValidateMinRecordSize();
            }
        }

        /// <summary>
        /// Shown when the pre-fault span is under 2 line cycles.
        /// </summary>
        public Visibility prefault_warning
        {
            get { return prefault_cycles < 2.0 ? Visibility.Visible : Visibility.Collapsed; }
        }

        public double prefault_cycles
        {
            // One buffer holds 65536 units of data_rate. With 10 buffers at 368640 per second this
            // gives 655360 / 368640 ≈ 1.78 s, and at 60 Hz that is about 106.7 cycles.
            get { return 65536.0 * prefault_buffers / data_rate *line_frequency; }
            set
            {
                // Converts cycles to seconds, then rounds up to whole buffers, so the stored span
                // is never shorter than requested unless it is clamped at 255.
                double s = value / line_frequency;
                prefault_buffers = (int)Math.Ceiling((s)*data_rate/65536);
            }
        }

        public double prefault_seconds
        {
            get { return 65536.0 * prefault_buffers / data_rate; }
            set
            {
                // For example, 2 s at 368640 per second gives ceil(11.25) = 12 buffers.
                prefault_buffers = (int)Math.Ceiling((value) * data_rate / 65536);
            }
        }

        public int postfault_buffers
        {
            get { return fPostFaultBuffers; }
            set
            {
                if (value <= 0) value = 0;
                else if (value > 255) value = 255;
                if (fPostFaultBuffers == value) return;

                PushUndoRedo(this, fPostFaultBuffers);
                fPostFaultBuffers = value;

                OnPropertyChanged();
                OnPropertyChanged(nameof(postfault_warning));
                OnPropertyChanged(nameof(postfault_cycles));
                OnPropertyChanged(nameof(postfault_seconds));
                OnPropertyChanged(nameof(min_record_size));
                OnPropertyChanged(nameof(min_size_warning));
                ValidateMinRecordSize();
            }
        }

        public Visibility postfault_warning
        {
            // Shown only when no post-fault buffers are set.
            get { return postfault_buffers < 1 ? Visibility.Visible : Visibility.Collapsed; }
        }

        public double postfault_cycles
        {
            get { return 65536.0 * postfault_buffers / data_rate * line_frequency; }
            set
            {
                double s = value / line_frequency;
                // Same rounding-up conversion as prefault_cycles, applied to the post-fault count.
                postfault_buffers = (int)Math.Ceiling(s * data_rate / 65536);
            }
        }

        public double postfault_seconds
        {
            get { return 65536.0 * postfault_buffers / data_rate; }
            set
            {
                postfault_buffers = (int)Math.Ceiling((value) * data_rate / 65536);
            }
        }

        public int minfault_buffers
        {
            get { return fMinFaultBuffers; }
            set
            {
                // The upper bound is the current maxfault_buffers, not 255. When raising both
                // values, set the maximum first, or the minimum is clamped down to the old
                // maximum.
                if (value <= 0) value = 0;
                else if (value > fMaxFaultBuffers) value = fMaxFaultBuffers;
                if (fMinFaultBuffers == value) return;

                PushUndoRedo(this, fMinFaultBuffers);
                fMinFaultBuffers = value;

                OnPropertyChanged();
                OnPropertyChanged(nameof(minfault_warning));
                OnPropertyChanged(nameof(minfault_cycles));
                OnPropertyChanged(nameof(minfault_seconds));
                OnPropertyChanged(nameof(min_record_size));
                OnPropertyChanged(nameof(min_size_warning));
                ValidateMinRecordSize();
            }
        }

        public Visibility minfault_warning
        {
            // Shown when the minimum fault span is under 30 line cycles.
            get { return minfault_cycles < 30.0 ? Visibility.Visible : Visibility.Collapsed; }
        }

        public double minfault_cycles
        {
            get { return 65536.0 * minfault_buffers / data_rate * line_frequency; }
            set
            {
                double s = value / line_frequency;
                // Rounds up to whole buffers. The result then goes through the minfault_buffers
                // setter, so it is capped at the current maximum.
                minfault_buffers = (int)Math.Ceiling(s * data_rate / 65536);
            }
        }

        public double minfault_seconds
        {
            get { return 65536.0 * minfault_buffers / data_rate; }
            set
            {
                minfault_buffers = (int)Math.Ceiling((value) * data_rate / 65536);
            }
        }

        public int maxfault_buffers
        {
            get { return fMaxFaultBuffers; }
            set
            {
                // The lower bound is the current minfault_buffers. The maximum is not part of
                // min_record_size, so no record-size validation runs here; only the memory limit
                // warning is refreshed.
                if (value < fMinFaultBuffers) value = fMinFaultBuffers;
                else if (value > 255) value = 255;
                if (fMaxFaultBuffers == value) return;

                PushUndoRedo(this, fMaxFaultBuffers);
                fMaxFaultBuffers = value;

                OnPropertyChanged();
                OnPropertyChanged(nameof(maxfault_cycles));
                OnPropertyChanged(nameof(maxfault_seconds));
                OnPropertyChanged(nameof(memory_limit_warning));
            }
        }

        public double maxfault_cycles
        {
            get { return 65536.0 * maxfault_buffers / data_rate * line_frequency; }
            set
            {
                double s = value / line_frequency;
                // Rounds up to whole buffers, then the maxfault_buffers setter clamps the result
                // between the current minimum and 255.
                maxfault_buffers = (int)Math.Ceiling(s * data_rate / 65536);
            }
        }

        public double maxfault_seconds
        {
            get { return 65536.0 * maxfault_buffers / data_rate; }
            set
            {
                maxfault_buffers = (int)Math.Ceiling((value) * data_rate / 65536);
            }
        }

        public double min_record_required
        {
            get { return fMinRecordRequired; }
            set
            {
                // Negative input becomes 0. There is no upper bound.
                if (value <= 0) value = 0;
                if (fMinRecordRequired == value) return;

                PushUndoRedo(this, fMinRecordRequired);
                fMinRecordRequired = value;

                OnPropertyChanged();
                OnPropertyChanged(nameof(min_required_warning));
                OnPropertyChanged(nameof(min_size_warning));
                ValidateMinRecRequired();
            }
        }

        public Visibility min_required_warning
        {
            // Shown when the required record length is under 1.25 s.
            get { return min_record_required < 1.25 ? Visibility.Visible : Visibility.Collapsed; }
        }

        /// <summary>
        /// Under PRC-028 the limit is a fixed 2.0 s. Otherwise the Preferences minimum applies,
        /// without the 5% slack the sample-rate check allows.
        /// </summary>
        void ValidateMinRecRequired()
        {
            List<string> errors = new List<string>();

            if (prc_028)
            {
                if (min_record_required < 2.0) errors.Add("A total record length of at least 2 seconds is required for PRC-028.");
            }
            else if (min_record_required < Customer.Preferences.min_record_length)
                errors.Add("The record length is less than the minimum specified in Preferences.");

            string propName = nameof(min_record_required);
            if (dataErrors.ContainsKey(propName))
                dataErrors.Remove(propName);
            if (errors.Count > 0)
                dataErrors[propName] = errors;
            OnPropertyErrorsChanged(propName);
        }

        public double min_record_size
        {
            // Sum of the pre-fault, minimum-fault and post-fault spans. The maximum fault span is
            // not included.
            get { return prefault_seconds + minfault_seconds + postfault_seconds; }
        }

        public Visibility min_size_warning
        {
            // Visible when the configured spans add up to less than the required record length.
            get { return min_record_size < min_record_required ? Visibility.Visible : Visibility.Collapsed; }
        }

        /// <summary>
        /// Produces an error only under PRC-028. Otherwise a short record is signalled only through
        /// min_size_warning. The entry is cleared and re-announced on every call.
        /// </summary>
        void ValidateMinRecordSize()
        {
            List<string> errors = new List<string>();

            if (prc_028 && min_record_size < 2.0) errors.Add("A total record length of at least 2 seconds is required for PRC-028.");

            string propName = nameof(min_record_size);
            if (dataErrors.ContainsKey(propName))
                dataErrors.Remove(propName);
            if (errors.Count > 0)
                dataErrors[propName] = errors;
            OnPropertyErrorsChanged(propName);
        }

        public int memory_limit_buffers
        {
            get { return fMemoryLimitBuffers; }
            set
            {
                // Clamps the limit to 0..1024 buffers.
                if (value <= 0) value = 0;
                else if (value > 1024) value = 1024;
                if (fMemoryLimitBuffers == value) return;

                PushUndoRedo(this, fMemoryLimitBuffers);
                fMemoryLimitBuffers = value;

                OnPropertyChanged();
                OnPropertyChanged(nameof(memory_limit_warning));
                OnPropertyChanged(nameof(memory_limit_mb));
            }
        }

        public Visibility memory_limit_warning
        {
            // Visible when the memory limit holds fewer buffers than one maximum-length fault
            // needs.
            get { return (memory_limit_buffers < maxfault_buffers) ? Visibility.Visible : Visibility.Collapsed; }
        }

        public double memory_limit_mb
        {
            // Each buffer is 65536 / 1048576 = 1/16 MB, so 1024 buffers make 64 MB.
            get { return 65536.0 * memory_limit_buffers / (1024.0 * 1024.0); }
            set
            {
                // Rounds up to whole buffers. For example, 3.1 MB gives ceil(49.6) = 50 buffers.
                // Values above 64 MB are then clamped to 1024 buffers by memory_limit_buffers.
                memory_limit_buffers = value <= 0 ? 0 : (int)Math.Ceiling((1024.0 * 1024.0) * value / 65536.0);
            }
        }

        public OverwriteOption overwriteOption
        {
            get { return fOverwriteOption; }
            set
            {
                // Ignores unnamed values such as 3, even when they are sums of named flags.
                if (!Enum.IsDefined(typeof(OverwriteOption), value)) return;
                if (fOverwriteOption == value) return;

                PushUndoRedo(this, fOverwriteOption);
                fOverwriteOption = value;
                OnPropertyChanged();
            }
        }

        public string memory_overwrite
        {
            // Every member has an entry in OverwriteOptions and the setter accepts only named
            // members, so this lookup finds a label.
            get { return OverwriteOptions[fOverwriteOption].Item2; }
        }

        static Memory instance = null;
        static object sync_lock = new object();

        /// <summary>
        /// Reruns every check whose threshold depends on prc_028.
        /// </summary>
        public void ValidateAll()
        {
            ValidateSampleRate();
            ValidateMinRecRequired();
            ValidateMinRecordSize();
        }

        /// <summary>
        /// The private constructor makes Properties the only way to get an instance.
        /// </summary>
        Memory() { }

        public static Memory Properties
        {
            get
            {
                // The lock makes sure concurrent first calls create only one instance.
                lock (sync_lock)
                {
                    if (instance == null)
                        instance = new Memory();
                }
                return instance;
            }
        }

    }
}
