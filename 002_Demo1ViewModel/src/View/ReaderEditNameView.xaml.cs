using System.Windows;

namespace Demo1.View
{
    /// <summary>
    /// Rename dialog; its view model is ReaderEditNameViewModel.
    /// </summary>
    public partial class ReaderEditNameView : Window
    {
        public ReaderEditNameView()
        {
            InitializeComponent();
        }
    }
}
