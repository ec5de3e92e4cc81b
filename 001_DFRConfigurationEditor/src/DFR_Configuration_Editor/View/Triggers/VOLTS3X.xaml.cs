using System.Windows;
using System.Windows.Controls;

namespace DFR_Configuration_Editor.View.Triggers
{
    /// <summary>
    /// Interaction logic for VOLTS3X.xaml
    /// </summary>
    public partial class VOLTS3X : UserControl
    {
        public VOLTS3X()
        {
            InitializeComponent();
        }
    }
}
