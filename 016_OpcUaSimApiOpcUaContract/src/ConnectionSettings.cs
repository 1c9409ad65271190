using System;
using NormeTra.UaBase;

namespace OpcUaSimApi.OpcUaContract
{
    /// <summary>
    /// What <see cref="IOpcUaConnection.Open"/> needs to reach a server: its address, the user
    /// (empty for anonymous access), the operation timeout in ms and the reference type to browse.
    /// </summary>
    public class ConnectionSettings
    {
        public string Username { get; set; }
        public string Password { get; set; }
        public int Timeout { get; set; }
        public Uri EndpointUrl { get; set; }
        public NodeId BrowseReferences { get; set; }
    }
}
