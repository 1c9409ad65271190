/*
 * Lists the stored versions of one cloud blob file and lets the user download a chosen version to
 * open or compare it. The constructor resolves the blob path into the shared
 * ApplicationEnvironment, builds the path service from it, then starts InitializeAsync without
 * awaiting it; that method logs in and fills the list, and Reload runs it again. Open and Compare
 * both go through DownloadVersionAsync, which asks for a save path, downloads, records the result
 * and out argument, and closes. The OperationResult singleton carries the outcome between
 * handlers, and Window_Closing turns an unset outcome into Canceled and writes it to the pipe.
 */
using Mileria.IndustrialCloud.Dialog.ViewModels;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Exceptions;
using Mileria.IndustrialCloud.Libraries;
using Mileria.IndustrialCloud.Models;
using Mileria.IndustrialCloud.Services;
using Microsoft.Win32;
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using static Mileria.IndustrialCloud.Logger;

namespace Mileria.IndustrialCloud.Dialog
{
    /// <summary>
    /// Interaction logic for CloudVersionDialog.xaml
    /// </summary>
    public partial class CloudVersionDialog : Window
    {
        /// <summary>
        /// The numeric values become the prefix of OperationResult.OutArgument, for example "2|..."
        /// after a comparison download.
        /// </summary>
        public enum VersionDialogResult
        {
            Cancel = 0,
            Open = 1,
            Compare = 2
        }

        /// <summary>
        /// Supplies the tenant id, file and folder names and BlobPath used for both listing and
        /// downloading.
        /// </summary>
        private readonly BlobFilePathService blobFilePathService;
        /// <summary>
        /// Header that currently shows a sort arrow; its arrow is removed when any header is
        /// clicked, so at most one arrow is visible.
        /// </summary>
        private GridViewColumnHeader lastClickedHeader;
        public CloudVersionDialog()
        {
            // File拡張子で動作を変えるためBlobパスを事前に確認する
            ApplicationEnvironment.GetInstance().BlobFilePath = VersionService.GetFileBlobPath();

            InitializeComponent();

            // Must come after the blob path is stored above, because the service is built from
            // that value.
            this.blobFilePathService = new BlobFilePathService(ApplicationEnvironment.GetInstance().BlobFilePath);

            CloudFileList = new ListViewFileListModel();
            ProgressViewModel = new ProgressViewModel();

            ProgressGrid.DataContext = ProgressViewModel;
            FileIconImage.Source = Converter.ConvertBitmaptToBitmapImage(ElviviaService.GetInstance().GetIcon());
            FolderIconImage.Source = new System.Windows.Media.Imaging.BitmapImage(new System.Uri("/IndustrialCloudLibraryCore;component/Resources/folder.png", System.UriKind.Relative));
            ReloadIconImage.Source = new System.Windows.Media.Imaging.BitmapImage(new System.Uri("/IndustrialCloudLibraryCore;component/Resources/refresh.png", System.UriKind.Relative));

            this.FileTextBlock.Text = this.blobFilePathService.GetFileName();

            // The task is not awaited, so the window opens while login and listing run.
            // InitializeAsync runs on the UI thread up to its first await and reports its own
            // failures in its catch blocks.
            this.InitializeAsync().ConfigureAwait(false);
        }

        public ListViewFileListModel CloudFileList { get; set; }
        public ProgressViewModel ProgressViewModel { get; set; }


