using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.View.Triggers
{
    /// <summary>
    /// Interaction logic for VOLTS1.xaml
    /// </summary>
    public partial class VOLTS1 : UserControl
    {
        public VOLTS1()
        {
            InitializeComponent();
        }
    }
}
