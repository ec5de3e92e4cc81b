// Stand-in: the WPF controls that the editor's view-models and dialogs hold in fields.
namespace System.Windows.Controls
{
    public struct DataGridCellInfo
    {
    }

    public class DataGridColumn
    {
    }

    public enum DataGridSelectionMode
    {
        Single = 0,
        Extended = 1
    }
}
