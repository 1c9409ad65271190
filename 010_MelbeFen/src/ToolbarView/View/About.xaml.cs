/*
 * Opens the about window, and its XAML bindings resolve against the AboutViewModel passed in.
 */
using System.Windows;
using System.Windows.Controls;
namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Interaction logic for About.xaml
    /// </summary>
    public partial class About : Window
    {
        public About(AboutViewModel AboutViewModel)
        {
            InitializeComponent();
            // Setting DataContext after InitializeComponent gives the loaded bindings their
            // source.
            this.DataContext = AboutViewModel;
        }
    }
}
