/*
 * Tests ApplicationInstance start-up against configurations whose certificate stores live in a
 * temporary folder. xUnit creates a new class instance for each test, so each test gets its own
 * folder, which Dispose removes. The tests cover saving and reloading a configuration file, the
 * endpoints a start builds with and without a certificate, and reuse of an auto-created
 * certificate. They also cover finding a certificate through a localhost subject, the
 * untrusted-certificate prompt with its persisted acceptance, and the demo-mode hook.
 * CreateServerConfiguration supplies the shared server settings, and StartWithCertificate starts
 * an instance that creates its certificate when none exists.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using NormeTra.UaBase;
using NormeTra.UaSchema;
using ApplicationType = NormeTra.UaSchema.ApplicationType;
using Xunit;

namespace NormeTra.Tests
{
    /// <summary>
    /// Starts of 018's ApplicationInstanceBase (through ApplicationInstance) on configurations with the PKI in a
    /// temporary folder.
    /// </summary>
    public class ApplicationInstanceTests : IDisposable
    {
        /// <summary>
        /// Port 4840 appears in the endpoint URLs, where a start replaces localhost with the
        /// machine's host name.
        /// </summary>
        private const string BaseAddress = "opc.tcp://localhost:4840";
        private readonly string m_folder = Path.Combine(Path.GetTempPath(), "normetra-tests-" + Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            // Not every test creates the folder, so it is checked before it is deleted.
            if (Directory.Exists(m_folder))
            {
                Directory.Delete(m_folder, true);
            }
        }

        /// <summary>
        /// The pki argument gives a second instance within one test its own stores, as "peer" does
        /// in the trust test.
        /// </summary>
        private ConfigurationInMemory CreateServerConfiguration(string pki = "pki")
        {
            ConfigurationInMemory configuration = new ConfigurationInMemory()
            {
                ApplicationName = "TestServer",
                ApplicationUri = "urn:localhost:NormeTra:TestServer",
                ApplicationType = ApplicationType.Server,
                ProductName = "NormeTra Tests",
                BaseAddresses = new ListOfBaseAddresses() { BaseAddress }
            };

            // The tests expect own/certs, own/private and trusted/certs folders to appear under
            // this PKI root.
            configuration.SetSecurity(Path.Combine(m_folder, pki), "CN=TestServer/O=NormeTra/DC=localhost");
            return configuration;
        }

        private class RecordingApplication : ApplicationInstance
        {
            /// <summary>
            /// Counts calls to the hook; the override then calls the base method so the default
            /// handling still runs.
            /// </summary>
            public int DemoModeCalls;

            protected override void ApplicationInDemoMode(ApplicationLicense license)
            {
                DemoModeCalls++;
                base.ApplicationInDemoMode(license);
            }
        }

        [Fact]
        public void SavedConfigurationFileLoadsBack()
        {
            string file = Path.Combine(m_folder, "TestServer.Config.xml");
            // Created first so that Save can write the file into it.
            Directory.CreateDirectory(m_folder);

            SecuredApplicationFile configuration = new SecuredApplicationFile()
            {
                ApplicationName = "TestServer",
                ApplicationUri = "urn:localhost:NormeTra:TestServer",
                ApplicationType = ApplicationType.ClientAndServer,
                BaseAddresses = new ListOfBaseAddresses() { BaseAddress },
                ApplicationCertificate = new CertificateIdentifier() { StorePath = "%LocalApplicationData%/NormeTra/pki/own", SubjectName = "CN=TestServer" },
                ConfigurationFile = file
            };

            // TraceSettings is set after the initializer and must still be written out and read
            // back.
            configuration.TraceSettings = new TraceSettings() { MasterTraceEnabled = true, DefaultTraceLevel = NormeTra.UaSchema.TraceLevel.Warning, TraceFile = "test.log" };
            configuration.Save();

            SecuredApplicationFile loaded = SecuredApplicationFile.Load(file);

            Assert.Equal("TestServer", loaded.ApplicationName);
            Assert.Equal(ApplicationType.ClientAndServer, loaded.ApplicationType);
            Assert.Equal(new[] { BaseAddress }, loaded.BaseAddresses.ToArray());
            Assert.Equal("CN=TestServer", loaded.ApplicationCertificate.SubjectName);
            Assert.Equal(file, loaded.ConfigurationFile);
            Assert.Equal("test.log", loaded.TraceSettings.TraceFile);
            Assert.Equal(NormeTra.UaSchema.TraceLevel.Warning, loaded.TraceSettings.DefaultTraceLevel);
            // ServerSettings was never set, so it must still be null after loading.
            Assert.Null(loaded.ServerSettings);
        }

        [Fact]
        public void StartFromConfigurationFileBuildsNoneEndpoint()
        {
            string file = Path.Combine(m_folder, "TestServer.Config.xml");
            Directory.CreateDirectory(m_folder);
            // The file-based configuration copies the in-memory server settings, so its
            // certificate stores also sit in the temporary folder.
            SecuredApplicationFile saved = new SecuredApplicationFile() { ConfigurationFile = file };
            ConfigurationInMemory source = CreateServerConfiguration();
            saved.ApplicationName = source.ApplicationName;
            saved.ApplicationUri = source.ApplicationUri;
            saved.ApplicationType = source.ApplicationType;
            saved.BaseAddresses = source.BaseAddresses;
            saved.ApplicationCertificate = source.ApplicationCertificate;
            saved.TrustedCertificateStore = source.TrustedCertificateStore;
            saved.IssuerCertificateStore = source.IssuerCertificateStore;
            saved.RejectedCertificatesStore = source.RejectedCertificatesStore;
            saved.Save();

            ApplicationInstance application = new ApplicationInstance() { ConfigurationFilePath = file };
            // Nothing is passed to SetApplicationSettings, so Start has to read
            // ConfigurationFilePath.
            application.Start();

            // without a certificate only the #None profile of the three default profiles gives an endpoint.
            EndpointDescription endpoint = Assert.Single(application.Endpoints);
            Assert.Equal("http://opcfoundation.org/UA/SecurityPolicy#None", endpoint.SecurityPolicyUri);
            Assert.Equal(MessageSecurityMode.None, endpoint.SecurityMode);
            Assert.Equal(("opc.tcp://" + Dns.GetHostName() + ":4840/").ToLowerInvariant(), endpoint.EndpointUrl.ToLowerInvariant());
            Assert.Equal(DefaultProtocolFactory.UaTcpTransport, endpoint.TransportProfileUri);
            // The None endpoint offers exactly one user token, an anonymous one.
            Assert.Equal("Anonymous - None - None", Assert.Single(endpoint.UserIdentityTokens).PolicyId);
            Assert.Equal(NormeTra.UaBase.ApplicationType.Server, endpoint.Server.ApplicationType);
            // AutoCreateCertificate is off, so no certificate exists, yet Start still creates the
            // trusted certificates folder.
            Assert.Null(application.ApplicationCertificate);
            Assert.True(Directory.Exists(Path.Combine(m_folder, "pki", "trusted", "certs")));
        }

        [Fact]
        public void EndpointSettingsWithoutCertificateStillGiveTheNoneEndpoint()
        {
            ConfigurationInMemory configuration = CreateServerConfiguration();
            // An explicit endpoint list without a certificate must still yield exactly one
            // endpoint, the one with security mode None.
            configuration.EndpointSettings = new EndpointSettings() { Endpoint = new[] { new NormeTra.UaSchema.EndpointConfiguration() { EndpointUrl = BaseAddress } } };
            ApplicationInstance application = new ApplicationInstance();
            application.SetApplicationSettings(configuration);

            application.Start();

            Assert.Equal(MessageSecurityMode.None, Assert.Single(application.Endpoints).SecurityMode);
        }

        [Fact]
        public void AutoCreatedCertificateIsLoadedOnNextStart()
        {
            ApplicationInstance first = new ApplicationInstance() { AutoCreateCertificate = true };
            first.SetApplicationSettings(CreateServerConfiguration());
            first.Start();

            ICertificate created = first.ApplicationCertificate;
            Assert.NotNull(created);
            Assert.True(created.HasPrivateKey);
            // In the certificate's URI, localhost in the configured ApplicationUri is replaced by
            // the lowercased host name.
            Assert.Equal("urn:" + Dns.GetHostName().ToLowerInvariant() + ":NormeTra:TestServer", created.ApplicationUri);
            // Exactly one public .der file and one .pfx file holding the private key are written
            // to the own store.
            Assert.Single(Directory.GetFiles(Path.Combine(m_folder, "pki", "own", "certs"), "*.der"));
            Assert.Single(Directory.GetFiles(Path.Combine(m_folder, "pki", "own", "private"), "*.pfx"));

            // with the certificate the secure profiles get SignAndEncrypt endpoints beside #None.
            Assert.Equal(
                new[] { "Aes128_Sha256_RsaOaep/SignAndEncrypt", "Basic256Sha256/SignAndEncrypt", "None/None" },
                first.Endpoints.Select(e => e.SecurityPolicyUri.Split('#')[1] + "/" + e.SecurityMode).ToArray());
            // The labels above are the URI fragment after '#' joined to the mode. Every endpoint
            // with security must carry the DER bytes of the created certificate.
            Assert.All(first.Endpoints.Where(e => e.SecurityMode != MessageSecurityMode.None), e => Assert.Equal(created.GetRawData(false), e.ServerCertificate));

            ApplicationInstance second = new ApplicationInstance() { AutoCreateCertificate = true };
            second.SetApplicationSettings(CreateServerConfiguration());
            // The second instance uses the same PKI folder, so it must load the existing
            // certificate rather than create a new one.
            second.Start();

            Assert.Equal(created.Thumbprint, second.ApplicationCertificate.Thumbprint);
            Assert.True(second.ApplicationCertificate.HasPrivateKey);
            // Still a single .der file, which confirms that no second certificate was written.
            Assert.Single(Directory.GetFiles(Path.Combine(m_folder, "pki", "own", "certs"), "*.der"));
        }

        private ApplicationInstance StartWithCertificate(string pki)
        {
            ApplicationInstance application = new ApplicationInstance() { AutoCreateCertificate = true };
            application.SetApplicationSettings(CreateServerConfiguration(pki));
            application.Start();
            return application;
        }

        [Fact]
        public void LocalhostInCommonNameAndDomainFindsTheCertificateOfTheHost()
        {
            string host = Dns.GetHostName();
            ConfigurationInMemory configuration = CreateServerConfiguration();
            // The first instance creates its certificate with the real host name in both the CN
            // and the DC part.
            configuration.ApplicationCertificate.SubjectName = "CN=TestServer@" + host + "/O=NormeTra/DC=" + host;
            ApplicationInstance first = new ApplicationInstance() { AutoCreateCertificate = true };
            first.SetApplicationSettings(configuration);
            first.Start();

            configuration = CreateServerConfiguration();
            configuration.ApplicationCertificate.SubjectName = "CN=TestServer@localhost/O=NormeTra/DC=localhost";
            // This instance cannot create a certificate, so it must find the existing one through
            // the localhost subject name.
            ApplicationInstance second = new ApplicationInstance();
            second.SetApplicationSettings(configuration);
            second.Start();

            // The ?. operator makes a missing certificate fail this assertion instead of throwing
            // NullReferenceException.
            Assert.Equal(first.ApplicationCertificate.Thumbprint, second.ApplicationCertificate?.Thumbprint);
        }

        [Fact]
        public void UntrustedCertificateIsRejectedUntilAcceptedAndPersisted()
        {
            // Server and peer use separate stores, so the server's trusted store holds no copy of
            // the peer certificate.
            ApplicationInstance server = StartWithCertificate("pki");
            ICertificate peer = StartWithCertificate("peer").ApplicationCertificate;

            // With no UntrustedCertificate handler, validation throws BadCertificateUntrusted and
            // a copy of the certificate goes to the rejected store.
            StatusException rejected = Assert.Throws<StatusException>(() => server.ValidateCertificate(peer));
            Assert.Equal(StatusCodes.BadCertificateUntrusted, rejected.StatusCode.Code);
            Assert.NotNull(server.RejectedStore.Find(peer.Thumbprint, false));
            Assert.Null(server.TrustedStore.Find(peer.Thumbprint, false));

            int prompts = 0;
            // Accept lets this validation pass, and Persist asks for the certificate to be stored
            // in the trusted store.
            server.UntrustedCertificate += (sender, e) => { prompts++; e.Accept = true; e.Persist = true; };
            server.ValidateCertificate(peer);

            // The handler runs exactly once. After it, the certificate is in the trusted store, so
            // a later start on the same pki folder validates it without a handler.
            Assert.Equal(1, prompts);
            Assert.NotNull(server.TrustedStore.Find(peer.Thumbprint, false));

            // the next start of the application trusts the certificate without asking.
            StartWithCertificate("pki").ValidateCertificate(peer);
        }

        [Fact]
        public void RefusedLicenceLeavesApplicationInDemoMode()
        {
            RecordingApplication application = new RecordingApplication();
            application.SetApplicationSettings(CreateServerConfiguration());

            // No licence is set; Start is expected to call the demo-mode hook once and still leave
            // the application started.
            application.Start();

            Assert.Equal(1, application.DemoModeCalls);
            Assert.True(application.IsStarted);
        }
    }
}
