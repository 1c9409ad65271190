using System.Windows.Controls;

namespace MelbeFen.StatusView.View
{
    /// <summary>
    /// Interaction logic for StatusView.xaml: the Information, Error and PDF report lists of the
    /// main window and the button that saves them.
    /// </summary>
    public partial class StatusView : UserControl
    {
        public StatusView()
        {
            InitializeComponent();
        }
    }
}
