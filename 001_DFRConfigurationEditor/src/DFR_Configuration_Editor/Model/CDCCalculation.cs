/*
 * Represents one CDC calculation entry built on an AnalogSignal, passing the signal's channel,
 * label, type, phase, group and pair through as read-only properties. It keeps its own description
 * and calculation choice, and setting either raises a change notification. ValidateDescription
 * rebuilds the description's error list and raises an errors-changed notification.
 */
using System.Collections.Generic;

namespace DFR_Configuration_Editor.Model
{
    class CDCCalculation : BaseModel
    {
        public AnalogSignal signal { get; set; }
        public int calculation_id { get; set; }
        /// <summary>
        /// This and the other pass-through getters read from signal, so signal must be set first.
        /// </summary>
        public int channel_number { get { return signal.channel_number; } }
        private string fDescription;
        public string description
        {
            get { return fDescription; }
            set { if (fDescription != value) { fDescription = value; OnPropertyChanged("description"); } }
        }
        /// <summary>
        /// dups holds duplicate messages supplied by the caller; they are added only when the
        /// description is non-blank.
        /// </summary>
        public void ValidateDescription(List<string> dups)
        {
            List<string> messages = new List<string>();
            if (string.IsNullOrEmpty(description)) messages.Add("CDC Description cannot be blank");
            else
            {
                if (description.Length > 16) messages.Add("CDC Description cannot be more than 16 characters");
               if( Invalid.CDC_Name(description)) 
                    messages.Add(Invalid.CDC_Description ?? "");
                if(dups != null)
                    messages.AddRange(dups);
            }
            while (dataErrors.ContainsKey("description")) dataErrors.Remove("description");
            if (messages.Count > 0) dataErrors["description"] = messages;
            OnPropertyErrorsChanged("description");
        }
        public string graph_label { get { return signal.graph_label; } }
        public string signal_type { get { return signal.signal_type; } }
        public char phase { get { return signal.phase; } }
        public int signal_group { get { return signal.group; } }
        public int iv_pair { get { return signal.iv_pair; } }
        private CDC.Calc fCalc;
        public CDC.Calc calc
        {
            get { return fCalc; }
            // Raises "calculation" rather than "calc", so views bound to the string property
            // refresh.
            set { if (fCalc != value) { fCalc = value; OnPropertyChanged("calculation"); } }
        }
        public string calculation
        {
            get { return CDC.Calculations[calc]; }
            // Setting the name goes through calc, which raises the notification.
            set { calc = CDC.GetCalc(value); }
        }
    }
}
