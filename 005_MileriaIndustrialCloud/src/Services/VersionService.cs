/*
 * Reads the file's blob path from the first operation argument.
 */
using Mileria.IndustrialCloud.Environments;

namespace Mileria.IndustrialCloud.Services
{
    public static class VersionService
    {
        public static string GetFileBlobPath()
        {
            return ApplicationEnvironment.GetInstance().OperationArgs[0];
        }

    }
}
