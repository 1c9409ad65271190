using System;
using System.IO;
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
    /// <summary>
    /// Button behaviour that opens a project file picker and sends the chosen path by message.
    /// </summary>
    internal class OpenFileDialogBehaviorGTXSProjectFile : Behavior<Button>
    {
        public static readonly DependencyProperty OpenFolderPathProperty = DependencyProperty.Register("OpenFolderPath", typeof(string), typeof(MelbeFen.Behavior.OpenFileDialogBehaviorGTXSProjectFile), new PropertyMetadata(string.Empty));

        /// <summary>
        /// Gets sets the initial folder path
        /// </summary>
        public string OpenFolderPath
        {
            get
            {
                return (string)GetValue(OpenFolderPathProperty);
            }
            set
            {
                SetValue(OpenFolderPathProperty, value);
            }
        }

        public string MessageIdentifier { get; set; }

        /// <summary>
        /// Method called after attachment of behavior for setting Click event
        /// </summary>
        protected override void OnAttached()
        {
            // Unlike the logo behaviours, a failure here is not caught and reaches the caller.
            base.OnAttached();
            this.AssociatedObject.Click += this.AssociatedObject_Click;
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
            // The click handler has no catch, so a dialog or messaging failure propagates to the
            // button.
            string initialFolderPath = this.OpenFolderPath;
            // Falls back to My Documents when the stored folder does not exist, including when it
            // is empty.
            if (!Directory.Exists(this.OpenFolderPath))
                initialFolderPath = CommonUtilityData.MyDocumentPath;
            OpenFileDialog openFolderDialog = new OpenFileDialog()
            {
                Title = Properties.Resources.SelectGTXSFile,
                Filter = Properties.Resources.GTXSFile,
                InitialDirectory = initialFolderPath
            };

            // Display OpenFileDialog by calling ShowDialog method
            bool? returnValue = openFolderDialog.ShowDialog();

            if (returnValue == true)
            {
                // The dialog's path must be non-empty and within MaxFilePathLength before it is
                // sent.
                if (openFolderDialog.FileName.Length == 0 || openFolderDialog.FileName.Length > CommonUtilityData.MaxFilePathLength)
                {
                    MessageBox.Show(Properties.Resources.GTXSFilePathLong_ErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                }
                else
                    Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(new OpenFolderMessage(openFolderDialog.FileName), string.Empty), MessageIdentifier);
            }
        }
    }
}
