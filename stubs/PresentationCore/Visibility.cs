// Stand-in: WPF's System.Windows.Visibility, with the values of the real enum.
namespace System.Windows
{
    public enum Visibility
    {
        Visible = 0,
        Hidden = 1,
        Collapsed = 2
    }
}
