using System.Windows;

namespace Demo1.View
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
