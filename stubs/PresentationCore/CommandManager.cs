// Stand-in: WPF's CommandManager. RequerySuggested is a plain event (WPF holds its handlers weakly
// and raises it when input may have changed what the commands can do); InvalidateRequerySuggested
// raises it at once, where WPF raises it later on the dispatcher.
namespace System.Windows.Input
{
    public sealed class CommandManager
    {
        public static event EventHandler RequerySuggested;

        public static void InvalidateRequerySuggested()
        {
            RequerySuggested?.Invoke(null, EventArgs.Empty);
        }
    }
}
