/*
 * Runs a WPF window that lets the user pick a cloud storage file to open, or pick a folder and
 * name to save the current project to, and reports the choice through the shared
 * ApplicationEnvironment operation result. The constructor picks the mode, wires the view models
 * and starts InitializeAsync, which logs in, loads the authorized tenants as tree roots and
 * selects a start folder. Selecting a tree node loads its filtered file list, and the Open/Save
 * button or a double click runs OpenAsync or SaveAsync, which download or upload through the
 * storage service and write a pipe-delimited OutArgument. The executing flag marks a running
 * transfer so the Closing handler can ask before closing; that handler also turns a success
 * without output into Canceled, stores the last folder and writes the pipe only on success.
 */
using Mileria.IndustrialCloud.Dialog.ViewModels;
using Mileria.IndustrialCloud.Entities;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Exceptions;
using Mileria.IndustrialCloud.Libraries;
using Mileria.IndustrialCloud.Models;
using Mileria.IndustrialCloud.Services;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media.Imaging;
using DialogResources = Mileria.IndustrialCloud.Properties.Resources;

namespace Mileria.IndustrialCloud.Dialog
{
    /// <summary>
    /// Cloud File Open Save Dialog Window.
    /// </summary>
    public partial class CloudFileDialog : Window
    {
        /// <summary>
        /// Operation Mode.
        /// </summary>
        public enum ModeDefinition
        {
            /// <summary>
            /// Open Mode.
            /// </summary>
            Open,

            /// <summary>
            /// Save Mode.
            /// </summary>
            Save,
        }

        /// <summary>
        /// Full path of the project being saved, set only in Save mode. The name and extension
        /// fields are restored from it whenever a folder is selected or the list selection is
        /// cleared.
        /// </summary>
        private string defaultFileName = string.Empty;
        /// <summary>
        /// Project path handed to CheckOpenedProjectExtension, so that in Save mode the list is
        /// filtered against the opened project; it stays empty in Open mode.
        /// </summary>
        private string elviviaProjectPath = string.Empty;
        private ErrorMessageBarViewModel errorMessageBarViewModel;
        /// <summary>
        /// Header that last received a sort-arrow template. Its template is cleared on the next
        /// header click, so only one column shows an arrow at a time.
        /// </summary>
        private GridViewColumnHeader lastClickedHeader;

        // Execution state
        private bool executing = false;

        /// <summary>
        /// Initializes a new instance of the <see cref="CloudFileDialog"/> class.
        /// </summary>
        public CloudFileDialog()
        {
            // The last accessed folder is loaded before anything else. InitializeAsync reads
            // BlobFolderPath to decide which tenant root is built with that path and whether the
            // first tenant is selected automatically.
            using (new Logger())
            {
                // Set blob path to choose list
                ApplicationEnvironment.GetInstance().BlobFolderPath = SettingFileEntity.ReadLastAccess();

                // Only the SaveAs operation yields Save mode; every other operation falls back to
                // Open.
                this.Mode = ApplicationEnvironment.GetInstance().CurrentOperation == Operation.SaveAs ? ModeDefinition.Save : ModeDefinition.Open;

                // XAML Initialize
                this.InitializeComponent();

                // Mode-specific setup writes to named controls, so it must come after
                // InitializeComponent.
                switch (this.Mode)
                {
                    case ModeDefinition.Save:
                        this.InitializeForSave();
                        break;
                    default:
                        this.InitializeForOpen();
                        break;
                }

                // These collections and view models must exist before InitializeAsync is started
                // at the end of the constructor, because it shows progress and replaces RootItems.
                // That call is not awaited, so the constructor returns while login and listing
                // continue.
                this.CloudFileList = new ListViewFileListModel();
                this.RootItems = new ObservableCollection<TreeViewFolderModel>();

                // SetViewModels
                this.ProgressViewModel = new ProgressViewModel();
                this.errorMessageBarViewModel = new ErrorMessageBarViewModel();
                this.ProgressGrid.DataContext = this.ProgressViewModel;
                this.ReloadIconImage.Source = new BitmapImage(new Uri("/IndustrialCloudLibraryCore;component/Resources/refresh.png", UriKind.Relative));
                this.ErrorMessageBar.DataContext = this.errorMessageBarViewModel;

                // Cloud Operation
                _ = this.InitializeAsync().ConfigureAwait(false);
            }
        }

        /// <summary>
        /// Gets or sets operationmode of dialog.
        /// </summary>
        public ModeDefinition Mode { get; set; }

        /// <summary>
        /// Gets or sets Representative Folder List.
        /// </summary>
        public ObservableCollection<TreeViewFolderModel> RootItems { get; set; }

        /// <summary>
        /// Gets or sets Application List.
        /// </summary>
        public ListViewFileListModel CloudFileList { get; set; }

        /// <summary>
        /// Gets or sets progress view model.
        /// </summary>
        public ProgressViewModel ProgressViewModel { get; set; }

