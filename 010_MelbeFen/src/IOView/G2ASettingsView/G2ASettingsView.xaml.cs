using GalaSoft.MvvmLight.Messaging;
using System.Windows;
using System.Windows.Controls;
using Utilities;

namespace MelbeFen.IOView.G2ASettingsView
{
    /// <summary>
    /// Interaction logic for G2ASettingsView.xaml
    /// </summary>
    public partial class G2ASettingsView : UserControl
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="G2ASettingsView"/> class.
        /// </summary>
        public G2ASettingsView()
        {
            // Registered with the message text itself as the token; the handler also checks the
            // text, so only a message equal to that token moves focus to the configure button.
            InitializeComponent();
            Messenger.Default.Register<string>(this, CommonUtilityData.G2ASettingsConfigButtonFocus, SetFocusOnConfigButton);
        }

        /// <summary>
        /// Sets the focus on configuration button.
        /// </summary>
        /// <param name="message">The message to set focus on config button.</param>
        private void SetFocusOnConfigButton(string message)
        {
            if (message == CommonUtilityData.G2ASettingsConfigButtonFocus)
            {
                // Focus can only be set after InitializeComponent has created the button, which
                // holds since registration happens after it.
                this.ConfigreButton.Focus();
            }
        }
    }
}
