// Stand-in for an AutoId RFID reader device (no device here): starts the reader UA server on
// opc.tcp://localhost:<port> (default 4840) until Enter is pressed.
using System;
using System.IO;
using NormeTra.UaBase;
using NormeTra.UaSchema;
using ApplicationType = NormeTra.UaSchema.ApplicationType;

namespace AutoIdReader
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? Int32.Parse(args[0]) : 4840;
            string pki = Path.Combine(Path.GetTempPath(), "AutoIdReader", "pki");
            AutoIdReaderServer server = Start(port, pki);

            Console.WriteLine("AutoId reader stand-in listening at opc.tcp://localhost:" + port);
            Console.WriteLine("Press <enter> to exit the program.");
            Console.ReadLine();
            server.Stop();
        }

        /// <summary>
        /// Starts the server on the loopback port with its own application instance (PKI folder given).
        /// </summary>
        public static AutoIdReaderServer Start(int port, string pkiPath)
        {
            ConfigurationInMemory configuration = new ConfigurationInMemory
            {
                ApplicationName = "AutoIdReader",
                ApplicationUri = "urn:localhost:AutoIdReader",
                ApplicationType = ApplicationType.Server,
                ProductName = "AutoIdReader",
                BaseAddresses = new ListOfBaseAddresses { "opc.tcp://localhost:" + port },
                SecurityProfiles = new ListOfSecurityProfiles { new SecurityProfile { ProfileUri = "http://opcfoundation.org/UA/SecurityPolicy#None", Enabled = true } }
            };

            configuration.SetSecurity(pkiPath, "CN=AutoIdReader/DC=localhost");

            ApplicationInstance application = new ApplicationInstance();
            application.SetApplicationSettings(configuration);

            AutoIdReaderServer server = new AutoIdReaderServer();
            application.Start(server, null, server);
            return server;
        }
    }
}
