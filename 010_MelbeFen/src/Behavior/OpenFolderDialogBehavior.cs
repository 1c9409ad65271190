/*
 * A button behavior that opens the Windows Forms folder browser at OpenFolderPath, without a
 * new-folder button, and sends the chosen folder through the MVVM Light messenger under
 * MessageIdentifier. A chosen folder must be no longer than MaxFolderPathLength and must allow its
 * files to be listed. Otherwise, a message box explains the rejection and nothing is sent.
 * Exceptions during the click are logged.
 */
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Utilities;
using WinForms = System.Windows.Forms;

namespace MelbeFen.Behavior
{
    /// <summary>
    /// Clss to open file explorer dialog to select folder.
    /// </summary>
    internal class OpenFolderDialogBehavior : Behavior<Button>
    {
        #region PublicProperties

        /// <summary>
        /// Token that receivers register with. As a plain property, it can be set in XAML but not
        /// bound.
        /// </summary>
        public string MessageIdentifier { get; set; }

        public string OpenFolderPath
        {
            get { return (string)GetValue(OpenFolderPathProperty); }
            set { SetValue(OpenFolderPathProperty, value); }
        }

        #endregion PublicProperties

        #region Dependecy properties

        public static readonly DependencyProperty OpenFolderPathProperty = DependencyProperty.Register(
            "OpenFolderPath",
            typeof(string),
            typeof(OpenFolderDialogBehavior),
            new PropertyMetadata(string.Empty));

        #endregion Dependecy properties

        #region overrides

        /// <summary>
        /// Overrides OnAttached event
        /// </summary>
        protected override void OnAttached()
        {
            base.OnAttached();
            this.AssociatedObject.Click += AssociatedObject_Click;
        }

        /// <summary>
        /// Read access is tested by listing the folder's files. Success returns true, and
        /// UnauthorizedAccessException or IOException returns false. Any other exception leaves the
        /// method and is logged by the click handler, with no message box.
        /// </summary>
        internal bool UserHadReadAccess(string folderPath)
        {
            try
            {
                // The returned array is discarded; only whether the call throws matters.
                Directory.GetFiles(folderPath);
                return true;
            }
            catch (UnauthorizedAccessException)
            {
                return false;
            }
            catch (IOException)
            {
                return false;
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

        /// <summary>
        /// Event Handler of Assocoated Object click event
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void AssociatedObject_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // SelectedPath seeds the browser with the bound folder, and ShowNewFolderButton
                // set to false hides the button for creating folders.
                WinForms.FolderBrowserDialog dialog = new WinForms.FolderBrowserDialog
                {
                    Description = Properties.Resources.FolderBrowserDescription,
                    SelectedPath = OpenFolderPath,
                    ShowNewFolderButton = false,
                };

                if (dialog.ShowDialog() == WinForms.DialogResult.OK)
                {
                    // The length test comes first, so an overlong path is refused before the disk
                    // is touched. A path exactly at the limit goes on to the access check.
                    if (dialog.SelectedPath.Length > CommonUtilityData.MaxFolderPathLength)
                    {
                        MessageBox.Show(Properties.Resources.InputPathLong_ErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    }
                    else if (UserHadReadAccess(dialog.SelectedPath))
                    {
                        var openFolderMessage = new OpenFolderMessage(dialog.SelectedPath);
                        Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(openFolderMessage, string.Empty), this.MessageIdentifier);

                    }
                    else
                    {
                        // The AccessDenied resource is a format string whose first placeholder
                        // receives the rejected folder path.
                        MessageBox.Show(string.Format(Properties.Resources.AccessDenied, dialog.SelectedPath), Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        #endregion EventHandler
    }
}
