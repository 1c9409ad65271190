/*
 * Uploads a file for the save operation and hands its new modification time back as text. The
 * getters read the file path, blob path and expected modification date from operation arguments 0,
 * 1 and 2.
 */
using System;
using System.Threading.Tasks;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Libraries;

namespace Mileria.IndustrialCloud.Services
{
    public static class SaveService
    {
        public static string GetFilePath()
        {
            return ApplicationEnvironment.GetInstance().OperationArgs[0];
        }

        public static string GetBlobPath()
        {
            return ApplicationEnvironment.GetInstance().OperationArgs[1];
        }

        public static DateTime GetModifiedDate()
        {
            // The text must match exactly, with seven fraction digits and literal T and Z; it is
            // taken as UTC and returned with Kind Utc.
            return DateTime.ParseExact(ApplicationEnvironment.GetInstance().OperationArgs[2], "yyyy-MM-ddTHH:mm:ss.fffffffZ", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal);
        }

        public static async Task<IndustrialCloudResult> Save(Guid tenantId, string blobPath, DateTime modifiedDate, string filePath)
        {
            using(Logger logger = new Logger("Save"))
            {

                var result = IndustrialCloudResult.Success;
                try
                {
                    // ConfigureAwait(false) lets the rest of this method run on a thread-pool
                    // thread rather than the caller's context.
                    var updatedDate = await IndustrialCloudStorageService.UploadFileAsync(tenantId, blobPath, modifiedDate, filePath).ConfigureAwait(false);

                    var environment = ApplicationEnvironment.GetInstance();
                    environment.OperationResult.OutArgument = $"{updatedDate:yyyy-MM-ddTHH:mm:ss.fffffffZ}";
                }
                catch (AggregateException e)
                {
                    // Rethrows only the first inner exception, so callers see its own type instead
                    // of AggregateException.
                    foreach (var inner in e.InnerExceptions)
                    {
                        throw inner;
                    }
                }
                // Always Success here; failures leave the method as exceptions instead.
                return result;
            }

        }
    }
}
