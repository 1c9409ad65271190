/*
 * A button behavior that, on click, opens a single-file dialog starting at OpenFolderPath and
 * filtered by FileExtension, then broadcasts the picked path through the MVVM Light messenger
 * under the MessageIdentifier token. The click handler is hooked in OnAttached and unhooked in
 * OnDetaching. Any exception in these steps or in the dialog is logged rather than thrown to the
 * UI. Cancelling the dialog sends nothing.
 */
using GalaSoft.MvvmLight.Messaging;
using Microsoft.Win32;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Utilities;

namespace MelbeFen.Behavior
{
    /// <summary>
    /// Clss to open file explorer dialog to select files.
    /// </summary>
    internal class OpenFileDialogBehavior : Behavior<Button>
    {
        #region PublicProperties

        public string OpenFolderPath
        {
            get { return (string)GetValue(OpenFolderPathProperty); }
            set { SetValue(OpenFolderPathProperty, value); }
        }

        /// <summary>
        /// Plain CLR property, so XAML can set it as a literal but cannot bind it. It is the token
        /// receivers must register with to get the selected path.
        /// </summary>
        public string MessageIdentifier { get; set; }

        public string FileExtension
        {
            get { return (string)GetValue(FileExtensionProperty); }
            set { SetValue(FileExtensionProperty, value); }
        }

        #endregion

        #region Dependecy properties

        /// <summary>
        /// Registered as dependency properties so OpenFolderPath and FileExtension can be bound.
        /// Both default to an empty string when nothing is set.
        /// </summary>
        public static readonly DependencyProperty OpenFolderPathProperty = DependencyProperty.Register(
            "OpenFolderPath",
            typeof(string),
            typeof(OpenFileDialogBehavior),
            new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty FileExtensionProperty = DependencyProperty.Register("FileExtension",
            typeof(string),
            typeof(OpenFileDialogBehavior),
            new PropertyMetadata(string.Empty));

        #endregion

        #region overrides

        /// <summary>
        /// Overrides OnAttached event
        /// </summary>
        protected override void OnAttached()
        {
            try
            {
                base.OnAttached();
                this.AssociatedObject.Click += AssociatedObject_Click;
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Overrides OnDetaching to remove the event
        /// </summary>
        protected override void OnDetaching()
        {
            try
            {
                this.AssociatedObject.Click -= AssociatedObject_Click;
                base.OnDetaching();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        #endregion

        #region EventHandler

        /// <summary>
        /// Event Handler of Assocoated Object click event
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void AssociatedObject_Click(object sender, RoutedEventArgs e)
        {
            // The dialog is shown, and the chosen file is sent under MessageIdentifier.
            try
            {
                // RestoreDirectory puts the process working directory back after the dialog
                // closes. The filter comes straight from FileExtension, so it must follow the
                // "Description|pattern" form; otherwise setting Filter throws, and the exception
                // is logged with no dialog shown.
                OpenFileDialog fileDialog = new OpenFileDialog
                {
                    RestoreDirectory = true,
                    InitialDirectory = OpenFolderPath,
                    Title = Properties.Resources.OpenFileDialogTitle,
                    Filter = FileExtension,
                    Multiselect = false,
                };
                if (fileDialog.ShowDialog() == true)
                {
                    // The second NotificationMessage argument is an empty notification text. Only
                    // the wrapped OpenFolderMessage carries the path.
                    Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(new OpenFolderMessage(fileDialog.FileName), string.Empty), this.MessageIdentifier);
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }

        }

        #endregion
    }
}
