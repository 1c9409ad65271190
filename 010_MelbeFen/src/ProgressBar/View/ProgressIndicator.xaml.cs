using System.Windows;

namespace MelbeFen.ProgressBar.View
{
    /// <summary>
    /// Interaction logic for ProgressIndicator.xaml: the wait window of the main window.
    /// </summary>
    public partial class ProgressIndicator : Window
    {
        public ProgressIndicator()
        {
            InitializeComponent();
        }
    }
}
