/*
 * A button behavior for choosing an output folder. The Windows Forms folder browser opens at
 * SaveFolderPath with a new-folder button, and a chosen folder is sent through the MVVM Light
 * messenger under MessageIdentifier only when it fits MaxFolderPathLength and passes
 * UserHasAccess. UserHasAccess combines the folder's access-control rules for the current Windows
 * user with CommonUtilityFunctions.HasWriteAccessToFolder. Rejections show a message box and send
 * nothing, and exceptions in the click are logged.
 */
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using System;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Utilities;
using Utiities;
using WinForms = System.Windows.Forms;

namespace MelbeFen.Behavior
{
    /// <summary>
    /// Clss to open file explorer dialog to select folder.
    /// </summary>
    internal class SaveFolderDialogBehavior : Behavior<Button>
    {
        #region PublicProperties

        /// <summary>
        /// Token that receivers register with. As a plain property, it can be set in XAML but not
        /// bound.
        /// </summary>
        public string MessageIdentifier { get; set; }

        public string SaveFolderPath
        {
            get { return (string)GetValue(SaveFolderPathProperty); }
            set { SetValue(SaveFolderPathProperty, value); }
        }

        #endregion PublicProperties

        #region Dependecy properties

        public static readonly DependencyProperty SaveFolderPathProperty = DependencyProperty.Register(
            "SaveFolderPath",
            typeof(string),
            typeof(SaveFolderDialogBehavior),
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
        /// UnauthorizedAccessException and IOException while reading the rules or the identity map
        /// to false. Other exceptions escape to the click handler, which logs them without showing
        /// a message.
        /// </summary>
        private bool UserHasAccess(string folderPath)
        {
            AuthorizationRuleCollection acl;
            WindowsIdentity identity;
            try
            {
                // Both explicit and inherited rules are read, with identities as
                // SecurityIdentifier. This lets them be compared directly with the current user's
                // SID string and group SIDs below.
                acl = Directory.GetAccessControl(folderPath)
                    .GetAccessRules(true, true, typeof(SecurityIdentifier));

                identity = WindowsIdentity.GetCurrent();
            }
            catch (UnauthorizedAccessException)
            {
                return false;
            }
            catch (IOException)
            {
                return false;
            }

            // A matching Deny rule with a write right returns false; otherwise the folder counts
            // as writable only when a file can be created in it, so read rights alone refuse it.
            bool hasAccessToFolder = true;
            var currentUserSid = identity.User.Value;

            foreach (FileSystemAccessRule rule in acl)
            {
                // A rule counts only when its SID is the user's own or one of the user's group
                // SIDs; every other rule is skipped.
                if (rule.IdentityReference.ToString() != currentUserSid
                    && !identity.Groups.Contains(rule.IdentityReference))
                {
                    continue;
                }

                // Any one write-related flag on a Deny rule is enough. For example, a Deny rule
                // carrying only WriteAttributes fails the Write test, because
                // FileSystemRights.Write is a combined flag and HasFlag(Write) needs all its bits,
                // but it matches the WriteAttributes test and returns false.
                if ((rule.FileSystemRights.HasFlag(FileSystemRights.Write) ||
                    rule.FileSystemRights.HasFlag(FileSystemRights.WriteAttributes) ||
                    rule.FileSystemRights.HasFlag(FileSystemRights.WriteData)) &&
                    rule.AccessControlType == AccessControlType.Deny)
                {
                        return false;
                }

                // This Allow test needs all three flags at once, unlike the Deny test above, which
                // needs any one.
                if ((rule.FileSystemRights.HasFlag(FileSystemRights.Write) &&
                    rule.FileSystemRights.HasFlag(FileSystemRights.WriteAttributes) &&
                    rule.FileSystemRights.HasFlag(FileSystemRights.WriteData)) &&
                    rule.AccessControlType == AccessControlType.Allow)
                {
                        hasAccessToFolder = true;
                }
            }

            // Both conditions must hold, so the rule scan on its own never yields true.
            return hasAccessToFolder && CommonUtilityFunctions.HasWriteAccessToFolder(folderPath);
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
                WinForms.FolderBrowserDialog dialog = new WinForms.FolderBrowserDialog
                {
                    Description = Properties.Resources.FolderBrowserSaveDialogDesc,
                    SelectedPath = SaveFolderPath,
                    ShowNewFolderButton = true,
                };

                // Follows the same steps as the input-folder picker, except for the error texts
                // and the access test, which here looks at write rules rather than file listing.
                if (dialog.ShowDialog() == WinForms.DialogResult.OK)
                {
                    // An overlong path is refused before any security rules are read. A path
                    // exactly at MaxFolderPathLength goes on to UserHasAccess.
                    if (dialog.SelectedPath.Length > CommonUtilityData.MaxFolderPathLength)
                    {
                        MessageBox.Show(Properties.Resources.OutPutPathLong_ErrMsg, Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    }
                    else if (UserHasAccess(dialog.SelectedPath))
                    {
                        var openFolderMessage = new OpenFolderMessage(dialog.SelectedPath);
                        Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(openFolderMessage, string.Empty), this.MessageIdentifier);
                    }
                    else
                    {
                        MessageBox.Show(string.Format(Properties.Resources.AccessDenied, dialog.SelectedPath), Properties.Resources.ToolName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    }
                }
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

        #endregion EventHandler
    }
}
