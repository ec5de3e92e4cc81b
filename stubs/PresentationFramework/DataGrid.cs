// Stand-in: the two WPF DataGrid types that the editor's view-models hold in fields.
namespace System.Windows.Controls
{
    public struct DataGridCellInfo
    {
    }

    public enum DataGridSelectionMode
    {
        Single = 0,
        Extended = 1
    }
}
