using Mileria.IndustrialCloud.Environments;

namespace Mileria.IndustrialCloud.Services
{
    public static class VersionService
    {
        /// <summary>
        /// The first operation argument is the blob path whose versions are listed.
        /// </summary>
        public static string GetFileBlobPath()
        {
            ApplicationEnvironment environment = ApplicationEnvironment.GetInstance();
            return environment.OperationArgs[0];
        }

    }
}
