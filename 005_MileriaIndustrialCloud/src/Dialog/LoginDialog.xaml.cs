/*
 * Signs the user in as soon as the window has loaded and records the outcome in the shared
 * OperationResult, whose Result App.Main returns as the exit code. An empty user id counts as
 * Unauthorized. An exception is logged, shown to the user and turned into InternalError. Only a
 * successful sign-in writes the user id back to the host through WritePipe.
 */
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Services;
using System;
using System.Windows;
using System.Windows.Interop;

namespace Mileria.IndustrialCloud.Dialog
{
    /// <summary>
    /// Page of the Login operation: signs in and hands the user name back to the host.
    /// </summary>
    public partial class LoginDialog : Window
    {
        public LoginDialog()
        {
            InitializeComponent();
            Title = Properties.Resources.Title;
            ProgressText.Text = Properties.Resources.AutoLoginMessage;
        }

        /// <summary>
        /// This is async void because it is an event handler; the window stays up with the progress
        /// text while LoginService.Login is awaited.
        /// </summary>
        private async void Window_Loaded(object sender, RoutedEventArgs e)
        {
            using (var logger = new Logger())
            {
                var operationResult = ApplicationEnvironment.GetInstance().OperationResult;
                try
                {
                    var userId = await LoginService.Login();
                    if (string.IsNullOrEmpty(userId))
                    {
                        operationResult.Result = IndustrialCloudResult.Unauthorized;
                    }
                    else
                    {
                        operationResult.Result = IndustrialCloudResult.Success;
                        operationResult.OutArgument = userId;
                        operationResult.WritePipe();
                    }
                }
                catch (Exception ex)
                {
                    logger.WriteLog(ex.Message, Logger.LogType.Error);
                    operationResult.Result = IndustrialCloudResult.InternalError;
                    CloudWindowService.Show(Properties.Resources.InternalError);
                }

                // The window closes after success, refusal and failure alike, so the page never
                // waits for the user.
                Close();
            }
        }

        /// <summary>
        /// The owner can be set only once the native window exists. Any failure in setting the
        /// owner or the position is ignored, and the window then shows without them.
        /// </summary>
        private void Window_SourceInitialized(object sender, EventArgs e)
        {
            try
            {
                new WindowInteropHelper(this).Owner = ApplicationEnvironment.GetInstance().Hwnd;
                CloudWindowService.SetPosition(this);
            }
            catch
            {
            }
        }
    }
}
