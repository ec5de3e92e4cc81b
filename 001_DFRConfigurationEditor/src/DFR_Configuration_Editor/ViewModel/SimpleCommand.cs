using System;
using System.Windows.Input;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// An ICommand made of two delegates. With no CanExecuteDelegate the command can always run.
    /// CanExecute is asked again only when OnCanExecuteChanged is called.
    /// </summary>
    class SimpleCommand : ICommand
    {
        public Predicate<object> CanExecuteDelegate { get; set; }
        public Action<object> ExecuteDelegate { get; set; }

        public event EventHandler CanExecuteChanged;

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
            CanExecuteChanged?.Invoke(this, EventArgs.Empty);
        }
    }
}
