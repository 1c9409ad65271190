using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MelbeFen.ToolbarView.ViewModel;

namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Interaction logic for LogoSettingsView.xaml
    /// </summary>
    public partial class LogoSettingsView : Window
    {
        #region Constructors

        public LogoSettingsView(LogoSettingsViewModel logoSettingsViewModel)
        {
            InitializeComponent();
            this.DataContext = logoSettingsViewModel;
        }
        #endregion

        /// <summary>
        /// To handle the alignment  combobox item selection via Keyboard
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmbAlignment_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Enter selects the highlighted item in the open dropdown. This lets keyboard users
            // pick an alignment without leaving the list.
            if (e.Key == Key.Return)
            {
                var comboBox = sender as ComboBox;
                // OriginalSource is the ComboBoxItem under keyboard focus, and its DataContext is
                // the bound alignment item. If Enter comes from anything else, the result is null
                // and nothing changes.
                var item = (e.OriginalSource as ComboBoxItem)?.DataContext;
                if (item != null)
                {
                    comboBox.SelectedItem = item;
                }
            }
        }

        private void InsertLogoCheckBox_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// To block the Alt+L functionality 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Window_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // While Alt is held, WPF reports Key.System and puts the real key in SystemKey. It has
            // to be unwrapped before comparing it with L.
            Key actualkey = ((e.Key == Key.System) ? e.SystemKey : e.Key);
            // Only the right Alt key is checked, so left Alt+L still reaches the window.
            if (Keyboard.IsKeyDown(Key.RightAlt) && actualkey == Key.L)
            {
                e.Handled = true;
            }
        }
    }
}
