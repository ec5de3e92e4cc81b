/*
 * Keeps one shared, lazily created set of station settings: station name, record label, analog
 * count, clock divisors, DDR option, IRIG-B input, alarm inhibits and a few raw values. Most
 * setters do nothing when the value is unchanged. Otherwise they pass the old value to
 * PushUndoRedo before storing the new one, then raise change notifications for the property and
 * for every value derived from it. The name, label and IRIG-B paths then call Validate, which runs
 * the checks for one property name and replaces that name's entry in dataErrors. Changes to the
 * bus clock or either divisor also copy the recomputed bus_scan_rate into
 * Memory.Properties.sample_clock.
 */
using DFR_Configuration_Editor.Validation;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    // Support information for the Information Tab
    class Information : UndoableBaseModel
    {
        // create a singleton object to support the information tab assignments
        private static Information instance = null;
        /// <summary>
        /// Lock object that serializes the null check and creation in Properties, so two threads
        /// that read it at the same time cannot each build an instance.
        /// </summary>
        private static readonly object sync_lock = new object();
        /// <summary>
        /// The private constructor means every caller shares the one object returned by Properties.
        /// </summary>
        private Information() { }
        public static Information Properties
        {
            get
            {
                lock (sync_lock)
                {
                    // The instance is created on the first read and returned unchanged on every
                    // later read.
                    if (instance == null)
                    {
                        instance = new Information();
                    }
                }
                return instance;
            }
        }

        // base properties
        private string fStationName;
        private string fRecordLabel;

        // analog center tab properties
        private int nAnalogs;
        private int fDspSpeed;
        private int fBusClk;
        private int fHardwareDiv;
        private int fSoftwareDiv;

        // SCM support
        private bool fHasSCM;

        // CDC + PMU DDR support
        public enum DDROption
        {
            None = 0x00, CDC = 0x01, PMU = 0x02
        };
        /// <summary>
        /// Exposes every defined DDROption value, here None, CDC and PMU, taken from the enum so
        /// the list follows it.
        /// </summary>
        static public DDROption[] DDROptions { get; } = (DDROption[])Enum.GetValues(typeof(DDROption));
        /// <summary>
        /// Starts as None (0) until ddr is set.
        /// </summary>
        private Information.DDROption fDDR;
        private bool fIsGroupInDDR;

        // IRIG-B support
        private bool fIRIGbInverted;
        /// <summary>
        /// -1 marks an IRIG-B input that has not been set, and irigb_input shows "None" for it.
        /// Validation rejects it as well as 0.
        /// </summary>
        private int fIRIGbChannel = -1;

        // alarm support
        private bool fIrigbAlarmInhibit;
        private bool fMassStorageAlarmInhibit;

        // misc properties that are not user editable
        private int print_mag;
        private int init_qtrs;
        private int last_qtrs;
        private int flags;

        #region Public Properties

        // base properties ===========================================================
        public string station_name
        {
            get
            {
                return fStationName;
            }
            set
            {
                if (fStationName == value)
                {
                    return;
                }
                // The old value is recorded before the field is overwritten, so an undo restores
                // the previous name rather than the new one.
                PushUndoRedo(this, fStationName, "station_name");
                fStationName = value;
                // The parameterless Validate call that follows receives "station_name" through
                // CallerMemberName, so the station name checks run.
                OnPropertyChanged("station_name");
                // additional validation
                Validate();
            }
        }
        /// <summary>
        /// A blank or null name gives only the blank message; otherwise Invalid.Station_Name
        /// decides, and its message Invalid.Station is added, with null turned into an empty
        /// string.
        /// </summary>
        void ValidateStationName(ref List<string> errors)
        {
            if (String.IsNullOrEmpty(station_name))
            {
                errors.Add("Station name cannot be blank");
            }
            else
            {
                if (Invalid.Station_Name(station_name))
                {
                    errors.Add(Invalid.Station ?? "");
                }
            }
        }

        public string record_label 
        {
            get
            {
                return fRecordLabel;
            }
            set
            {
                if(fRecordLabel == value)
                {
                    return;
                }
                PushUndoRedo(this, fRecordLabel, "record_label");
                fRecordLabel = value;
                OnPropertyChanged("record_label");
                // additional validation
                Validate();
            }
        }
        /// <summary>
        /// Both checks are independent, so one label can add two messages. For example, a
        /// three-character label fails the length rule and may also fail Invalid.Tag.
        /// </summary>
        void ValidateRecordLabel(ref List<string> errors)
        {
            // data entry restriction
            if(record_label.Length != 4)
            {
                errors.Add("Record label must be four characters.");
            }
            // run time warnings
            if (Invalid.Tag(record_label))
            {
                errors.Add(Invalid.Record_Label ?? "");
            }
        }

        // analog center tab properties ==============================================
        private Dictionary<int, int> nDCMs = new Dictionary<int, int>{
                                { 16 , 1 },
                                { 32 , 2 },
                                { 48 , 4 },
                                { 64 , 4 },
                            };
        /// <summary>
        /// Maps the analog count to a DCM count: 16 to 1, 32 to 2, 48 to 4 and 64 to 4. The lookup
        /// throws KeyNotFoundException while nAnalogs is not one of these keys, as with its initial
        /// 0.
        /// </summary>
        public int number_of_DCMs { 
            get
            {
                return nDCMs[this.nAnalogs];
            }
        }
        public int number_of_analogs
        {
            get
            {
                return nAnalogs;
            }
            set
            {
                if (nAnalogs == value)
                {
                    return;
                }
                // Counts missing from the DCM table are ignored without an undo entry or
                // notification, so nAnalogs only ever moves between table keys.
                if(!nDCMs.ContainsKey(value)) { return; }
                PushUndoRedo(this, nAnalogs, "number_of_analogs");
                nAnalogs = value;
                OnPropertyChanged("number_of_analogs");
                // Digitals, DCM count and scan width are all computed from nAnalogs, so each gets
                // its own notification.
                OnPropertyChanged("number_of_digitals");
                OnPropertyChanged("number_of_DCMs");
                OnPropertyChanged("scan_width");
            }
        }
        public int number_of_digitals
        {
            get
            {
                // Each DCM brings 32 digital inputs. For example, 48 analogs give 4 DCMs and so
                // 128 digitals.
                return 32 * this.number_of_DCMs;
            }
        }
        public int dsp_speed
        {
            get
            {
                return fDspSpeed;
            }
            set
            {
                if(fDspSpeed == value)
                {
                    return;
                }
                PushUndoRedo(this, fDspSpeed, "dsp_speed");
                fDspSpeed = value;
                OnPropertyChanged("dsp_speed");
            }
        }
        public int scan_width
        {
            get
            {
                // Each DCM adds three scan slots to the analog count. For example, 48 analogs with
                // 4 DCMs give 48 + 12 = 60, and 16 analogs give 16 + 3 = 19.
                return this.number_of_analogs + this.number_of_DCMs * 3;
            }
        }
        public int bus_clock
        { 
            get
            {
                return fBusClk;
            }
            set
            {
                if(fBusClk == value)
                {
                    return;
                }
                PushUndoRedo(this, fBusClk, "bus_clock");
                fBusClk = value;
                OnPropertyChanged("bus_clock");
                // bus_scan_rate depends on the clock, so it is notified too. The sample clock
                // assignment below runs after fBusClk is stored, so it reads the new rate.
                OnPropertyChanged("bus_scan_rate");
                // sample clock updated here to make sure it isn't undone
                Memory.Properties.sample_clock = this.bus_scan_rate;
            }
        }
        /// <summary>
        /// The only hardware divisors the setter accepts: 60 to 130 in steps of 10.
        /// </summary>
        static public int[] HardwareDivisors { get; } = { 60, 70, 80, 90, 100, 110, 120, 130 };
        public int hardware_divisor
        {
            get
            {
                return fHardwareDiv;
            }
            set
            {
                if (fHardwareDiv == value)
                {
                    return;
                }
                // A divisor outside the list is dropped silently, leaving the stored value and the
                // undo history untouched.
                if (HardwareDivisors.Contains(value) == false)
                {
                    return;
                }
                PushUndoRedo(this, fHardwareDiv, "hardware_divisor");
                fHardwareDiv = value;
                OnPropertyChanged("hardware_divisor");
                OnPropertyChanged("bus_scan_rate");
                // sample clock updated here to make sure it isn't undone
                Memory.Properties.sample_clock = this.bus_scan_rate;
            }
        }
        public int software_divisor
        {
            get
            {
                return fSoftwareDiv;
            }
            set
            {
                // A request outside 1–255 is stored as the nearest limit.
                if (value < 1)
                {
                    value = 1;
                }
                else
                {
                    if (value > 255)
                    {
                        value = 255;
                    }
                }
                // The comparison runs after clamping. Setting 300 while 255 is stored changes
                // nothing and records no undo step, and setting 0 stores 1.
                if (fSoftwareDiv == value)
                {
                    return;
                }
                PushUndoRedo(this, fSoftwareDiv, "software_divisor");
                fSoftwareDiv = value;
                OnPropertyChanged("software_divisor");
                OnPropertyChanged("bus_scan_rate");
                // sample clock updated here to make sure it isn't undone
                Memory.Properties.sample_clock = this.bus_scan_rate;
            }
        }
        public int bus_scan_rate
        {
            get
            {
                // Clock divided by both divisors, rounded to the nearest integer by adding 0.5
                // before truncation. For example, 100000 / 80 / 3 = 416.67, and adding 0.5 gives
                // 417.17, which becomes 417.
                return (int)((double)bus_clock / (double)hardware_divisor / (double)software_divisor + 0.5);
            }
        }

        // enhancements tab properties ===============================================
        public bool has_SCM
        {
            get
            {
                return fHasSCM;
            }
            set
            {
                if (fHasSCM == value)
                {
                    return;
                }
                PushUndoRedo(this, fHasSCM, "has_SCM");
                fHasSCM = value;
                OnPropertyChanged("has_SCM");
            }
        }

        // CDC + PMU DDR support
        public Information.DDROption ddr
        {
            get
            {
                return fDDR;
            }
            set
            {
                // Rejects integers cast to DDROption that name no member, such as (DDROption)5,
                // before any undo entry is made.
                if (Enum.IsDefined(typeof(DDROption), (int)value) == false)
                {
                    return;
                }
                if (fDDR == value)
                {
                    return;
                }
                PushUndoRedo(this, fDDR, "ddr");
                fDDR = value;
                // has_CDC and has_PMU are views of ddr, so both are notified. Validate then gets
                // "irigb_input" explicitly, because the caller name "ddr" would match no check.
                OnPropertyChanged("ddr");
                OnPropertyChanged("has_CDC");
                OnPropertyChanged("has_PMU");
                // DDR on/off => made sure an input is selected (validation controls this)
                Validate("irigb_input");
            }

        }
        public bool has_CDC
        {
            get
            {
                return this.ddr == DDROption.CDC;
            }
            set
            {
                // Clearing this sets None whatever the current option is. With ddr at PMU, has_CDC
                // = false still turns PMU off.
                this.ddr = value ? DDROption.CDC : DDROption.None;
            }
        }
        public bool has_PMU
        {
            get
            {
                return this.ddr == DDROption.PMU;
            }
            set
            {
                // Same mapping as has_CDC: true selects PMU, and false sets None even when CDC was
                // selected.
                this.ddr = value ? DDROption.PMU : DDROption.None;
            }
        }
        
        public int irigb_channel
        {
            get
            {
                return fIRIGbChannel;
            }
            set
            {
                if (fIRIGbChannel == value)
                {
                    return;
                }
                // Unlike most setters here, this one records no undo entry. It raises its change
                // only under irigb_input, the text shown for the channel.
                fIRIGbChannel = value;
                OnPropertyChanged("irigb_input");
                // additional validation
                Validate("irigb_input");
            }
        }
        public string irigb_input
        {
            get
            {
                // Any positive channel is shown as "Channel n", for example "Channel 5". Both the
                // unset -1 and 0 show "None".
                return this.irigb_channel > 0 ? 
                    String.Format("Channel {0}", this.irigb_channel) :
                    "None";
            }
        }
        public int irigb_group
        {
            get
            {
                // Channels are grouped by 16: channels 1–16 are group 1 and 17–32 are group 2.
                // Integer division truncates toward zero, so -1 and 0 also give group 1.
                return 1 + ((irigb_channel - 1) / 16);
            }
        }
        public bool is_GroupInDDR
        {
            get
            {
                return fIsGroupInDDR;
            }
            set
            {
                if(fIsGroupInDDR == value)
                {
                    return;
                }
                // No undo entry and no property notification are made here; only the IRIG-B errors
                // are recomputed, because the DDR check depends on this flag.
                fIsGroupInDDR = value;
                // additional validation
                Validate("irigb_input");
            }
        }
        /// <summary>
        /// With DDR off, only a missing channel is an error. With CDC or PMU on, the group flag
        /// must also be set, so an unset channel with DDR on adds both messages.
        /// </summary>
        void ValidateIRIGB(ref List<string> errors)
        {
            if (this.irigb_channel <= 0)
            {
                errors.Add("An IRIG-B input is required. Select a signal on the Digital Inputs tab.");
            }

            if (this.has_CDC || this.has_PMU)
            {
                if ((this.irigb_channel <= 0) || (this.is_GroupInDDR == false))
                {
                    errors.Add("DDR/PMU requires the IRIG-B digital group. Select the group on the Digital Inputs tab.");
                }
            }
        }

        // IRIG support
        public bool irigb_inverted
        {
            get
            {
                return fIRIGbInverted;
            }
            set
            {
                if (fIRIGbInverted == value)
                {
                    return;
                }
                PushUndoRedo(this, fIRIGbInverted, "irigb_inverted");
                fIRIGbInverted = value;
                OnPropertyChanged("irigb_inverted");
                // irigb_polarity is text derived from this flag, so it is refreshed together with
                // it.
                OnPropertyChanged("irigb_polarity");
            }
        }
        public string irigb_polarity
        {
            get
            {
                return this.irigb_inverted ? "Inverted" : "Non-Inverted";
            }
        }

        // alarm support
        public bool irigb_alarm_inhibit
        {
            get
            {
                return fIrigbAlarmInhibit;
            }
            set
            {
                if (fIrigbAlarmInhibit == value)
                {
                    return;
                }
                PushUndoRedo(this, fIrigbAlarmInhibit, "irigb_alarm_inhibit");
                fIrigbAlarmInhibit = value;
                OnPropertyChanged("irigb_alarm_inhibit");
            }
        }
        public bool mass_storage_alarm_inhibit
        {
            get
            {
                return fMassStorageAlarmInhibit;
            }
            set
            {
                if (fMassStorageAlarmInhibit == value)
                {
                    return;
                }
                PushUndoRedo(this, fMassStorageAlarmInhibit, "mass_storage_alarm_inhibit");
                fMassStorageAlarmInhibit = value;
                OnPropertyChanged("mass_storage_alarm_inhibit");
            }
        }

        // misc properties that are not user editable
        public int print_magnification
        {
            // The raw values below are plain stores, with no change check, undo entry,
            // notification or validation.
            get
            {
                return print_mag;
            }
            set
            {
                print_mag = value;
            }
        }
        public int initial_time
        {
            get
            {
                return init_qtrs;
            }
            set
            {
                init_qtrs = value;
            }
        }
        public int last_time
        {
            get
            {
                return last_qtrs;
            }
            set
            {
                last_qtrs = value;
            }
        }
        public int options
        {
            get
            {
                return flags;
            }
            set
            {
                flags = value;
            }
        }
        #endregion

        #region Validation
        // additional validation
        void Validate([CallerMemberName] string propertyName = null)
        {
            // A fresh list is built on every call, so earlier messages for this property never
            // carry over.
            List<string> errors = new List<string>();

            // Only three names have checks. Any other name leaves the list empty, so calling
            // Validate for it clears whatever errors that name held.
            switch (propertyName)
            {
                case "station_name":
                    ValidateStationName(ref errors);
                    break;
                case "record_label":
                    ValidateRecordLabel(ref errors);
                    break;
                case "irigb_input":
                    ValidateIRIGB(ref errors);
                    break;

                default:
                    break;
            }

            // The old entry is dropped first and written back only when new errors exist, so a
            // corrected value ends with no entry for its name.
            if (dataErrors.ContainsKey(propertyName))
            {
                dataErrors.Remove(propertyName);
            }

            if (errors.Count > 0)
            {
                dataErrors[propertyName] = errors;
            }

            // Raised on every call, even when the error set did not change.
            OnPropertyErrorsChanged(propertyName);
        }
        #endregion
    }
}
