/*
 * Shows the status log window. The supplied view model is set as DataContext before
 * InitializeComponent builds the XAML content.
 */
using System.Windows;
using System.Windows.Controls;
using MelbeFen.ToolbarView.ViewModel;

namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Interaction logic for StatusLog.xaml
    /// </summary>
    public partial class StatusLog : Window
    {
        public StatusLog(StatusLogViewModel vm)
        {
            this.DataContext = vm;
            InitializeComponent();
        }
    }
}
