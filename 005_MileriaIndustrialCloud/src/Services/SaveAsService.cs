/*
 * Reads the save-as file path from the first operation argument.
 */
using Mileria.IndustrialCloud.Environments;

namespace Mileria.IndustrialCloud.Services
{
    public static class SaveAsService
    {
        public static string GetFilePath()
        {
            return ApplicationEnvironment.GetInstance().OperationArgs[0];
        }
    }
}
