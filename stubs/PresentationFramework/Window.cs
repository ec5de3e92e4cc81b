// Stand-in: WPF's Window and Application. Application.LoadComponent loads no XAML, so a window's
// named elements stay null; ShowDialog shows nothing and answers false.
namespace System.Windows
{
    public class FrameworkElement
    {
        public object DataContext { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
    }

    public class Window : FrameworkElement
    {
        public string Title { get; set; }
        public double Top { get; set; }
        public double Left { get; set; }

        public bool? ShowDialog()
        {
            return false;
        }
    }

    public class Application
    {
        public static void LoadComponent(object component, Uri resourceLocator)
        {
        }
    }
}

namespace System.Windows.Controls
{
    public class TabControl
    {
    }

    public class MenuItem
    {
    }

    public class ScrollViewer
    {
    }
}

namespace System.Windows.Documents
{
    public class FlowDocument
    {
    }

    public class Paragraph
    {
    }

    public class Table
    {
    }
}
