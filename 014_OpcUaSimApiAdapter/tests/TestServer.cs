/*
 * Hosts an OPC UA server inside the test process for the adapter tests and gives them its URL. The
 * constructor picks a free port, builds an in-memory configuration with only the None security
 * profile, and starts the server. ReactorServer adds a node manager that imports the nodeset once
 * the root node manager is up. Dispose stops the server and removes the temporary PKI folder.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using NormeTra.UaBase;
using NormeTra.UaSchema;
using ApplicationType = NormeTra.UaSchema.ApplicationType;
using NormeTra.UaServer;

namespace OpcUaSimApi.Adapter.Tests
{
    /// <summary>
    /// A UA server of the NormeTra server framework in this process, on a free loopback port, serving
    /// Reactor.NodeSet2.xml (its namespace gets index 2).
    /// </summary>
    public sealed class TestServer : IDisposable
    {
        /// <summary>
        /// There is one folder per fixture instance, so fixtures never share certificate stores.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "simapi-" + Guid.NewGuid().ToString("N"));
        private readonly ReactorServer server = new ReactorServer();

        private class ReactorServer : ServerManager
        {
            /// <summary>
            /// The import runs inside this hook, so the Reactor nodes exist by the time the server
            /// is started.
            /// </summary>
            protected override void OnRootNodeManagerStarted(RootNodeManager nodeManager)
            {
                var reactor = new BaseNodeManager(this);
                reactor.Startup();
                reactor.ImportUaNodeset(new FileInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Reactor.NodeSet2.xml")));
            }
        }

        public TestServer()
        {
            // Port 0 lets the operating system pick a free port. The listener is stopped at once
            // so the server can bind that port itself.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Url = "opc.tcp://localhost:" + ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            var configuration = new ConfigurationInMemory
            {
                ApplicationName = "ReactorServer",
                ApplicationUri = "urn:localhost:OpcUaSimApi:ReactorServer",
                ApplicationType = ApplicationType.Server,
                ProductName = "OpcUaSimApi.Adapter.Tests",
                BaseAddresses = new ListOfBaseAddresses { Url },
                SecurityProfiles = new ListOfSecurityProfiles { new SecurityProfile { ProfileUri = "http://opcfoundation.org/UA/SecurityPolicy#None", Enabled = true } }
            };
            // Certificate stores go under the fixture's temporary folder, which Dispose deletes.
            configuration.SetSecurity(Path.Combine(folder, "pki"), "CN=ReactorServer/DC=localhost");

            var application = new ApplicationInstance();
            application.SetApplicationSettings(configuration);
            application.Start(server, null, server);
        }

        public string Url { get; }

        public void Dispose()
        {
            server.Stop();
            // An IOException from the delete is ignored, so cleanup never fails the fixture.
            try { Directory.Delete(folder, true); } catch (IOException) { }
        }
    }
}
