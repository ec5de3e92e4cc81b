using System;
using System.Windows.Input;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// An ICommand made of two delegates. With no CanExecuteDelegate the command can always run.
    /// CanExecute is asked again when OnCanExecuteChanged is called and whenever WPF suggests it.
    /// </summary>
    class SimpleCommand : ICommand
    {
        public Predicate<object> CanExecuteDelegate { get; set; }
        public Action<object> ExecuteDelegate { get; set; }

        private event EventHandler fCanExecuteChanged;
        public event EventHandler CanExecuteChanged
        {
            add { fCanExecuteChanged += value; CommandManager.RequerySuggested += value; }
            remove { fCanExecuteChanged -= value; CommandManager.RequerySuggested -= value; }
        }

        public bool CanExecute(object parameter)
        {
            return CanExecuteDelegate == null || CanExecuteDelegate(parameter);
        }

        public void Execute(object parameter)
        {
            ExecuteDelegate?.Invoke(parameter);
        }

        public void OnCanExecuteChanged()
        {
            fCanExecuteChanged?.Invoke(this, EventArgs.Empty);
        }
    }
}
