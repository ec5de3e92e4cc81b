using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// Base of the view models: raises PropertyChanged for the bound properties, and ErrorsChanged
    /// when a view model asks its bindings to look at a property's errors again.
    /// </summary>
    class BindableBase : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

        protected void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        protected void NotifyErrorsChanged(string propertyName)
        {
            ErrorsChanged?.Invoke(this, new DataErrorsChangedEventArgs(propertyName));
        }
    }
}
