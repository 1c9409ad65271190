using System;
using System.ServiceProcess;
using Utilities;

namespace MelbeFen.Helper
{
    /// <summary>
    /// Auto mode: the GTAutoModeService that runs the conversions and the timer of the tool.
    /// The status check is complete; the timer belongs to the auto-mode work and is not
    /// written yet.
    /// </summary>
    public static class AutoModeTimer
    {
        public const string AutoModeServiceName = "GTAutoModeService";

        public static bool timerStarted;

        /// <summary>
        /// True when the auto-mode service is installed and running; otherwise tells the user
        /// and returns false.
        /// </summary>
        public static bool CheckAutoModeServiceStatus(ICustomDialogService dialogService)
        {
            try
            {
                using (var service = new ServiceController(AutoModeServiceName))
                {
                    if (service.Status == ServiceControllerStatus.Running)
                    {
                        return true;
                    }
                }
            }
            catch (Exception ex) when (ex is InvalidOperationException || ex is PlatformNotSupportedException)
            {
                Logger.Logger.Log(ex);
            }

            dialogService.ShowMessageBox(Properties.Resources.AutoModeServiceNotRunning_ErrMsg, MessageTypes.Error);
            return false;
        }

        public static void start()
        {
            throw new NotSupportedException();
        }
    }
}
