/*
 * Sets up the OPC UA client identity and certificate handling for an application instance. One
 * static method builds an in-memory client configuration whose own, trusted, issuer and rejected
 * certificate stores are directories under one shared base path. It hands that configuration to
 * the instance, turns on automatic certificate creation, and points the certificate factory at the
 * folder holding this assembly. The logger is optional, and a null logger only skips the messages.
 */
using OpcUaSimApi.OpcUaContract;
using System;
using System.IO;
using System.Reflection;
using NormeTra.UaBase;
using NormeTra.UaSchema;
using ApplicationType = NormeTra.UaSchema.ApplicationType;

namespace OpcUaSimApi.OpcUa
{
    public static class Certification
    {
        /// <summary>
        /// Each store path appends a subfolder to this base, so the trusted store becomes this
        /// value followed by \trusted.
        /// </summary>
        private const string APP_CERT_STORE_PATH = "%CommonApplicationData%\\OpcUaSimApi\\pki";
        private const string APP_SUBJECT_NAME = "CN=OpcUaSimApi/O=Ixtera/DC=localhost";

        public static void Initiate(ApplicationInstance applicationInstance, ISimpleLogger logger)
        {
            if (applicationInstance == null)
            {
                // Thrown before anything is configured, so a null instance leaves the factory path
                // unchanged.
                throw new ArgumentNullException(nameof(applicationInstance));
            }

            ConfigurationInMemory configuration = new ConfigurationInMemory
            {
                ApplicationName = "OpcUaClient@localhost",
                ApplicationUri = "urn:localhost:NormeTra:OpcUaClient",
                ApplicationType = ApplicationType.Client,

                ApplicationCertificate = new CertificateIdentifier
                {
                    StoreType = CertificateStoreType.Directory,
                    StorePath = $@"{APP_CERT_STORE_PATH}\own",
                    SubjectName = APP_SUBJECT_NAME
                },

                TrustedCertificateStore = new CertificateStoreIdentifier
                {
                    StoreType = CertificateStoreType.Directory,
                    StorePath = $@"{APP_CERT_STORE_PATH}\trusted"
                },

                IssuerCertificateStore = new CertificateStoreIdentifier
                {
                    StoreType = CertificateStoreType.Directory,
                    StorePath = $@"{APP_CERT_STORE_PATH}\issuers"
                },

                RejectedCertificatesStore = new CertificateStoreIdentifier
                {
                    StoreType = CertificateStoreType.Directory,
                    StorePath = $@"{APP_CERT_STORE_PATH}\rejected"
                }
            };

            applicationInstance.SetApplicationSettings(configuration);
            applicationInstance.AutoCreateCertificate = true;

            if (logger != null)
            {
                logger.LogDebugMessage("Certification:Initiate", "Certification initialized");
            }

            // The generator path is set on the factory type itself, not on this instance, so it
            // applies process-wide.
            string assemblyPath = Path.GetDirectoryName(Assembly.GetAssembly(typeof(Certification)).Location);
            CertificateFactory.CertificateGeneratorPath = assemblyPath;

            if (logger != null)
            {
                logger.LogInfoMessage("Certification:Initiate", $@"CertificateGenerator tool is expected here: {assemblyPath}");
            }
        }
    }
}
