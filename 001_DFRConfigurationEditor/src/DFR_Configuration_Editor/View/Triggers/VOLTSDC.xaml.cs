using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.View.Triggers
{
    /// <summary>
    /// Interaction logic for VOLTSDC.xaml
    /// </summary>
    public partial class VOLTSDC : UserControl
    {
        public VOLTSDC()
        {
            InitializeComponent();
        }
    }
}
