/*
 * WPF window code-behind that adds no logic beyond loading its XAML-defined content.
 */
using System.ComponentModel;
using System.Windows;

namespace MelbeFen.CommunicateWithGOT.View {
    /// <summary>
    /// Interaction logic for ProgressIndicatorCWG.xaml
    /// </summary>
    public partial class ProgressIndicatorCWG : Window {

        public ProgressIndicatorCWG() {
            InitializeComponent();
        }

        /// <summary>
        /// Leaves e.Cancel untouched, so any close it handles goes ahead.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e) {
        }

    }
}
