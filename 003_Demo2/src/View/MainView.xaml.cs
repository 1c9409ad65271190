using System.Windows;

namespace Demo2.View
{
    /// <summary>
    /// The main window; its view model is MainViewModel.
    /// </summary>
    public partial class MainView : Window
    {
        public MainView()
        {
            InitializeComponent();
        }
    }
}
