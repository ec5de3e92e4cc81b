using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.View.Triggers
{
    /// <summary>
    /// Interaction logic for VOLTS3.xaml
    /// </summary>
    public partial class VOLTS3 : UserControl
    {
        public VOLTS3()
        {
            InitializeComponent();
        }
    }
}
