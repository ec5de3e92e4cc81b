using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// One digital input of a group. normalState and eventType are the values; normal_state and
    /// event_type are the same values as the text the configuration file stores.
    /// </summary>
    class DigitalSignal : UndoableBaseModel
    {
        public int channel_number { get; set; }

        /// <summary>
        /// The group whose word holds this input.
        /// </summary>
        public DigitalGroup digital_group { get; set; }

        private string fIdentifier;
        public string identifier
        {
            get => fIdentifier;
            set
            {
                if (fIdentifier == value) return;
                PushUndoRedo(this, fIdentifier);
                fIdentifier = value;
                OnPropertyChanged();
            }
        }

        private void ValidateIdentifier(List<string> dups, ref List<string> errors)
        {
            if (String.IsNullOrEmpty(identifier)) { errors.Add("Description cannot be blank"); return; }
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
            if (String.IsNullOrEmpty(graph_label)) { errors.Add("Graph Label cannot be blank"); return; }
            else if (Invalid.Signal_Name(graph_label)) errors.Add("Graph " + Invalid.Label);

            if (dups != null)
                errors.AddRange(dups);
        }

        private Digital.NormalState fNormalState;
        public Digital.NormalState normalState
        {
            get => fNormalState;
            set
            {
                if (fNormalState == value) return;
                PushUndoRedo(this, fNormalState);
                fNormalState = value;
                OnPropertyChanged();
                OnPropertyChanged(nameof(normal_state));
            }
        }

        public string normal_state
        {
            get { return Digital.NormalStates[fNormalState]; }
            set { normalState = Digital.GetNormalState(value); }
        }

        private Digital.EventType fEventType;
        public Digital.EventType eventType
        {
            get => fEventType;
            set
            {
                if (fEventType == value) return;
                PushUndoRedo(this, fEventType);
                fEventType = value;
                OnPropertyChanged();
                OnPropertyChanged(nameof(event_type));
            }
        }

        public string event_type
        {
            get { return Digital.EventTypes[fEventType]; }
            set { eventType = Digital.GetEventType(value); }
        }

        /// <summary>
        /// Whether this input is the recorder's IRIG-B input. Setting it moves the IRIG-B input
        /// here; clearing it on the IRIG-B input leaves the recorder without one. Not undoable,
        /// like Information.irigb_channel.
        /// </summary>
        public bool is_irigb
        {
            get { return Information.Properties.irigb_channel == channel_number; }
            set
            {
                if (is_irigb == value) return;
                Information.Properties.irigb_channel = value ? channel_number : 0;
                OnPropertyChanged();
            }
        }

        /// <summary>
        /// Announces is_irigb again after the IRIG-B input moved to another signal.
        /// </summary>
        public void RefreshIRIGB()
        {
            OnPropertyChanged(nameof(is_irigb));
        }

        /// <summary>
        /// Only identifier and graph_label have checks; dup_errors is a List&lt;string&gt; or
        /// null.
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

            if (dataErrors.ContainsKey(propertyName)) dataErrors.Remove(propertyName);
            if (errors.Count > 0) dataErrors[propertyName] = errors;
            OnPropertyErrorsChanged(propertyName);
        }
    }
}
