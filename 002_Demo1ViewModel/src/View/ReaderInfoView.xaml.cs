using System.Windows;

namespace Demo1.View
{
    /// <summary>
    /// Reader information dialog; its view model is ReaderInfoViewModel.
    /// </summary>
    public partial class ReaderInfoView : Window
    {
        public ReaderInfoView()
        {
            InitializeComponent();
        }
    }
}
