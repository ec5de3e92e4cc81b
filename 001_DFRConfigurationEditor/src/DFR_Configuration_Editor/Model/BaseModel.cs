using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    /// <summary>
    /// Base of the models: change notification for the bound properties, and the errors each
    /// model's checks store in dataErrors under the name of the property they belong to.
    /// </summary>
    class BaseModel : INotifyPropertyChanged, INotifyDataErrorInfo
    {
        /// <summary>
        /// Error messages by property name. A property with no entry has no errors.
        /// </summary>
        protected Dictionary<string, List<string>> dataErrors = new Dictionary<string, List<string>>();

        public event PropertyChangedEventHandler PropertyChanged;
        public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

        protected void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        protected void OnPropertyErrorsChanged(string propertyName)
        {
            ErrorsChanged?.Invoke(this, new DataErrorsChangedEventArgs(propertyName));
        }

        public bool HasErrors
        {
            get { return dataErrors.Count > 0; }
        }

        /// <summary>
        /// The errors of one property, or of the whole model for an empty name.
        /// </summary>
        public IEnumerable GetErrors(string propertyName)
        {
            if (string.IsNullOrEmpty(propertyName))
                return dataErrors.Values.SelectMany(x => x).ToList();
            List<string> errors;
            return dataErrors.TryGetValue(propertyName, out errors) ? errors : null;
        }
    }
}
