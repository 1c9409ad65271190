/*
 * A progress window that starts a cloud save as soon as it is built and closes itself when the
 * save finishes. The constructor reads the target file, blob path and modified date from
 * SaveService, then logs in, checks the path, uploads the file and stores an IndustrialCloudResult
 * in the shared ApplicationEnvironment operation result. Each kind of failure maps to its own
 * result code and shows a dialog with a link to the file. Window_Closing cancels every close
 * request, so CloseWindow, which removes that handler first, is the only way the window closes.
 */
using Mileria.IndustrialCloud.Dialog;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Exceptions;
using Mileria.IndustrialCloud.Libraries;
using Mileria.IndustrialCloud.Models;
using Mileria.IndustrialCloud.Services;
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Interop;

namespace Mileria.IndustrialCloud.Dialog
{
    /// <summary>
    /// CloudProgress.xaml の相互作用ロジック
    /// </summary>
    public partial class CloudProgress : Window
    {



        public CloudProgress()
        {
            string filePath = SaveService.GetFilePath();
            string blobPath = SaveService.GetBlobPath();
            DateTime modifiedDate = SaveService.GetModifiedDate();
            // The tenant id is the first segment of the blob path, as in "<guid>/folder/file". A
            // segment that is not a GUID throws here, before the try block, so none of the
            // handlers below catch it.
            Guid tenantId = new Guid(blobPath.Split('/').First<string>());
            this.InitializeComponent();
            // On the UI thread this runs the async lambda at once and hands back its Task, which
            // is discarded, so the constructor returns at the first await.
            _ = base.Dispatcher.Invoke(async () =>
            {
                using (Logger logger = new Logger(".ctor"))
                {
                    try
                    {

                        // ConfigureAwait(false) lets the rest of the lambda run off the UI thread,
                        // which is why every dialog and the close below are marshalled through the
                        // Dispatcher. A null or empty login result counts as unauthorized.
                        if (String.IsNullOrEmpty(await LoginService.Login().ConfigureAwait(false)))
                        {

                            ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.Unauthorized;
                            CloseWindow();
                            return;
                        }
                        if (filePath.Length > ElviviaService.ElviviaMaxPath)
                        {
                            throw new PathTooLongException();
                        }

                        // A bad file name is raised as a bare IOException so that it lands in the
                        // InvalidName handler.
                        if (!Validator.ValidateFileNameString(Path.GetFileName(filePath)))
                        {
                            throw new IOException();
                        }

                        // Only a successful save is written to the pipe; other results stay in
                        // OperationResult for the caller.
                        ApplicationEnvironment.GetInstance().OperationResult.Result = await SaveService.Save(tenantId, blobPath, modifiedDate, filePath).ConfigureAwait(false);
                        if (ApplicationEnvironment.GetInstance().OperationResult.Result == IndustrialCloudResult.Success)
                        {
                            ApplicationEnvironment.GetInstance().OperationResult.WritePipe();
                        }


                    }
                    catch (PathTooLongException ex)
                    {
                        logger.WriteLog("File path is too long: " + ex.Message, Logger.LogType.Error);
                        ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.FilePathExcedRange;
                        Dispatcher.Invoke(() =>
                        {
                            CloudWindowService.ShowWithFileLink(Properties.Resources.FilePathExcedRange, filePath);
                        });
                    }
                    catch (FileNotFoundException ex)
                    {
                        logger.WriteLog("File is not found: " + ex.Message, Logger.LogType.Error);
                        ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.NotFound;
                        Dispatcher.Invoke(() =>
                        {
                            CloudWindowService.ShowWithFileLink(Properties.Resources.NotFound, filePath);
                        });
                    }
                    catch (IOException ex)
                    {
                        logger.WriteLog("Invalid name: " + ex.Message, Logger.LogType.Error);
                        ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InvalidName;
                        Dispatcher.Invoke(() =>
                        {
                            CloudWindowService.ShowWithFileLink(Properties.Resources.InvalidName, filePath);
                        });
                    }
                    catch (IndustrialCloudHttpResponseException ex)
                    {
                        // The HTTP exception supplies its own result code and message.
                        ApplicationEnvironment.GetInstance().OperationResult.Result = ex.GetResultCode();
                        base.Dispatcher.Invoke(delegate
                        {
                            CloudWindowService.ShowWithFileLink(ex.GetErrorMessage(), filePath);
                        });
                    }
                    catch (UnauthorizedAccessException ex)
                    {
                        logger.WriteLog(ex.Message, Logger.LogType.Error);
                        ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.AccessDenied;
                        base.Dispatcher.Invoke(delegate
                        {
                            // The AccessDenied resource is a format string, and the exception
                            // message is inserted into it.
                            CloudWindowService.ShowWithFileLink(string.Format(Properties.Resources.AccessDenied, ex.Message), filePath);
                        });
                    }
                    catch (Exception ex)
                    {
                        logger.WriteLog(ex.Message, Logger.LogType.Error);
                        ApplicationEnvironment.GetInstance().OperationResult.Result = IndustrialCloudResult.InternalError;
                        base.Dispatcher.Invoke(delegate
                        {
                            CloudWindowService.ShowWithFileLink(Properties.Resources.InternalError, filePath);
                        });
                    }
                    finally
                    {
                        // Runs on every path, including the early return after a failed login, so
                        // the window always ends up closed.
                        CloseWindow();
                    }
                }
            });

        }
        public void CloseWindow()
        {
            base.Dispatcher.Invoke(delegate
            {
                // Without unhooking, Window_Closing would cancel this Close as well.
                Closing -= Window_Closing;
                base.Close();
            });
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            // Blocks the user from closing the window, for example with the close button, while
            // the save is still running.
            e.Cancel = true;
        }

        private void Window_SourceInitialized(object sender, EventArgs e)
        {
            using (new Logger("Window_SourceInitialized"))
            {
                try
                {
                    // Ties the window to the host window's handle. If this or the positioning
                    // throws, the error is swallowed and the window opens unowned.
                    new WindowInteropHelper(this).Owner = ApplicationEnvironment.GetInstance().Hwnd;
                    CloudWindowService.SetPosition(this);
                }
                catch { return; }

            }
        }
    }
}
