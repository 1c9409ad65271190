/*
 * Base for the cloud errors: each construction logs the most-derived type name and the message as
 * an error.
 */
using System;

namespace Mileria.IndustrialCloud.Exceptions
{
    public class IndustrialCloudException : Exception
    {
        public IndustrialCloudException(string message) : base(message)
        {
            using var logger = new Logger();
            logger.WriteLog(GetType().Name + " occurs: " + message, Logger.LogType.Error);

        }
    }
}
