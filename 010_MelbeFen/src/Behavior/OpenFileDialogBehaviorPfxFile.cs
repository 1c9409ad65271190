/*
 * A button behavior for choosing a PFX file. The dialog uses the PFXfile resource as its filter,
 * and the chosen path is checked for length and passed to IsSignatureCorrect before the outcome
 * goes out through the MVVM Light messenger under MessageIdentifier. Unlike the logo picker, both
 * rejection paths also send a message, carrying an empty path, so the receiver hears of failed
 * picks as well as good ones. Cancelling the dialog sends nothing, and exceptions are logged.
 */
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using Microsoft.Win32;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Utilities;
using Utiities;

namespace MelbeFen.Behavior
{
    /// <summary>
    /// Clss to open file explorer dialog to select PFX files.
    /// </summary>
    internal class OpenFileDialogBehaviorPfxFile : Behavior<Button>
    {
        #region PublicProperties

        public string OpenFolderPath
        {
            get { return (string)GetValue(OpenFolderPathProperty); }
            set { SetValue(OpenFolderPathProperty, value); }
        }

        /// <summary>
        /// Token that receivers register with. As a plain property, it can be set in XAML but not
        /// bound.
        /// </summary>
        public string MessageIdentifier { get; set; }

        public string PFXFile
        {
            get { return (string)GetValue(PFXFileProperty); }
            set { SetValue(PFXFileProperty, value); }
        }

        #endregion PublicProperties

        #region Dependecy properties

        /// <summary>
        /// Defaults to an empty string. A bound value becomes the dialog's starting folder.
        /// </summary>
        public static readonly DependencyProperty OpenFolderPathProperty = DependencyProperty.Register(
            "OpenFolderPath",
            typeof(string),
            typeof(OpenFileDialogBehaviorPfxFile),
            new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty PFXFileProperty = DependencyProperty.Register(
           "PFXfile",
           typeof(string),
           typeof(OpenFileDialogBehaviorPfxFile),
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
                    InitialDirectory = OpenFolderPath,
                    Title = Properties.Resources.OpenFileDialogTitle,
                    Filter = Properties.Resources.PFXfile,
                    Multiselect = false,
                };
                // Only an explicit true from the nullable result counts as a confirmed pick; false
                // or null skips everything below.
                bool? userClickedOK = fileDialog.ShowDialog();
                if (userClickedOK == true)
                {
                    // An empty name, or one longer than MaxFilePathLength, is reported and then
                    // followed by an empty-path message, so the receiver is told of the failure
                    // rather than receiving nothing. A path exactly at the limit passes on.
                    if (fileDialog.FileName.Length == 0 || fileDialog.FileName.Length > CommonUtilityData.MaxFilePathLength)
                    {
                        MessageBox.Show(Properties.Resources.PFXFilePathLong_ErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                        var openFolderMessage = new OpenFolderMessage(string.Empty);
                        Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(openFolderMessage, string.Empty), this.MessageIdentifier);
                    }
                    else if (Properties.Resources.PFXfile == CommonUtilityData.PFXfileSelectionEn ||
                             Properties.Resources.PFXfile == CommonUtilityData.PFXfileSelectionJp)
                    {
                        // The signature check runs only when the PFX filter resource equals one of
                        // the two selection constants; otherwise a confirmed pick sends no message
                        // at all. IsSignatureCorrect is called with an empty second argument.
                        // Either CurruptedFile or InvalidFile rejects the file, and any other
                        // return value accepts it.
                        if (CommonUtilityFunctions.IsSignatureCorrect(fileDialog.FileName, string.Empty) == CommonUtilityData.CurruptedFile ||
                           CommonUtilityFunctions.IsSignatureCorrect(fileDialog.FileName, string.Empty) == CommonUtilityData.InvalidFile)
                        {
                            MessageBox.Show(Properties.Resources.SignatureFileCurrupted_ErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                            // Same empty-path notification as the length failure, so both
                            // rejection paths end with one message.
                            var openFolderMessage = new OpenFolderMessage(string.Empty);
                            Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(openFolderMessage, string.Empty), this.MessageIdentifier);
                        }
                        else
                        {
                            // Accepted files are sent with their full path.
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
