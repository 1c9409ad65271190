using System.Windows;

namespace MelbeFen.ProgressBar.View
{
    /// <summary>
    /// Interaction logic for ProgressBarView.xaml: the progress window of a conversion.
    /// </summary>
    public partial class ProgressBarView : Window
    {
        public ProgressBarView()
        {
            InitializeComponent();
        }
    }
}