        /// <summary>
        /// After the first ConfigureAwait(false) await the code may continue off the UI thread,
        /// which is why control updates and Close go through Dispatcher.Invoke.
        /// </summary>
        private async Task InitializeAsync()
        {
            using var logger = new Logger();
            try
            {
                this.ProgressViewModel.Show();

                this.Dispatcher.Invoke(() =>
                {
                    // Both buttons stay disabled until a row selection fires
                    // FileListView_SelectionChanged.
                    this.OpenButton.IsEnabled = false;
                    this.DiffButton.IsEnabled = false;
                });

                try
                {
                    var result = await LoginService.Login().ConfigureAwait(false);
                    // A null or empty login result closes the dialog with Unauthorized. Close
                    // raises Window_Closing, which writes that result to the pipe, and the finally
                    // block still hides the progress overlay.
                    if (string.IsNullOrEmpty(result))
                    {
                        ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Unauthorized;
                        this.Dispatcher.Invoke(() => this.Close());
                        return;
                    }

                    var blobFolderFullPath = this.blobFilePathService.GetFolderFullPath();
                    var items = await this.GetVersionAsync().ConfigureAwait(false);
                    // Folder text and list items are set in one dispatcher call, so they appear
                    // together.
                    this.Dispatcher.Invoke(() =>
                    {
                        this.FolderTextBlock.Text = blobFolderFullPath;
                        this.CloudFileList.Items = items;
                        this.FileListView.ItemsSource = this.CloudFileList.Items;
                    });
                }
                catch (AggregateException ae) when (ae.InnerException != null)
                {
                    // ReSharper disable once PossibleIntendedRethrow
                    throw (ae.InnerException);
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                logger.WriteLog(ex.Message, LogType.Error);
                // Every failure branch here sets a result code before closing, so Window_Closing
                // keeps it instead of replacing it with Canceled.
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.AccessDenied;
                this.Dispatcher.Invoke(() =>
                    CloudWindowService.Show(string.Format(Properties.Resources.AccessDenied, ex.Message)));
                this.Dispatcher.Invoke(() => this.Close());
                return;
            }
            catch (IndustrialCloudHttpResponseException ex)
            {
                // The HTTP exception supplies its own result code and shows its own message, and
                // this branch writes no log.
                ApplicationEnvironment.GetInstance().OperationResult.Result = ex.GetResultCode();
                this.Dispatcher.Invoke(() => ex.ShowMessageBox());
                this.Dispatcher.Invoke(() => this.Close());
                return;
            }
            catch (Exception ex)
            {
                logger.WriteLog(ex.Message, LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InternalError;
                this.Dispatcher.Invoke(() => CloudWindowService.Show(Properties.Resources.InternalError));
                this.Dispatcher.Invoke(() => this.Close());
                return;
            }
            finally
            {
                // Runs on every exit, including the early returns after Close.
                this.Dispatcher.Invoke(() => this.ProgressViewModel.Hide());
            }
        }

        /// <summary>
        /// Sorts by the property named in the clicked header's Tag, and ignores headers without a
        /// string Tag.
        /// </summary>
        private void FileListViewHeader_MouseClick(object sender, RoutedEventArgs e)
        {
            GridViewColumnHeader header = sender as GridViewColumnHeader;
            if (header != null && header.Tag is string propertyName)
            {
                if (this.lastClickedHeader != null)
                {
                    this.lastClickedHeader.Column.HeaderTemplate = null;
                }

                // For a column with no current sort description, FirstOrDefault returns a default
                // SortDescription whose Direction is Ascending. As a result, the first click on a
                // column sorts it descending with the down arrow, and the next click sorts it
                // ascending with the up arrow.
                var currentSortDirection = this.FileListView.Items.SortDescriptions.FirstOrDefault(sd => sd.PropertyName == propertyName).Direction;
                if (currentSortDirection == System.ComponentModel.ListSortDirection.Ascending)
                {
                    // Clearing first leaves only one sort key, so rows are ordered by the last
                    // clicked column alone.
                    this.FileListView.Items.SortDescriptions.Clear();
                    this.FileListView.Items.SortDescriptions.Add(new System.ComponentModel.SortDescription(propertyName, System.ComponentModel.ListSortDirection.Descending));
                    header.Column.HeaderTemplate = (DataTemplate)this.Resources["HeaderTemplateArrowDown"];
                }
                else
                {
                    this.FileListView.Items.SortDescriptions.Clear();
                    this.FileListView.Items.SortDescriptions.Add(new System.ComponentModel.SortDescription(propertyName, System.ComponentModel.ListSortDirection.Ascending));
                    header.Column.HeaderTemplate = (DataTemplate)this.Resources["HeaderTemplateArrowUp"];
                }

                this.lastClickedHeader = header;
            }
        }

        private void FileListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Enables Open on any selection change. Both click handlers check SelectedItem again,
            // so clicking Open with nothing selected does nothing.
            this.OpenButton.IsEnabled = true;
            this.DiffButton.IsEnabled = ElviviaService.GetInstance().CheckSupportComparison();
        }

        private void DiffButton_Click(object sender, RoutedEventArgs e)
        {
            using (new Logger())
            {
                if (this.FileListView.SelectedItem is ListViewFileModel file)
                {
                    // Invoke runs the lambda, which starts DownloadVersionAsync on the UI thread
                    // and hands back its task unawaited; the method catches its own failures.
                    this.Dispatcher.Invoke(() => this.DownloadVersionAsync(file, VersionDialogResult.Compare));
                }
            }
        }

        private void OpenButton_Click(object sender, RoutedEventArgs e)
        {
            using (new Logger())
            {
                if (this.FileListView.SelectedItem is ListViewFileModel file)
                {
                    this.Dispatcher.Invoke(() => this.DownloadVersionAsync(file, VersionDialogResult.Open));
                }
            }
        }

        /// <summary>
        /// Runs on the UI thread until the download await. After that, Close and the button updates
        /// go through the dispatcher.
        /// </summary>
        private async Task DownloadVersionAsync(ListViewFileModel file, VersionDialogResult operation)
        {
            using var logger = new Logger();
            try
            {
                this.ProgressViewModel.Show();
                this.OpenButton.IsEnabled = false;
                this.DiffButton.IsEnabled = false;

                // Filled inside the dialog lambda. It stays empty if the user cancels, which ends
                // the method below with no result set and the dialog left open.
                var savePath = string.Empty;
                this.Dispatcher.Invoke(() =>
                {
                    var saveFileDialog = new Microsoft.Win32.SaveFileDialog();
                    saveFileDialog.Filter = ElviviaService.GetInstance().GetFilterSring();
                    saveFileDialog.FileName = this.FileTextBlock.Text; 
                    var dialogResult = saveFileDialog.ShowDialog();
                    if (dialogResult.HasValue && dialogResult.Value)
                    {
                        savePath = saveFileDialog.FileName;
                    }

                    // An empty path from a canceled dialog passes this check. A chosen path longer
                    // than ElviviaMaxPath throws here, and Invoke passes the exception on to the
                    // PathTooLongException catch below.
                    if (savePath.Length > Services.ElviviaService.ElviviaMaxPath)
                    {
                        throw new PathTooLongException();
                    }
                });

                if (string.IsNullOrEmpty(savePath))
                {
                    return;
                }

                // Downloads the version picked by the row's tenant and UpdatedAt within this blob
                // path. The returned string is logged, placed in the out argument, and passed to
                // OpenElvivia.
                var result = await IndustrialCloudStorageService.DownloadVersionAsync(file.TenantId, this.blobFilePathService.BlobPath, file.UpdatedAt, savePath).ConfigureAwait(false);
                logger.WriteLog($"Download success: {result}", LogType.Information);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Success;

                if (operation == VersionDialogResult.Open)
                {
                    // Out argument format is "<operation number>|<result>", for example "1|"
                    // followed by the result for Open.
                    ApplicationEnvironment.GetInstance().OperationResult.OutArgument = $"{(int)VersionDialogResult.Open}|{result}";
                    // Queued rather than run inline, so the Close call below does not wait for the
                    // file to open.
                    this.Dispatcher.InvokeAsync(() => ElviviaService.GetInstance().OpenElvivia(result));
                }
                else if (operation == VersionDialogResult.Compare)
                {
                    ApplicationEnvironment.GetInstance().OperationResult.OutArgument = $"{(int)VersionDialogResult.Compare}|{result}";
                }

                this.Dispatcher.Invoke(() => this.Close());
            }
            catch (UnauthorizedAccessException ex)
            {
                logger.WriteLog($"Access denied: {ex.Message}", LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.AccessDenied;
                MessageBox.Show(string.Format(Properties.Resources.AccessDenied, ex.Message), Properties.Resources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
                this.Dispatcher.Invoke(() => this.Close());
                return;
            }
            catch (PathTooLongException ex)
            {
                // The compiler requires this catch to come before the IOException catch, because
                // PathTooLongException derives from IOException. This branch and the next leave
                // the dialog open so the user can try again.
                logger.WriteLog($"File path is too long: {ex.Message}", LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.FilePathExcedRange;
                MessageBox.Show(Properties.Resources.FilePathExcedRange, Properties.Resources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
                return;
            }
            catch (IOException ex)
            {
                logger.WriteLog($"Invalid name: {ex.Message}", LogType.Error);
                // Any other IOException raised in the try block is reported as an invalid name.
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InvalidName;
                MessageBox.Show(Properties.Resources.InvalidName, Properties.Resources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
                return;
            }
            catch (IndustrialCloudHttpResponseException ex)
            {
                // Only shows the message: the result code is left as it was and the dialog stays
                // open.
                ex.ShowMessageBox();
                return;
            }
            catch (Exception ex)
            {
                logger.WriteLog(ex.Message, LogType.Error);
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InternalError;
                CloudWindowService.Show(Properties.Resources.InternalError);
                this.Dispatcher.Invoke(() => this.Close());
                return;
            }
            finally
            {
                // Also runs after a successful close. Compare is re-enabled only if comparison is
                // supported, the same check made on selection.
                this.Dispatcher.Invoke(() =>
                {
                    this.OpenButton.IsEnabled = true;
                    this.DiffButton.IsEnabled = ElviviaService.GetInstance().CheckSupportComparison();
                    this.ProgressViewModel.Hide();
                });
            }
        }

        private void CancelButton_Click(object sender, RoutedEventArgs e)
        {
            using (new Logger())
            {
                // Sets Canceled explicitly, so Window_Closing writes it without needing its
                // fallback.
                ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Canceled;
                this.Dispatcher.Invoke(() => Close());
            }
        }

        /// <summary>
        /// Numbers the versions from the entry count down to 1 in response order, so the first
        /// entry gets the highest number. For example, three entries get 3, 2 and 1.
        /// </summary>
        private async Task<ObservableCollection<ListViewFileModel>> GetVersionAsync()
        {
            using var logger = new Logger();

            var listViewModel = new ObservableCollection<ListViewFileModel>();
            var tenantId = this.blobFilePathService.GetTenantId();
            var blobPath = this.blobFilePathService.BlobPath;
            VersionResponseData[] apires = null;
            // A null Value gives an empty list instead of an error.
            apires = (await IndustrialCloudStorageService.GetVersionsAsync(tenantId, blobPath).ConfigureAwait(false)).Value;
            if (apires != null)
            {
                var currentVersion = apires.Length;
                foreach (var res in apires.ToList())
                {
                    var versionModel = ListViewFileModel.CerateListViewFileModelForVersionList(res);
                    versionModel.Version = currentVersion--;
                    // Stored on each row because DownloadVersionAsync reads the tenant from the
                    // selected row.
                    versionModel.TenantId = tenantId;
                    listViewModel.Add(versionModel);
                }
            }

            return listViewModel;
        }

        private void ReloadButton_Click(object sender, RoutedEventArgs e)
        {
            // Repeats login and listing in full, and the returned task is not awaited.
            this.Dispatcher.Invoke(() => this.InitializeAsync());
        }

        private void Window_SourceInitialized(object sender, EventArgs e)
        {
            using (new Logger())
            {
                try
                {
                    // Makes the native host window this dialog's owner. Any failure here or in
                    // SetPosition is swallowed, so the dialog still opens.
                    new WindowInteropHelper(this).Owner = ApplicationEnvironment.GetInstance().Hwnd;

                    // ウィンドウの中心位置を取得
                    CloudWindowService.SetPosition(this);
                }
                catch
                {
                    // 処理なし
                }
            }
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            using (new Logger())
            {
                if (!e.Cancel)
                {
                    // A close with neither a result nor an out argument, such as the title-bar
                    // close button, becomes Canceled. A close that already has a result code or an
                    // out argument is left unchanged.
                    if (ApplicationEnvironment.GetInstance().OperationResult.Result == IndustrialCloudResult.NotSet &&
                        string.IsNullOrEmpty(ApplicationEnvironment.GetInstance().OperationResult.OutArgument))
                    {
                        ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Canceled;
                    }

                    // A close that has a result after the check above writes it to the pipe,
                    // including the cancel set just above.
                    if (ApplicationEnvironment.GetInstance().OperationResult.Result != IndustrialCloudResult.NotSet)
                    {
                        ApplicationEnvironment.GetInstance().OperationResult.WritePipe();
                    }
                }
            }
        }

        private void GridViewColumnHeader_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is GridViewColumnHeader columnHeader)
            {
                // Keeps a column from being dragged out of sight; a resize to width 5 is reset to
                // 20.
                if (e.NewSize.Width <= 20)
                {
                    e.Handled = true;
                    columnHeader.Column.Width = 20;
                }
            }
        }
    }
}
