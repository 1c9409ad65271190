// Stand-in for the UA SDK's discovery client (the SDK is not available): asks a server over the
// loopback transport for its application description and its endpoints.
using System;
using System.Collections.Generic;
using NormeTra.UaBase;

namespace NormeTra.UaClient
{
    /// <summary>
    /// Finds servers and their endpoints.
    /// </summary>
    public partial class Discovery : IDisposable
    {
        private const int Timeout = 10000;

        public Discovery(ApplicationInstanceBase application)
        {
            Application = application;
        }

        public ApplicationInstanceBase Application { get; private set; }

        /// <summary>
        /// Returns the applications the server at the discovery URL knows (itself).
        /// </summary>
        public List<ApplicationDescription> FindServers(string discoveryUrl)
        {
            List<ApplicationDescription> servers = new List<ApplicationDescription>();
            LoopbackMessage response = Call(discoveryUrl, LoopbackService.FindServers);
            for (int count = response.Reader.ReadInt32(); count > 0; count--) servers.Add(response.ReadApplication());
            return servers;
        }

        /// <summary>
        /// Returns the endpoints of the server at the discovery URL.
        /// </summary>
        public List<EndpointDescription> GetEndpoints(string discoveryUrl)
        {
            List<EndpointDescription> endpoints = new List<EndpointDescription>();
            LoopbackMessage response = Call(discoveryUrl, LoopbackService.GetEndpoints);
            for (int count = response.Reader.ReadInt32(); count > 0; count--) endpoints.Add(response.ReadEndpoint());
            return endpoints;
        }

        private static LoopbackMessage Call(string discoveryUrl, LoopbackService service)
        {
            // a server given as host:port (012's Node field) is reached over opc.tcp.
            if (discoveryUrl.IndexOf("://", StringComparison.Ordinal) < 0) discoveryUrl = "opc.tcp://" + discoveryUrl;

            using (LoopbackConnection connection = LoopbackConnection.Connect(new Uri(discoveryUrl), Timeout))
            {
                connection.StartReading();
                LoopbackMessage request = connection.CreateRequest(service);
                request.WriteString(discoveryUrl);
                return connection.Invoke(request, Timeout);
            }
        }

        public void Dispose()
        {
        }
    }
}
