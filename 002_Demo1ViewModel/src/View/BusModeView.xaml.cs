using System.Windows;

namespace Demo1.View
{
    /// <summary>
    /// Bus mode dialog; its view model is BusModeViewModel.
    /// </summary>
    public partial class BusModeView : Window
    {
        public BusModeView()
        {
            InitializeComponent();
        }
    }
}