        /// <summary>
        /// Logs in, checks the save path, loads the tenant roots and binds the window. Each failure
        /// sets its own OperationResult code, shows a message and closes the dialog. Code before
        /// the first await runs on the UI thread; after it, ConfigureAwait(false) lets
        /// continuations run on pool threads, which is why every UI access goes through
        /// Dispatcher.Invoke.
        /// </summary>
        private async Task InitializeAsync()
        {
            using var logger = new Logger();
            try
            {
                this.ProgressViewModel.Show(DialogResources.ProgressGetFileListMessage);

                // An empty token from Login means the user is not signed in, so the dialog closes
                // with Unauthorized before anything is listed.
                if (string.IsNullOrEmpty(await LoginService.Login().ConfigureAwait(false)))
                {
                    ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Unauthorized;
                    this.Dispatcher.Invoke(() => this.Close());
                    return;
                }

                // FilePath check for SaveAs
                if (this.Mode == ModeDefinition.Save)
                {
                    // For Save As, the current project path must fit within ElviviaMaxPath before
                    // any listing happens. Otherwise the dialog reports FilePathExcedRange and
                    // closes.
                    if (SaveAsService.GetFilePath().Length > ElviviaService.ElviviaMaxPath)
                    {
                        // Thrown so that the PathTooLongException handler below records
                        // FilePathExcedRange and shows the startup variant of the message.
                        throw new PathTooLongException();
                    }
                }

                // Get Tenant List only Authorized correct
                var rootItems = await this.GetRootFolderListAsync(ApplicationEnvironment.GetInstance().BlobFolderPath).ConfigureAwait(false);

                // DataContext is assigned after RootItems is replaced, so the bindings read the
                // loaded tenant collection rather than the empty one made in the constructor.
                this.Dispatcher.Invoke(() =>
                {
                    if (rootItems != null)
                    {
                        this.RootItems = rootItems;
                    }

                    // Set Parameters
                    this.DataContext = this;
                });
            }
            catch (IndustrialCloudHttpResponseException nf) when (nf.StatusCode == HttpStatusCode.NotFound)
            {
                // 404 NotFound for tenant
                this.Dispatcher.Invoke(() => CloudWindowService.Show(DialogResources.NotFound));

                // This filtered handler comes before the general
                // IndustrialCloudHttpResponseException handler. A 404, including the one
                // GetRootFolderListAsync raises when no tenant list comes back, therefore maps to
                // NotFound with its own message.
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.NotFound;
                this.Dispatcher.Invoke(() => this.Close());
            }
            catch (UnauthorizedAccessException ex)
            {
                logger.WriteLog(ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.AccessDenied;
                this.Dispatcher.Invoke(() => CloudWindowService.Show(string.Format(DialogResources.AccessDenied, ex.Message)));
                this.Dispatcher.Invoke(() => this.Close());
            }
            catch (IndustrialCloudHttpResponseException ex)
            {
                // Remaining cloud HTTP errors, such as the Forbidden raised when no tenant is
                // authorized, take their result code from the exception itself.
                ApplicationEnvironment.GetInstance().OperationResult.Result = ex.GetResultCode();
                this.Dispatcher.Invoke(() => ex.ShowMessageBox());
                this.Dispatcher.Invoke(() => this.Close());
            }
            catch (PathTooLongException ex)
            {
                logger.WriteLog("Temp file path is too long: " + ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.FilePathExcedRange;
                _ = this.Dispatcher.Invoke(() => MessageBox.Show(DialogResources.FilePathExcedRangeAtStartup, DialogResources.Title, MessageBoxButton.OK, MessageBoxImage.Warning));
                this.Dispatcher.Invoke(() => this.Close());
            }
            catch (Exception ex)
            {
                logger.WriteLog(ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InternalError;
                this.Dispatcher.Invoke(() => CloudWindowService.Show(DialogResources.InternalError));
                this.Dispatcher.Invoke(() => this.Close());
            }
            finally
            {
                // Runs after both success and failure. When no saved folder path exists, the first
                // tenant root is selected and focused; selecting a TreeViewItem raises
                // SelectedItemChanged, which loads that folder's files. The container can be null
                // if it has not been generated yet, hence the check.
                this.Dispatcher.Invoke(() =>
                {
                    if (this.TreeView.Items.Count > 0 && string.IsNullOrEmpty(ApplicationEnvironment.GetInstance().BlobFolderPath))
                    {
                        var treeViewItem = this.TreeView.ItemContainerGenerator.ContainerFromIndex(0) as TreeViewItem;
                        if (treeViewItem != null)
                        {
                            // First Tenant is authorized.
                            treeViewItem.IsSelected = true;
                            treeViewItem.Focus();
                        }
                    }

                    this.ProgressViewModel.Hide(this.executing);
                });
            }
        }

        /// <summary>
        /// In Open mode the name box is read-only, because the name comes only from the selected
        /// file.
        /// </summary>
        private void InitializeForOpen()
        {
            using var logger = new Logger();

            // Controls
            this.FileNameTextBox.IsReadOnly = true;
            this.OpenSaveButton.Content = DialogResources.OpenButton;

            // Window
            this.CloudFileDialogWindow.Title = DialogResources.OpenTitle;
        }

        /// <summary>
        /// In Save mode the name box is editable and prefilled with the project's base name, with
        /// the extension shown separately. For example, "C:\work\line1.prj" gives "line1" and
        /// ".prj". The button starts disabled until EnableOpenSaveButton finds a valid folder and
        /// name.
        /// </summary>
        private void InitializeForSave()
        {
            using var logger = new Logger();

            this.elviviaProjectPath = SaveAsService.GetFilePath();

            this.FileNameTextBox.IsReadOnly = false;
            this.OpenSaveButton.Content = DialogResources.SaveButton;
            this.CloudFileDialogWindow.Title = DialogResources.SaveTitle;
            this.defaultFileName = SaveAsService.GetFilePath();
            this.FileNameTextBox.Text = Path.GetFileNameWithoutExtension(this.defaultFileName);
            this.ExtentionNameTextBox.Content = Path.GetExtension(this.defaultFileName);
            this.OpenSaveButton.IsEnabled = false;
        }

        /// <summary>
        /// Loads the file list for the newly selected tree folder, then refreshes the path box and
        /// the button state. The listing is waited on by blocking on Result, so failures arrive
        /// wrapped in an AggregateException. The filtered handler unwraps cloud HTTP errors so they
        /// show their own message.
        /// </summary>
        private void TreeView_SelectedItemChanged(object sender, RoutedPropertyChangedEventArgs<object> e)
        {
            using var logger = new Logger();
            if (this.TreeView.SelectedItem is TreeViewFolderModel treeViewFolderModel)
            {
                try
                {
                    // use ProgressBar Controll
                    this.ProgressViewModel.Show();

                    if (treeViewFolderModel.HasChild)
                    {
                        // Clears the previous node's IsSelected flag before its siblings' children
                        // are reloaded, so the models do not keep two selected nodes.
                        if (e.OldValue is TreeViewFolderModel oldSelectedItem)
                        {
                            oldSelectedItem.IsSelected = false;
                        }

                        // Get Sub folders
                        treeViewFolderModel.ReloadSubFolders();
                    }

                    this.CloudFileList.Items = this.ReloadFilesAsync(treeViewFolderModel).Result;
                    this.FileListView.ItemsSource = this.CloudFileList.Items;

                    // Display Selected Folder
                    this.BlobPathTextBox.Text = BlobFolderPathService.ConvertBlobPathToDisplayPath(treeViewFolderModel.FullPath);

                    // Update state OpenSaveButton
                    this.EnableOpenSaveButton();
                }
                catch (AggregateException ex) when (ex.InnerException is IndustrialCloudHttpResponseException)
                {
                    ((IndustrialCloudHttpResponseException)ex.InnerException).ShowMessageBox();
                }
                catch (Exception ex)
                {
                    logger.WriteLog(ex.Message, Logger.LogType.Error);
                    CloudWindowService.Show(DialogResources.InternalError);
                }
                finally
                {
                    this.ProgressViewModel.Hide(this.executing);
                }
            }
        }

        /// <summary>
        /// Mirrors the list selection into the name box and extension label. Selecting "line1.prj"
        /// shows "line1" and ".prj". Selecting a folder, or clearing the selection, restores the
        /// project's default name in Save mode and empties both fields in Open mode.
        /// </summary>
        private void FileListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            using var logger = new Logger();
            try
            {
                if (this.FileListView.SelectedItem is ListViewFileModel selectedApp)
                {
                    // If dir selected
                    if (selectedApp.IsFolder)
                    {
                        if (this.Mode == ModeDefinition.Save)
                        {
                            this.FileNameTextBox.Text = Path.GetFileNameWithoutExtension(this.defaultFileName);
                            this.ExtentionNameTextBox.Content = Path.GetExtension(this.defaultFileName);
                        }
                        else
                        {
                            this.FileNameTextBox.Text = string.Empty;
                            this.ExtentionNameTextBox.Content = string.Empty;
                        }
                    }

                    // If file selected
                    else
                    {
                        this.FileNameTextBox.Text = Path.GetFileNameWithoutExtension(selectedApp.FileName);
                        this.ExtentionNameTextBox.Content = Path.GetExtension(selectedApp.FileName);
                    }
                }
                else
                {
                    if (this.Mode == ModeDefinition.Save)
                    {
                        this.FileNameTextBox.Text = Path.GetFileNameWithoutExtension(this.defaultFileName);
                        this.ExtentionNameTextBox.Content = Path.GetExtension(this.defaultFileName);
                    }
                    else
                    {
                        this.FileNameTextBox.Text = string.Empty;
                        this.ExtentionNameTextBox.Content = string.Empty;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors here are only logged, and the dialog stays usable.
                logger.WriteLog(ex.ToString(), Logger.LogType.Error);
            }
        }

        /// <summary>
        /// Double-clicking a file runs the current mode's action. In Save mode, SaveAsync reads the
        /// name box, which the preceding selection change has already filled with the clicked
        /// file's name, so the save goes through the overwrite prompt.
        /// </summary>
        private void FileListView_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            var item = this.FileListView.SelectedItem;
            if (item is ListViewFileModel file)
            {
                if (file.IsFile)
                {
                    if (this.Mode == ModeDefinition.Save)
                    {
                        // Invoke returns the async method's task, which is discarded; the method
                        // runs on the UI thread up to its first await.
                        _ = this.Dispatcher.Invoke(() => this.SaveAsync());
                    }
                    else
                    {
                        _ = this.Dispatcher.Invoke(() => this.OpenAsync(file));
                    }
                }
                else
                {
                    // A double-clicked folder is opened as a child of the folder currently
                    // selected in the tree.
                    if (this.TreeView.SelectedItem is TreeViewFolderModel parentNode)
                    {
                        this.OpenFolder(parentNode, file.FileName);
                    }
                }
            }
        }

        /// <summary>
        /// Reloads the parent's subfolders, then expands the parent and marks the child whose Name
        /// equals openFolderName as selected. If no child matches, the tree is left unchanged.
        /// </summary>
        private void OpenFolder(TreeViewFolderModel parentNode, string openFolderName)
        {
            parentNode.ReloadSubFolders();

            if (parentNode.SubFolders != null)
            {
                // Selected open folder
                var selectedNode = parentNode.SubFolders.Where(e => e.Name == openFolderName).FirstOrDefault();
                if (selectedNode is not null)
                {
                    parentNode.IsExpanded = true;
                    selectedNode.IsSelected = true;
                }
            }
        }

        /// <summary>
        /// Sorts the file list by the property named in the clicked header's Tag and toggles the
        /// direction on each click. IsFolder is always the first key, sorted descending, so true
        /// comes first and folders stay above files.
        /// </summary>
        private void FileListViewHeader_MouseClick(object sender, RoutedEventArgs e)
        {
            // Reset header template.
            if (this.lastClickedHeader is not null)
            {
                this.lastClickedHeader.Column.HeaderTemplate = null;
            }

            if (sender is GridViewColumnHeader clickedHeader)
            {
                if (clickedHeader.Tag is string propertyName)
                {
                    // If no sort exists on this property yet, FirstOrDefault returns a default
                    // SortDescription whose Direction is Ascending (value 0). The first click on a
                    // column therefore sorts descending, the next ascending, and so on.
                    if (this.FileListView.Items.SortDescriptions.FirstOrDefault(sd => sd.PropertyName == propertyName).Direction == ListSortDirection.Ascending)
                    {
                        this.FileListView.Items.SortDescriptions.Clear();
                        this.FileListView.Items.SortDescriptions.Add(new SortDescription("IsFolder", ListSortDirection.Descending));
                        this.FileListView.Items.SortDescriptions.Add(new SortDescription(propertyName, ListSortDirection.Descending));
                        clickedHeader.Column.HeaderTemplate = (DataTemplate)this.Resources["HeaderTemplateArrowDown"];
                    }
                    else
                    {
                        this.FileListView.Items.SortDescriptions.Clear();
                        this.FileListView.Items.SortDescriptions.Add(new SortDescription("IsFolder", ListSortDirection.Descending));
                        this.FileListView.Items.SortDescriptions.Add(new SortDescription(propertyName, ListSortDirection.Ascending));
                        clickedHeader.Column.HeaderTemplate = (DataTemplate)this.Resources["HeaderTemplateArrowUp"];
                    }

                    // Memorize header
                    this.lastClickedHeader = clickedHeader;
                }
            }
        }

        /// <summary>
        /// Opens the folder selected in the tree through IndustrialCloudLauncher; nothing happens
        /// when no tree folder is selected.
        /// </summary>
        private void OpenInBrowserButton_Click(object sender, RoutedEventArgs e)
        {
            using var logger = new Logger();
            if (this.TreeView.SelectedItem is TreeViewFolderModel selectedItem)
            {
                IndustrialCloudLauncher.OpenStorageService(selectedItem.FullPath);
            }
        }

        /// <summary>
        /// Refreshes both the subfolders and the file list of the current tree folder. It uses the
        /// same blocking fetch and AggregateException unwrapping as the tree selection handler.
        /// </summary>
        private void ReloadButton_Click(object sender, RoutedEventArgs e)
        {
            using var logger = new Logger();
            try
            {
                // use ProgressBar Controll
                this.ProgressViewModel.Show();

                if (this.TreeView.SelectedItem is TreeViewFolderModel selectedItem)
                {
                    selectedItem.ReloadSubFolders();
                    this.CloudFileList.Items = this.ReloadFilesAsync(selectedItem).Result;
                    this.FileListView.ItemsSource = this.CloudFileList.Items;
                }
            }
            catch (AggregateException ex) when (ex.InnerException is IndustrialCloudHttpResponseException)
            {
                ((IndustrialCloudHttpResponseException)ex.InnerException).ShowMessageBox();
            }
            catch (Exception ex)
            {
                logger.WriteLog(ex.Message, Logger.LogType.Error);
                CloudWindowService.Show(DialogResources.InternalError);
            }
            finally
            {
                this.ProgressViewModel.Hide(this.executing);
            }
        }

        /// <summary>
        /// In Open mode nothing happens unless a list item is selected, because
        /// EnableOpenSaveButton checks only the folder and the name.
        /// </summary>
        private void OpenButton_Click(object sender, RoutedEventArgs e)
        {
            using var logger = new Logger();
            if (this.Mode == ModeDefinition.Save)
            {
                _ = this.Dispatcher.Invoke(() => this.SaveAsync());
            }
            else
            {
                var item = this.FileListView.SelectedItem;
                if (item is ListViewFileModel file)
                {
                    _ = this.Dispatcher.Invoke(() => this.OpenAsync(file));
                }
            }
        }

        /// <summary>
        /// Setting Canceled before closing means the Closing handler neither changes the result nor
        /// writes the pipe.
        /// </summary>
        private void CancelButton_Click(object sender, RoutedEventArgs e)
        {
            using var logger = new Logger();
            ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Canceled;
            this.Dispatcher.Invoke(() =>
            {
                try
                {
                    this.Close();
                }
                catch
                {
                }
            });
        }

        /// <summary>
        /// Each edit revalidates the name, so the button follows whether the text is a valid file
        /// name.
        /// </summary>
        private void FileNameTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            using var logger = new Logger();
            this.EnableOpenSaveButton();
        }

        private void CloudFileDialogWindow_Closing(object sender, CancelEventArgs e)
        {
            using var logger = new Logger();

            // Pass pipe to Elvivia until we cancel at the time of processing
            if (this.executing)
            {
                // While a transfer runs, the user must confirm the close. Answering No cancels the
                // close only if executing is still set when the modal prompt returns, because the
                // transfer may have finished while the box was open.
                if (MessageBox.Show(DialogResources.CancelConfirmationMessage, DialogResources.Title, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.No)
                {
                    if (this.executing)
                    {
                        e.Cancel = true;
                    }
                }
            }

            if (!e.Cancel)
            {
                // A Success result without an OutArgument means nothing was delivered, so it is
                // reported as Canceled instead.
                if (ApplicationEnvironment.GetInstance().OperationResult.Result == IndustrialCloudResult.Success &&
                    string.IsNullOrEmpty(ApplicationEnvironment.GetInstance().OperationResult.OutArgument))
                {
                    ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Canceled;
                }

                // Saves the folder selected at close time; the constructor reads it back into
                // BlobFolderPath on the next start.
                if (this.TreeView.SelectedItem is TreeViewFolderModel selectedItem)
                {
                    // Save the folder selected at the time of closing as the next start-up directory
                    SettingFileEntity.WriteLastAccess(selectedItem.FullPath);
                }

                // Only a successful result is written to the pipe.
                if (ApplicationEnvironment.GetInstance().OperationResult.Result == IndustrialCloudResult.Success)
                {
                    // Pipe is written except for cancel
                    ApplicationEnvironment.GetInstance().OperationResult.WritePipe();
                }
            }
        }

        /// <summary>
        /// Shows the message in the inline error bar and hides it again after five seconds, unless
        /// it was already collapsed. Because the delay uses ConfigureAwait(false), the hiding step
        /// is dispatched back to the UI thread.
        /// </summary>
        private async Task ShowErrorMessageAsync(string message)
        {
            using var logger = new Logger();
            this.errorMessageBarViewModel.Text = message;
            this.ErrorMessageBar.Visibility = Visibility.Visible;

            await Task.Delay(TimeSpan.FromSeconds(5)).ConfigureAwait(false);
            this.Dispatcher.Invoke(() =>
            {
                if (this.ErrorMessageBar.Visibility == Visibility.Visible)
                {
                    this.ErrorMessageBar.Visibility = Visibility.Collapsed;
                }
            });
        }

        /// <summary>
        /// Downloads the chosen cloud file into the temp folder and reports it as the result. A
        /// too-long path or an invalid name keeps the dialog open so another file can be picked;
        /// access denial and unexpected errors close it. executing stays true during the download,
        /// so closing mid-transfer asks for confirmation.
        /// </summary>
        private async Task OpenAsync(ListViewFileModel file)
        {
            using var logger = new Logger();
            try
            {
                this.executing = true;
                this.OpenSaveButton.IsEnabled = false;
                this.ProgressViewModel.Show();

                // Lock message
                if (file.Lock)
                {
                    logger.WriteLog("Cloud file is locked", Logger.LogType.Information);
                    _ = MessageBox.Show(
                        DialogResources.LockNotificationMessage,
                        DialogResources.Title);
                }

                var path = string.Empty;
                var fileName = Path.GetFileName(file.FullPath);

                try
                {
                    // FilePath check for Open
                    if (Path.Combine(FilePathCollection.GetInstance().TempPath, Path.GetFileName(file.FullPath)).Length > ElviviaService.ElviviaMaxPath)
                    {
                        throw new PathTooLongException();
                    }

                    // Check Invalid Chars for Open
                    if (Validator.ValidateFileNameString(fileName) == false)
                    {
                        // An invalid name is signalled with IOException so that the IOException
                        // handler reports InvalidName; any IOException raised by the download ends
                        // up there as well.
                        throw new IOException();
                    }

                    path = await IndustrialCloudStorageService.DownloadFileAsync(file.TenantId, file.FullPath, FilePathCollection.GetInstance().TempPath).ConfigureAwait(false);
                }
                catch (AggregateException ex)
                {
                    // Rethrows the first inner exception of an AggregateException so that the
                    // typed handlers below see the underlying error.
                    foreach (var innerException in ex.InnerExceptions)
                    {
                        throw innerException;
                    }
                }

                logger.WriteLog("Download success: " + path, Logger.LogType.Information);

                if (file.Lock)
                {
                    // Set Temp file ReadOnly
                    var attributes = File.GetAttributes(path);
                    attributes |= FileAttributes.ReadOnly;
                    File.SetAttributes(path, attributes);
                    logger.WriteLog("File changed read only: " + path, Logger.LogType.Information);
                }

                var displayPath = BlobFolderPathService.ConvertBlobPathToDisplayPath(file.FullPath);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Success;
                // OutArgument is "localPath|displayPath|blobPath|updatedAt". The 'T' and 'Z' in
                // the format are written as literal characters, so UpdatedAt is formatted as
                // stored, without time-zone conversion.
                ApplicationEnvironment.GetInstance().OperationResult.OutArgument = path + "|" + displayPath + "|" + file.FullPath + "|" + file.UpdatedAt.ToString("yyyy-MM-ddTHH:mm:ss.fffffffZ");
                // Cleared before Close so the Closing handler does not ask for confirmation on a
                // finished download.
                this.executing = false;
                this.Dispatcher.Invoke(() =>
                {
                    try
                    { this.Close(); }
                    catch { }
                });
            }
            catch (UnauthorizedAccessException ex)
            {
                logger.WriteLog("Access denied: " + ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.AccessDenied;
                this.executing = false;
                this.Dispatcher.Invoke(() => MessageBox.Show(string.Format(DialogResources.AccessDenied, ex.Message), DialogResources.Title, MessageBoxButton.OK, MessageBoxImage.Warning));
                this.Dispatcher.Invoke(() =>
                {
                    try
                    { this.Close(); }
                    catch { }
                });
            }
            catch (PathTooLongException ex)
            {
                logger.WriteLog("File path is too long: " + ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.FilePathExcedRange;
                this.executing = false;
                _ = MessageBox.Show(DialogResources.FilePathExcedRange, DialogResources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
            }
            catch (IOException ex)
            {
                logger.WriteLog("Invalid name: " + ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InvalidName;
                this.executing = false;
                _ = MessageBox.Show(DialogResources.InvalidName, DialogResources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
            }
            catch (IndustrialCloudHttpResponseException ex)
            {
                // Cloud HTTP errors only show their message; the result code stays as it was and
                // the dialog remains open.
                this.Dispatcher.Invoke(() => ex.ShowMessageBox());
            }
            catch (Exception ex)
            {
                logger.WriteLog(ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InternalError;
                this.executing = false;
                this.Dispatcher.Invoke(() => CloudWindowService.Show(DialogResources.InternalError));
                this.Dispatcher.Invoke(() =>
                {
                    try
                    { this.Close(); }
                    catch { }
                });
            }
            finally
            {
                // Runs on every exit, resetting the flag, re-enabling the button and hiding the
                // progress on the UI thread.
                this.executing = false;
                this.Dispatcher.Invoke(() =>
                {
                    this.OpenSaveButton.IsEnabled = true;
                    this.ProgressViewModel.Hide(this.executing);
                });
            }
        }

        /// <summary>
        /// Uploads the current project into the selected tree folder under the typed name. If a
        /// file with the same name is already listed, the user must confirm the overwrite and that
        /// file's UpdatedAt is sent with the upload. Otherwise the current UTC time is sent.
        /// </summary>
        private async Task SaveAsync()
        {
            using var logger = new Logger();
            try
            {
                this.executing = true;
                this.OpenSaveButton.IsEnabled = false;
                this.ProgressViewModel.Show();
                DateTime? updatedAt = null;
                // For example, a name box holding " line1 " and a label holding ".prj" produce
                // "line1.prj"; a null label adds nothing.
                var fileName = this.FileNameTextBox.Text.Trim() + this.ExtentionNameTextBox.Content?.ToString();

                if (this.FileListView.ItemsSource is ObservableCollection<ListViewFileModel> viewSourceItems)
                {
                    // Both sides are lower-cased, so "Line1.PRJ" matches "line1.prj"; folders are
                    // never treated as a clash.
                    ListViewFileModel? viewSourceItem = viewSourceItems.Where(e => !e.IsFolder && e.FileName.ToLower() == fileName.ToLower()).FirstOrDefault();
                    if (viewSourceItem is not null)
                    {
                        if (MessageBox.Show(string.Format(DialogResources.OverwriteMessage, fileName), DialogResources.OverwriteTitle, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.No)
                        {
                            // Declining the overwrite returns early, and the finally block still
                            // clears executing and re-enables the button.
                            return;
                        }

                        updatedAt = viewSourceItem.UpdatedAt;
                    }
                }

                if (this.TreeView.SelectedItem is TreeViewFolderModel selectedItem)
                {
                    // The cloud path is built with '/', for example "<tenantId>/plant/line1.prj"
                    // when the selected folder's FullPath is "<tenantId>/plant".
                    var path = selectedItem.FullPath + "/" + fileName;
                    try
                    {
                        // FilePath check for Save
                        if (Path.Combine(FilePathCollection.GetInstance().TempPath, fileName).Length > ElviviaService.ElviviaMaxPath)
                        {
                            throw new PathTooLongException();
                        }

                        // Check Invalid Chars for Save
                        if (Validator.ValidateFileNameString(fileName) == false)
                        {
                            throw new IOException();
                        }

                        updatedAt ??= DateTime.UtcNow;
                        // The upload source is the project path from SaveAsService, and the
                        // timestamp it returns becomes part of the result.
                        var updatedDateTime = await IndustrialCloudStorageService.UploadFileAsync(selectedItem.TenantId, path, updatedAt!.Value, SaveAsService.GetFilePath()).ConfigureAwait(false);
                        var displayPath = BlobFolderPathService.ConvertBlobPathToDisplayPath(path);
                        ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Success;
                        // OutArgument here has three fields, "displayPath|blobPath|updatedAt",
                        // with no local path, unlike the four fields written by OpenAsync.
                        ApplicationEnvironment.GetInstance().OperationResult.OutArgument = displayPath + "|" + path + "|" + updatedDateTime.ToString("yyyy-MM-ddTHH:mm:ss.fffffffZ");
                        this.executing = false;
                        this.Dispatcher.Invoke(() =>
                        {
                            try
                            { this.Close(); }
                            catch { }
                        });
                    }
                    catch (AggregateException ex)
                    {
                        foreach (var innerException in ex.InnerExceptions)
                        {
                            throw innerException;
                        }
                    }
                }
                else
                {
                    logger.WriteLog("TreeView.SelectedItem is null", Logger.LogType.Error);
                    // With no selected folder, a bare Exception routes to the general handler,
                    // which records InternalError and closes the dialog.
                    throw new Exception();
                }
            }
            catch (FileNotFoundException ex)
            {
                // FileNotFoundException derives from IOException, and this handler comes before
                // the IOException one. A missing file is therefore reported as NotFound and closes
                // the dialog instead of being treated as an invalid name.
                logger.WriteLog("File is not found: " + ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.NotFound;
                this.executing = false;
                _ = MessageBox.Show(DialogResources.NotFound, DialogResources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
                this.Dispatcher.Invoke(() =>
                {
                    try
                    { this.Close(); }
                    catch { }
                });
            }
            catch (UnauthorizedAccessException ex)
            {
                logger.WriteLog("Access denied: " + ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.AccessDenied;
                this.executing = false;
                this.Dispatcher.Invoke(() => MessageBox.Show(string.Format(DialogResources.AccessDenied, ex.Message), DialogResources.Title, MessageBoxButton.OK, MessageBoxImage.Warning));
                this.Dispatcher.Invoke(() =>
                {
                    try
                    { this.Close(); }
                    catch { }
                });
            }
            catch (PathTooLongException ex)
            {
                // A too-long path keeps the dialog open so a shorter name can be typed.
                logger.WriteLog("File path is too long: " + ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.FilePathExcedRange;
                this.executing = false;
                _ = MessageBox.Show(DialogResources.FilePathExcedRange, DialogResources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
            }
            catch (IOException ex)
            {
                logger.WriteLog("Invalid name: " + ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InvalidName;
                this.executing = false;
                _ = MessageBox.Show(DialogResources.InvalidName, DialogResources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
            }
            catch (IndustrialCloudHttpResponseException ex)
            {
                this.Dispatcher.Invoke(() => ex.ShowMessageBox());
            }
            catch (Exception ex)
            {
                logger.WriteLog(ex.Message, Logger.LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InternalError;
                this.executing = false;
                this.Dispatcher.Invoke(() => CloudWindowService.Show(DialogResources.InternalError));
                this.Dispatcher.Invoke(() =>
                {
                    try
                    { this.Close(); }
                    catch { }
                });
            }
            finally
            {
                this.executing = false;
                this.Dispatcher.Invoke(() =>
                {
                    this.OpenSaveButton.IsEnabled = true;
                    this.ProgressViewModel.Hide(this.executing);
                });
            }
        }

        /// <summary>
        /// Shows progress around the listing and hides it in finally, even if the listing throws.
        /// </summary>
        private async Task<ObservableCollection<ListViewFileModel>> ReloadFilesAsync(TreeViewFolderModel selectedItem)
        {
            using var logger = new Logger();

            try
            {
                this.ProgressViewModel.Show();
                return await this.GetListViewFileModelsAsync(selectedItem).ConfigureAwait(false);
            }
            finally
            {
                this.ProgressViewModel.Hide(this.executing);
            }
        }

        /// <summary>
        /// Lists a folder's children, keeping every subfolder but only the files accepted for the
        /// current mode. In Open mode a file needs a supported extension; in Save mode it must pass
        /// CheckOpenedProjectExtension against the project path. Errors are logged, and whatever
        /// was collected so far is returned, so callers never receive null.
        /// </summary>
        private async Task<ObservableCollection<ListViewFileModel>> GetListViewFileModelsAsync(TreeViewFolderModel folder)
        {
            using var logger = new Logger();
            var items = new ObservableCollection<ListViewFileModel>();
            try
            {
                var appList = await IndustrialCloudStorageService.GetFoldersAsync(folder.TenantId, folder.FullPath).ConfigureAwait(false);
                if (appList is not null)
                {
                    if (appList.Value is not null)
                    {
                        foreach (var folderChild in appList.Value)
                        {
                            var fileModel = ListViewFileModel.CreateListViewFileModel(folderChild);

                            // Folders are operation agnostic
                            if (fileModel.IsFolder)
                            {
                                items.Add(fileModel);
                            }

                            // Check support extension for open operation
                            else if (this.Mode == ModeDefinition.Open && ElviviaService.GetInstance().CheckSupportExtension(fileModel.Extention))
                            {
                                items.Add(fileModel);
                            }

                            // Check opend project for save operation
                            else if (this.Mode == ModeDefinition.Save && ElviviaService.GetInstance().CheckOpenedProjectExtension(fileModel.Extention, this.elviviaProjectPath))
                            {
                                items.Add(fileModel);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                logger.WriteLog(ex.Message, Logger.LogType.Error);
            }

            return items;
        }

        /// <summary>
        /// Fetches all tenants and keeps those the user is authorized for, one call per tenant in
        /// list order, then builds the roots. A missing tenant list raises NotFound and an empty
        /// authorized set raises Forbidden; InitializeAsync and MoveFolderAsync each catch these.
        /// </summary>
        private async Task<ObservableCollection<TreeViewFolderModel>> GetRootFolderListAsync(string blobPath)
        {
            using var logger = new Logger();
            var tenantsResponse = await IndustrialCloudStorageService.GetTenantsAsync().ConfigureAwait(false);
            if (tenantsResponse == null || tenantsResponse.Tenants == null)
            {
                throw new IndustrialCloudHttpResponseException(HttpStatusCode.NotFound, isRetryable: false);
            }

            // Extract only tenants which user is authorized.
            var authorizatedTenant = new List<TenantResponseData>();
            foreach (var tenant in tenantsResponse.Tenants)
            {
                var isAuthorized = await IndustrialCloudStorageService.AuthorizateTenant(tenant.TenantId).ConfigureAwait(false);
                if (isAuthorized is true)
                {
                    authorizatedTenant.Add(tenant);
                }
            }

            if (authorizatedTenant.Count == 0)
            {
                throw new IndustrialCloudHttpResponseException(HttpStatusCode.Forbidden, isRetryable: false);
            }

            return await this.GetRootFolderListAsync(authorizatedTenant.ToArray(), blobPath).ConfigureAwait(false);
        }

        /// <summary>
        /// Builds one root per tenant whose top-level listing is not null; tenants with a null
        /// listing are left out. Only the tenant whose id is parsed from blobPath receives
        /// blobPath. For example, "&lt;idB&gt;/plant" with tenants A and B gives A an empty path
        /// and B that path.
        /// </summary>
        private async Task<ObservableCollection<TreeViewFolderModel>> GetRootFolderListAsync(TenantResponseData[] tenants, string blobPath)
        {
            using var logger = new Logger();
            var rootItems = new ObservableCollection<TreeViewFolderModel>();

            Guid tenantId = Guid.Empty;
            if (!string.IsNullOrEmpty(blobPath))
            {
                tenantId = BlobFilePathService.GetTenantId(blobPath);
            }

            // Displays a list of folders for each tenant.
            foreach (var tenant in tenants)
            {
                var folders = await IndustrialCloudStorageService.GetFoldersAsync(tenant.TenantId, tenant.TenantId.ToString()).ConfigureAwait(false);
                if (folders is not null)
                {
                    if (tenant.TenantId != tenantId)
                    {
                        rootItems.Add(new TreeViewFolderModel(tenant, folders, string.Empty));
                    }
                    else
                    {
                        rootItems.Add(new TreeViewFolderModel(tenant, folders, blobPath));
                    }
                }
            }

            return rootItems;
        }

        /// <summary>
        /// Pressing Enter in the path box navigates to the typed display path; the returned task is
        /// not awaited.
        /// </summary>
        private void BlobPathTextBox_KeyUp(object sender, KeyEventArgs e)
        {
            using var logger = new Logger();
            if (e.Key == Key.Enter)
            {
                if (sender is TextBox tb)
                {
                    _ = this.MoveFolderAsync(tb.Text);
                }
            }
        }

        /// <summary>
        /// Converts the display path to a blob path, finds the tenant root and walks down to the
        /// folder. A missing tenant or folder surfaces as NotFound in the auto-hiding error bar
        /// rather than a modal box; other failures show the internal error window.
        /// </summary>
        private async Task MoveFolderAsync(string displayPath)
        {
            using var logger = new Logger();
            try
            {
                // use ProgressBar Controll
                this.ProgressViewModel.Show();

                // Convert to blobpath
                var blobPath = BlobFolderPathService.ConvertDisplayPathToBlobPath(displayPath);

                // Folder search by tenantid
                var tenantId = BlobFilePathService.GetTenantId(blobPath);
                var rootTenant = await this.FindRootTenantFolderAsync(tenantId).ConfigureAwait(false);

                // Select or reload subfolder
                this.ReloadSubFolderIfNotFound(rootTenant, blobPath);
            }
            catch (IndustrialCloudHttpResponseException ex)
            {
                _ = this.ShowErrorMessageAsync(ex.GetErrorMessage());
            }
            catch (Exception ex)
            {
                logger.WriteLog(ex.Message, Logger.LogType.Error);
                CloudWindowService.Show(DialogResources.InternalError);
            }
            finally
            {
                this.Dispatcher.Invoke(() => this.ProgressViewModel.Hide(this.executing));
            }
        }

        /// <summary>
        /// Searches the loaded roots first. If the tenant is absent, it reloads all roots with no
        /// start path, replaces RootItems and searches again; if the tenant is still absent, it
        /// throws NotFound.
        /// </summary>
        private async Task<TreeViewFolderModel> FindRootTenantFolderAsync(Guid tenantId)
        {
            using var logger = new Logger();
            var folder = this.RootItems.Where(e => e.TenantId == tenantId).FirstOrDefault();
            if (folder is null)
            {
                this.RootItems = await this.GetRootFolderListAsync(string.Empty).ConfigureAwait(false);
                folder = this.RootItems.Where(e => e.TenantId == tenantId).FirstOrDefault();
            }

            if (folder is null)
            {
                throw new IndustrialCloudHttpResponseException(HttpStatusCode.NotFound, isRetryable: false);
            }

            return folder;
        }

        /// <summary>
        /// Walks down from the tenant root one segment at a time, loading a node's subfolders only
        /// when none are loaded yet, and expands and selects each match. For example,
        /// "&lt;id&gt;/plant/line1" splits into three parts: part 0 is skipped because currentPath
        /// starts from the root's TenantId, then "&lt;id&gt;/plant" and "&lt;id&gt;/plant/line1"
        /// are matched against FullPath. A missing segment selects the deepest node reached and
        /// throws NotFound; a one-part path just selects the root.
        /// </summary>
        private void ReloadSubFolderIfNotFound(TreeViewFolderModel root, string blobPath)
        {
            using var logger = new Logger();

            TreeViewFolderModel current = root;
            string currentPath = root.TenantId.ToString();

            string[] path = blobPath.Split('/');
            if (path.Length > 1)
            {
                for (int i = 1; i < path.Length; i++)
                {
                    currentPath += "/" + path[i];
                    if (current.SubFolders.Count == 0)
                    {
                        current.ReloadSubFolders();
                    }

                    var next = current.SubFolders.Where(e => e.FullPath == currentPath).FirstOrDefault();
                    if (next is not null)
                    {
                        current.IsExpanded = true;
                        next.IsSelected = true;
                        current = next;
                    }
                    else
                    {
                        current.IsSelected = true;
                        throw new IndustrialCloudHttpResponseException(HttpStatusCode.NotFound, isRetryable: false);
                    }
                }
            }
            else
            {
                current.IsSelected = true;
            }
        }

        /// <summary>
        /// Makes the host window, identified by the stored handle, the owner of this dialog and
        /// positions the dialog. Failures here are ignored so that the dialog still opens.
        /// </summary>
        private void CloudFileDialogWindow_SourceInitialized(object sender, EventArgs e)
        {
            using var logger = new Logger();

            try
            {
                // Active window
                new WindowInteropHelper(this).Owner = ApplicationEnvironment.GetInstance().Hwnd;
                CloudWindowService.SetPosition(this);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Column headers cannot shrink below 20 units: any resize to 20 or less pins the width at
        /// 20.
        /// </summary>
        private void GridViewColumnHeader_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is GridViewColumnHeader header &&
                e.NewSize.Width <= 20)
            {
                e.Handled = true;
                header.Column.Width = 20;
            }
        }

        /// <summary>
        /// Enables the button only when a tree folder is selected, that folder's ItemType is not
        /// "rootfolder", and the trimmed base name in the name box passes Validator; the extension
        /// label is not part of this check.
        /// </summary>
        private void EnableOpenSaveButton()
        {
            if (this.TreeView.SelectedItem is not TreeViewFolderModel selectedItem ||
                selectedItem.ItemType == "rootfolder" ||
                Validator.ValidateFileNameString(this.FileNameTextBox.Text.Trim()) == false)
            {
                this.OpenSaveButton.IsEnabled = false;
                return;
            }

            this.OpenSaveButton.IsEnabled = true;
        }
    }
}
