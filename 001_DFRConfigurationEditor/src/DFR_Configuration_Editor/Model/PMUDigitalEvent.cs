/*
 * Holds one digital group's PMU output: an event id, the group's number and label read through
 * digital_group, and a description. ValidateDescription checks the description, stores any
 * messages under "description" in dataErrors and raises the errors change, so bound views show the
 * new result.
 */
using System.Collections.Generic;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// A digital group sent out by the PMU program. group_number and graph_label are the group's
    /// own, so digital_group must be set before they are read.
    /// </summary>
    class PMUDigitalEvent : BaseModel
    {
        public DigitalGroup digital_group { get; set; }
        public int event_id { get; set; }
        public int group_number { get { return digital_group.group_number; } }
        public string graph_label { get { return digital_group.graph_label; } }
        private string fDescription;
        public string description
        {
            get { return fDescription; }
            set { if (fDescription != value) { fDescription = value; OnPropertyChanged("description"); } }
        }
        public void ValidateDescription(List<string> dups)
        {
            List<string> messages = new List<string>();
            // A blank description reports only that it is blank; the length, Invalid.PMU_Name and
            // duplicate checks run only on a non-blank one.
            if (string.IsNullOrEmpty(description)) messages.Add("PMU Description cannot be blank");
            else
            {
                if (description.Length > 16) messages.Add("PMU Description cannot be more than 16 characters");
                if (Invalid.PMU_Name(description))
                    messages.Add(Invalid.PMU_Description ?? "");
                // dups holds ready-made messages from the caller and is appended as is; null adds
                // nothing.
                if (dups != null)
                    messages.AddRange(dups);
            }
            while (dataErrors.ContainsKey("description")) dataErrors.Remove("description");
            // An empty list stores no entry, so a valid description clears the errors it had
            // before.
            if (messages.Count > 0) dataErrors["description"] = messages;
            OnPropertyErrorsChanged("description");
        }
    }
}
