using System;

namespace OpcUaSimApi.Adapter
{
    // ReSharper disable once InheritdocConsiderUsage
    /// <summary>
    /// Exception thrown when connection fails to open
    /// </summary>
    public class OpenConnectionException : Exception
    {
        // ReSharper disable once InheritdocConsiderUsage
        /// <summary>
        /// Creates a new exception with a descriptive message
        /// </summary>
        public OpenConnectionException(string message) : base(message)
        {
        }
    }

    // ReSharper disable once InheritdocConsiderUsage
    /// <summary>
    /// Exception thrown when failing to load a valid license
    /// </summary>
    public class LicenseException : Exception
    {
        // ReSharper disable once InheritdocConsiderUsage
        /// <summary>
        /// Creates a new exception with a descriptive message
        /// </summary>
        public LicenseException(string message) : base(message)
        {
        }
    }
}
