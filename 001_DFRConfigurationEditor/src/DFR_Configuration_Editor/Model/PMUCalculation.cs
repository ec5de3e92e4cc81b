using System.Collections.Generic;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// A PMU output of an analog channel. The pass-through properties read from signal, so signal
    /// must be set before any of them is read.
    /// </summary>
    class PMUCalculation : BaseModel
    {
        public AnalogSignal signal { get; set; }
        public int calculation_id { get; set; }
        public int channel_number { get { return signal.channel_number; } }
        private string fDescription;
        public string description
        {
            get { return fDescription; }
            set { if (fDescription != value) { fDescription = value; OnPropertyChanged("description"); } }
        }
        public void ValidateDescription(List<string> dups)
        {
            List<string> messages = new List<string>();
            if (string.IsNullOrEmpty(description)) messages.Add("PMU Description cannot be blank");
            else
            {
                if (description.Length > 16) messages.Add("PMU Description cannot be more than 16 characters");
                if (Invalid.PMU_Name(description))
                    messages.Add(Invalid.PMU_Description ?? "");
                if (dups != null)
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
        private PMU.Calc fCalc;
        public PMU.Calc calc
        {
            get { return fCalc; }
            // Raises the change for "calculation", the name the views bind.
            set { if (fCalc != value) { fCalc = value; OnPropertyChanged("calculation"); } }
        }
        public string calculation
        {
            // Throws if calc has no entry in PMU.Calculations.
            get { return PMU.Calculations[calc]; }
            set { calc = PMU.GetCalc(value); }
        }
    }
}
