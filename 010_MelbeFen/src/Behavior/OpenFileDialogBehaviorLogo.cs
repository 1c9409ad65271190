/*
 * A button behavior that lets the user pick an image file for a logo, checks its path length and
 * image content, and only then sends the path through the MVVM Light messenger under
 * MessageIdentifier. The filter text comes from resources rather than a bound property, and the
 * same resource string decides whether the image check runs at all. Failed checks show a message
 * box and send nothing, so receivers get no message for that pick. Exceptions anywhere in the flow
 * are logged.
 */
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using Microsoft.Win32;
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Utilities;
using Utiities;

namespace MelbeFen.Behavior
{
    /// <summary>
    /// Clss to open file explorer dialog to select Image file of Logo.
    /// </summary>
    internal class OpenFileDialogBehaviorLogo : Behavior<Button>
    {
        #region PublicProperties

        public string OpenFolderLeftPath
        {
            get { return (string)GetValue(OpenFolderPathProperty); }
            set { SetValue(OpenFolderPathProperty, value); }
        }

        /// <summary>
        /// Token that receivers register with. As a plain property, it can be set in XAML but not
        /// bound.
        /// </summary>
        public string MessageIdentifier { get; set; }

        public string ImageFile
        {
            get { return (string)GetValue(ImageFileProperty); }
            set { SetValue(ImageFileProperty, value); }
        }

        #endregion PublicProperties

        #region Dependecy properties

        /// <summary>
        /// The field is named OpenFolderPathProperty but registers the name OpenFolderLeftPath,
        /// which the getter and setter above read and write.
        /// </summary>
        public static readonly DependencyProperty OpenFolderPathProperty = DependencyProperty.Register(
            "OpenFolderLeftPath",
            typeof(string),
            typeof(OpenFileDialogBehaviorLogo),
            new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty ImageFileProperty = DependencyProperty.Register(
           "ImageFile",
           typeof(string),
           typeof(OpenFileDialogBehaviorLogo),
           new PropertyMetadata(string.Empty));

        #endregion Dependecy properties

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

        #endregion overrides

        #region EventHandler

        /// <summary>
        /// Event Handler of Assocoated Object click event
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void AssociatedObject_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OpenFileDialog fileDialog = new OpenFileDialog
                {
                    RestoreDirectory = true,
                    InitialDirectory = OpenFolderLeftPath,
                    Title = Properties.Resources.OpenFileDialogTitle,
                    Filter = Properties.Resources.ImageFile,
                    Multiselect = false,
                };
                // ShowDialog returns a nullable bool. Only an explicit true counts as a confirmed
                // pick, so both false and null send nothing.
                bool? userClickedOK = fileDialog.ShowDialog();
                if (userClickedOK == true)
                {
                    // An empty name, or one longer than CommonUtilityData.MaxFilePathLength, is
                    // rejected before the file is examined. A path exactly at the limit passes on.
                    if (fileDialog.FileName.Length == 0 || fileDialog.FileName.Length > CommonUtilityData.MaxFilePathLength)
                    {
                        MessageBox.Show(Properties.Resources.LogoFilePathLong_ErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    }
                    else if (Properties.Resources.ImageFile == CommonUtilityData.ImageSelectionEn ||
                             Properties.Resources.ImageFile == CommonUtilityData.ImageSelectionJp)
                    {
                        // This point is reached only when the image filter resource equals one of
                        // the two CommonUtilityData selection constants; with any other resource
                        // text, a valid pick is neither checked nor sent. Only the
                        // ImageFileCorrupted result is treated as failure, so any other code from
                        // IsLogoExtentionCorrect lets the path through.
                        if (CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(fileDialog.FileName), fileDialog.FileName) == (int)ErrMessageTypes.ImageFileCorrupted)
                        {
                            MessageBox.Show(Properties.Resources.InvalidCorruptedLogo, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                        }
                        else
                        {
                            // The full path, not just the file name, is wrapped and sent.
                            var openFolderMessage = new OpenFolderMessage(fileDialog.FileName);
                            Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(openFolderMessage, string.Empty), this.MessageIdentifier);
                        }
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
