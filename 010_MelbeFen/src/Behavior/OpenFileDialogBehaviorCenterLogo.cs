/*
 * Lets a button open a single-file image picker for the center logo, starting in the folder held
 * by OpenFolderCenterPath, and passes the chosen path on through MVVM Light's default messenger. A
 * click runs the dialog and refuses an empty or over-long path. Only when the image filter
 * resource equals one of two known selection strings does it ask a shared helper about the file,
 * refusing it if the helper reports it corrupted. OnAttached hooks the Click handler and
 * OnDetaching unhooks it; each of the three catches and logs exceptions instead of letting them
 * reach the caller.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Logger;
using Microsoft.Win32;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using Utiities;
using Utilities;

namespace MelbeFen.Behavior
{
    internal class OpenFileDialogBehaviorCenterLogo : Behavior<Button>
    {
        /// <summary>
        /// Dependency property with an empty-string default, so unless a binding supplies a folder
        /// the dialog gets an empty InitialDirectory and picks its own starting folder.
        /// </summary>
        public static readonly DependencyProperty OpenFolderPathPropertyCenterLogo = DependencyProperty.Register("OpenFolderCenterPath", typeof(string), typeof(MelbeFen.Behavior.OpenFileDialogBehaviorCenterLogo), new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty ImageFilePropertyCenterLogo = DependencyProperty.Register("ImageFile", typeof(string), typeof(MelbeFen.Behavior.OpenFileDialogBehaviorCenterLogo), new PropertyMetadata(string.Empty));

        /// <summary>
        /// Gets sets the initial folder path
        /// </summary>
        public string OpenFolderCenterPath
        {
            get
            {
                return (string)GetValue(OpenFolderPathPropertyCenterLogo);
            }
            set
            {
                SetValue(OpenFolderPathPropertyCenterLogo, value);
            }
        }

        /// <summary>
        /// Passed as the messenger token on send, so only recipients registered for the same token
        /// receive the selected path.
        /// </summary>
        public string MessageIdentifierCenterLogo { get; set; }

        /// <summary>
        /// Get set Image File path
        /// </summary>
        public string ImageFileC
        {
            get
            {
                return (string)GetValue(ImageFilePropertyCenterLogo);
            }

            set
            {
                SetValue(ImageFilePropertyCenterLogo, value);
            }
        }

        /// <summary>
        /// Method called after attachment of behavior for setting Click event
        /// </summary>
        protected override void OnAttached()
        {
            try
            {
                base.OnAttached();
                // Subscribes the click handler on attachment; OnDetaching removes the same
                // delegate, so a detached behavior no longer opens the dialog.
                this.AssociatedObject.Click += this.AssociatedObject_Click;
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Method called after detachment of behavior for disposing Click event
        /// </summary>
        protected override void OnDetaching()
        {
            try
            {
                AssociatedObject.Click -= this.AssociatedObject_Click;
                base.OnDetaching();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Event handler for the click event of the associated button
        /// </summary>
        /// <param name="sender">Object that rasied this event</param>
        /// <param name="e">Event data for the event</param>
        private void AssociatedObject_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // RestoreDirectory puts the process's current directory back after the dialog
                // closes, and Multiselect false means FileName holds exactly one path; the Filter
                // string is also compared further down.
                OpenFileDialog openFolderDialog = new OpenFileDialog()
                {
                    RestoreDirectory = true,
                    InitialDirectory = this.OpenFolderCenterPath,
                    Title = Properties.Resources.OpenFileDialogTitle,
                    Filter = Properties.Resources.ImageFile,
                    Multiselect = false
                };

                // ShowDialog returns a nullable bool; only true, meaning a file was accepted, goes
                // on, while false or null from cancelling does nothing.
                bool? returnValue = openFolderDialog.ShowDialog();
                if (returnValue == true)
                {
                    // A zero-length name or one longer than CommonUtilityData.MaxFilePathLength
                    // gets the path-too-long message; a path of exactly MaxFilePathLength
                    // characters passes.
                    if (openFolderDialog.FileName.Length == 0 || openFolderDialog.FileName.Length > CommonUtilityData.MaxFilePathLength)
                    {
                        MessageBox.Show(Properties.Resources.LogoFilePathLong_ErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    }
                    else
                    {
                        // The path is checked and sent only when the filter resource matches the
                        // English or the Japanese selection string; for any other filter value the
                        // click ends with no message and nothing sent.
                        if (Properties.Resources.ImageFile == CommonUtilityData.ImageSelectionEn || Properties.Resources.ImageFile == CommonUtilityData.ImageSelectionJp)
                        {
                            // GetExtension keeps the leading dot, so C:\img\logo.png passes ".png"
                            // together with the full path; only the ImageFileCorrupted result
                            // blocks the send, and every other return value lets the path through.
                            if (CommonUtilityFunctions.IsLogoExtentionCorrect(System.IO.Path.GetExtension(openFolderDialog.FileName), openFolderDialog.FileName) == (int)ErrMessageTypes.ImageFileCorrupted)
                                MessageBox.Show(Properties.Resources.InvalidCorruptedLogo, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                            else
                                Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(new OpenFolderMessage(openFolderDialog.FileName), string.Empty), MessageIdentifierCenterLogo);
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                // Any exception from the dialog, the helper or the messenger lands here, is
                // logged, and the click simply has no effect.
                Logger.Logger.Log(ex);
            }

        }
    }
}
