// Stand-in: WPF's Microsoft.Win32 file dialogs. ShowDialog shows nothing: it answers with the file
// name the test put in Answer (null: the user cancelled).
namespace Microsoft.Win32
{
    public abstract class CommonDialog
    {
        public static string Answer;

        public bool? ShowDialog()
        {
            return RunDialog();
        }

        protected abstract bool RunDialog();
    }

    public abstract class FileDialog : CommonDialog
    {
        public string FileName { get; set; } = "";
        public string Filter { get; set; }
        public string SafeFileName => System.IO.Path.GetFileName(FileName);

        protected override bool RunDialog()
        {
            if (Answer != null) FileName = Answer;
            return Answer != null;
        }
    }

    public sealed class OpenFileDialog : FileDialog
    {
    }

    public sealed class SaveFileDialog : FileDialog
    {
        public bool OverwritePrompt { get; set; }
    }
}
