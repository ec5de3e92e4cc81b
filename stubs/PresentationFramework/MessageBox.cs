// Stand-in: WPF's MessageBox, with the values of the real enums. Show shows nothing: it records the
// text in Shown and answers what the test put in Answer.
using System.Collections.Generic;

namespace System.Windows
{
    public static class MessageBox
    {
        public static List<string> Shown = new List<string>();
        public static MessageBoxResult Answer;

        public static MessageBoxResult Show(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon)
        {
            Shown.Add(messageBoxText);
            return Answer;
        }

        public static MessageBoxResult Show(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon, MessageBoxResult defaultResult)
        {
            return Show(messageBoxText, caption, button, icon);
        }
    }

    public enum MessageBoxButton
    {
        OK = 0,
        OKCancel = 1,
        YesNoCancel = 3,
        YesNo = 4
    }

    public enum MessageBoxImage
    {
        Hand = 16,
        Error = 16,
        Question = 32,
        Exclamation = 48,
        Warning = 48,
        Information = 64
    }

    public enum MessageBoxResult
    {
        None = 0,
        OK = 1,
        Cancel = 2,
        Yes = 6,
        No = 7
    }
}
