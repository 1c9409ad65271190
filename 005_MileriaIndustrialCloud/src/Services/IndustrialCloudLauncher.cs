/*
 * Opens the storage service front end for a path through the shell and reports success or failure
 * as an IndustrialCloudResult.
 */
using System;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Properties;

namespace Mileria.IndustrialCloud.Services
{
    [ExcludeFromCodeCoverage]
    internal static class IndustrialCloudLauncher
    {
        internal static IndustrialCloudResult OpenStorageService(string path)
        {
            using (Logger logger = new Logger())
            {
                try
                {
                    // EscapeDataString also escapes slashes, so "T/share" is sent as
                    // "?path=T%2Fshare".
                    Process.Start(new ProcessStartInfo()
                    {
                        FileName = CloudEnvironment.GetInstance().StorageServiceFeUri + "?path=" + Uri.EscapeDataString(path),
                        UseShellExecute = true,
                    });
                }
                catch (Exception ex)
                {
                    // A failure to start is logged, shown in a warning box, and returned as
                    // ExecutionFailed instead of being thrown.
                    logger.WriteLog(ex.Message, Logger.LogType.Error);
                    MessageBox.Show(
                        Resources.ExecutionFailed,
                        Resources.Title,
                        MessageBoxButton.OK,
                        MessageBoxImage.Warning);

                    return IndustrialCloudResult.ExecutionFailed;
                }

                return IndustrialCloudResult.Success;
            }
        }
    }
}
