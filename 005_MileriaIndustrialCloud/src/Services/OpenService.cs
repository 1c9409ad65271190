/*
 * Reads the first operation argument as a Guid; malformed text makes the Guid constructor throw.
 */
using Mileria.IndustrialCloud.Environments;
using System;

namespace Mileria.IndustrialCloud.Services
{
    public static class OpenService
    {
        public static Guid GetGuid()
        {
            return new Guid(ApplicationEnvironment.GetInstance().OperationArgs[0]);
        }
    }
}
