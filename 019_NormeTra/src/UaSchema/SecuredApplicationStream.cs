/*
 * Reads and writes a SecuredApplication as XML on a caller-supplied stream. Load deserializes with
 * a DataContractSerializer for SecuredApplication and copies the result into a new instance.
 * Save(Stream) builds a plain SecuredApplication from the current properties after
 * UpdateXmlExtenions, and serializes it with indentation and UTF-8 without a byte order mark. The
 * parameterless Save inherited from SecuredApplicationEx is not overridden, so it still throws
 * NotSupportedException.
 */
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using NormeTra.UaBase;

namespace NormeTra.UaSchema
{
    /// <summary>
    /// Application configuration based on SecuredApplication and provides load and save a stream.
    /// </summary>
    public class SecuredApplicationStream : SecuredApplicationEx
    {
        #region Constructors
        /// <summary>
        /// Intialize a new instance.
        /// </summary>
        public SecuredApplicationStream()
        {
        }


        /// <summary>
        /// Intialize a new instance based on SecuredApplication.
        /// </summary>
        private SecuredApplicationStream(SecuredApplication configuration)
        {
            // ConfigurationFile is copied as stored in the XML; nothing here sets it from a path.
            if (configuration == null)
            {
                throw new ArgumentNullException("configuration");
            }

            ApplicationCertificate = configuration.ApplicationCertificate;
            ApplicationName = configuration.ApplicationName;
            ApplicationType = configuration.ApplicationType;
            ApplicationUri = configuration.ApplicationUri;
            BaseAddresses = configuration.BaseAddresses;
            ConfigurationFile = configuration.ConfigurationFile;
            ConfigurationMode = configuration.ConfigurationMode;
            ExecutableFile = configuration.ExecutableFile;
            Extensions = configuration.Extensions;
            IssuerCertificates = configuration.IssuerCertificates;
            IssuerCertificateStore = configuration.IssuerCertificateStore;
            LastExportTime = configuration.LastExportTime;
            ProductName = configuration.ProductName;
            RejectedCertificatesStore = configuration.RejectedCertificatesStore;
            SecurityProfiles = configuration.SecurityProfiles;
            TrustedCertificates = configuration.TrustedCertificates;
            TrustedCertificateStore = configuration.TrustedCertificateStore;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Loads by the specified istrm.
        /// </summary>
        /// <param name="istrm">Data origin.</param>
        /// <returns>Non-null instance of SecuredApplication.</returns>
        public static SecuredApplicationStream Load(Stream istrm)
        {
            // Reading starts at the stream's current position. XmlReader leaves the stream open on
            // disposal by default, so the caller keeps ownership of it.
            using (XmlReader reader = XmlReader.Create(istrm))
            {
                try
                {
                    // Passing false to ReadObject skips checking the root element's name and
                    // namespace.
                    DataContractSerializer serializer = new DataContractSerializer(typeof(SecuredApplication));
                    SecuredApplication instance = serializer.ReadObject(reader, false) as SecuredApplication;
                    return new SecuredApplicationStream(instance);
                }
                catch (Exception exception)
                {
                    // Any exception from reading or from construction is traced and rethrown as
                    // StatusException with BadConfigurationError.
                    StatusCode error = new StatusCode(exception, StatusCodes.BadConfigurationError, "Application settings could not be loaded from stream. " + exception.Message);
                    TraceBase<TraceStackModuleInfo>.Error(error);
                    throw new StatusException(error);
                }
            }
        }
        /// <summary>
        /// Saves this instance to a stream.
        /// </summary>
        public virtual void Save(Stream istrm)
        {
            // The writer is created outside the try, so an unusable stream fails with the
            // library's own exception instead of StatusException. By default the stream stays open
            // after the writer is disposed.
            XmlWriter xmlWriter = XmlWriter.Create(istrm, new XmlWriterSettings { Indent = true, IndentChars = "    ", Encoding = new UTF8Encoding(false) });

            using (xmlWriter)
            {
                try
                {
                    SecuredApplication instance = new SecuredApplication();
                    instance.ApplicationCertificate = ApplicationCertificate;
                    instance.ApplicationName = ApplicationName;
                    instance.ApplicationType = ApplicationType;
                    instance.ApplicationUri = ApplicationUri;
                    instance.BaseAddresses = BaseAddresses;
                    instance.ConfigurationFile = ConfigurationFile;
                    instance.ConfigurationMode = ConfigurationMode;
                    instance.ExecutableFile = ExecutableFile;
                    instance.IssuerCertificates = IssuerCertificates;
                    instance.IssuerCertificateStore = IssuerCertificateStore;
                    instance.LastExportTime = LastExportTime;
                    instance.ProductName = ProductName;
                    instance.RejectedCertificatesStore = RejectedCertificatesStore;
                    instance.SecurityProfiles = SecurityProfiles;
                    instance.TrustedCertificates = TrustedCertificates;
                    instance.TrustedCertificateStore = TrustedCertificateStore;
                    // The cached settings objects pass through UpdateXmlExtenions before
                    // Extensions is taken, so edits made through the typed properties can reach
                    // the stream.
                    UpdateXmlExtenions();
                    instance.Extensions = Extensions;

                    DataContractSerializer serializer = new DataContractSerializer(typeof(SecuredApplication));
                    serializer.WriteObject(xmlWriter, instance);
                }
                catch (Exception exception)
                {
                    // Serialization errors are traced before being rethrown, so they are recorded
                    // even if the caller swallows the StatusException.
                    StatusCode error = new StatusCode(exception, StatusCodes.BadConfigurationError, "Application settings could not be saved to file. " + exception.Message);
                    TraceBase<TraceStackModuleInfo>.Error(error);
                    throw new StatusException(error);
                }
            }
        }
        #endregion
    }
}
