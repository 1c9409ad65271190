using System.Windows.Controls;

namespace MelbeFen.IOView.OutputView
{
    /// <summary>
    /// Interaction logic for OutputView.xaml: the output folder row and the Convert button of the
    /// main window.
    /// </summary>
    public partial class OutputView : UserControl
    {
        public OutputView()
        {
            InitializeComponent();
        }
    }
}
