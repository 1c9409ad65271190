// Stand-in for the missing NormeTra UA SDK: the configuration interface that 018's ApplicationInstanceBase reads
// and 019's SecuredApplicationEx implements, and ConfigurationInMemory (the configuration built in code, used by
// 018's default configuration and by 015).
using System;
using System.Xml;
using NormeTra.UaBase;

namespace NormeTra.UaSchema
{
    #region IConfiguration Interface
    /// <summary>
    /// The configuration of an application as ApplicationInstanceBase uses it.
    /// </summary>
    public interface IConfiguration
    {
        string ApplicationName { get; set; }

        string ApplicationUri { get; set; }

        ApplicationType ApplicationType { get; set; }

        string ProductName { get; set; }

        string ConfigurationMode { get; }

        DateTime LastExportTime { get; }

        string ConfigurationFile { get; }

        string ExecutableFile { get; set; }

        CertificateIdentifier ApplicationCertificate { get; set; }

        CertificateStoreIdentifier TrustedCertificateStore { get; set; }

        CertificateList TrustedCertificates { get; }

        CertificateStoreIdentifier IssuerCertificateStore { get; set; }

        CertificateList IssuerCertificates { get; }

        CertificateStoreIdentifier RejectedCertificatesStore { get; set; }

        ListOfBaseAddresses BaseAddresses { get; set; }

        ListOfSecurityProfiles SecurityProfiles { get; set; }

        CertificateCheckSettings CertificateCheckSettings { get; }

        CertificateStoreSettings CertificateStoreSettings { get; }

        ClientSettings ClientSettings { get; }

        EndpointSettings EndpointSettings { get; set; }

        InstallationSettings InstallationSettings { get; }

        ServerSettings ServerSettings { get; }

        TraceSettings TraceSettings { get; }

        TransportSettings TransportSettings { get; }

        /// <summary>
        /// Reads a settings section (silent: null if it is missing or unreadable).
        /// </summary>
        T Get<T>(bool silent, XmlQualifiedName name = null) where T : class, new();

        /// <summary>
        /// Writes a settings section.
        /// </summary>
        void Set<T>(T extension, XmlQualifiedName name = null) where T : class;

        /// <summary>
        /// Saves the configuration where it was loaded from.
        /// </summary>
        void Save();
    }
    #endregion

    #region ConfigurationInMemory Class
    /// <summary>
    /// A configuration built in code; it cannot be saved.
    /// </summary>
    public class ConfigurationInMemory : SecuredApplicationEx
    {
        /// <summary>
        /// Sets the application certificate and the trusted, issuer and rejected stores below one PKI directory
        /// (own, trusted, issuers, rejected).
        /// </summary>
        /// <param name="pkiPath">The PKI directory (may hold %SpecialFolder% tokens).</param>
        /// <param name="subjectName">The subject name of the application certificate.</param>
        public void SetSecurity(string pkiPath, string subjectName)
        {
            ApplicationCertificate = new CertificateIdentifier()
            {
                StorePath = PlatformUtils.CombinePath(new[] { pkiPath, "own" }),
                SubjectName = subjectName
            };

            TrustedCertificateStore = new CertificateStoreIdentifier() { StorePath = PlatformUtils.CombinePath(new[] { pkiPath, "trusted" }) };
            IssuerCertificateStore = new CertificateStoreIdentifier() { StorePath = PlatformUtils.CombinePath(new[] { pkiPath, "issuers" }) };
            RejectedCertificatesStore = new CertificateStoreIdentifier() { StorePath = PlatformUtils.CombinePath(new[] { pkiPath, "rejected" }) };
        }
    }
    #endregion
}
