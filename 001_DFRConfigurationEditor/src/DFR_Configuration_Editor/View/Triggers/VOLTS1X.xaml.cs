using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.View.Triggers
{
    /// <summary>
    /// Interaction logic for VOLTS1X.xaml
    /// </summary>
    public partial class VOLTS1X : UserControl
    {
        public VOLTS1X()
        {
            InitializeComponent();
        }
    }
}
