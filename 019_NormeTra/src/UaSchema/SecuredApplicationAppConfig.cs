/*
 * Loads and saves a SecuredApplication kept in the UaApplicationConfiguration section of the
 * executable's .NET configuration file. Load opens the configuration and takes the section's raw
 * XML, falling back to reading the file directly when the section gives none. It deserializes the
 * first element child and copies the result into a new instance. Save reverses this: it copies the
 * current properties into a plain SecuredApplication, after extensions go through
 * UpdateXmlExtenions, serializes it, and replaces the section's inner XML. It then writes and
 * refreshes the section. Failures are traced as BadConfigurationError.
 */
using System;
using System.Configuration;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using NormeTra.UaBase;

namespace NormeTra.UaSchema
{
    /// <summary>
    /// Application configuration from .NET Application Configuration File.
    /// </summary>
    public class SecuredApplicationAppConfig : SecuredApplicationEx
    {
        /// <summary>
        /// Intialize a new instance.
        /// </summary>
        protected SecuredApplicationAppConfig()
        {
        }

        /// <summary>
        /// Intialize a new instance based on SecuredApplication.
        /// </summary>
        private SecuredApplicationAppConfig(SecuredApplication configuration)
        {
            // Copies each persisted property from the deserialized SecuredApplication. The cached
            // settings fields inherited from SecuredApplicationEx are not set here, so they stay
            // null until a property first reads them.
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

        #region Public Methods
        /// <summary>
        /// Loads by the specified silent.
        /// </summary>
        /// <param name="silent">If true no exception.</param>
        /// <returns>Instance of SecuredApplication, or null if it could not be loaded.</returns>
        public static SecuredApplicationAppConfig Load(bool silent)

        {
            try
            {
                // ConfigurationUserLevel.None opens the executable's own configuration file, not a
                // per-user one. A missing section is treated as an expected case and returns null
                // without tracing anything.
                ConfigurationSection section = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).GetSection("UaApplicationConfiguration");

                if (section == null)
                {
                    return null;
                }

                XmlDocument document = new XmlDocument();
                // The raw XML includes the UaApplicationConfiguration element itself, so the
                // payload is its first element child, found by skipping comments and whitespace
                // below.
                document.InnerXml = GetRawXml(section);

                XmlNode element = document.DocumentElement.FirstChild;

                while (element != null && !(typeof(XmlElement).IsInstanceOfType(element)))
                {
                    element = element.NextSibling;
                }

                // The reader is closed in finally so it is released even when deserialization
                // throws.
                XmlNodeReader reader = new XmlNodeReader(element);
                try
                {
                    DataContractSerializer serializer = new DataContractSerializer(typeof(SecuredApplication));
                    SecuredApplication instance = serializer.ReadObject(reader) as SecuredApplication;
                    // If the 'as' cast gives null, the constructor throws ArgumentNullException,
                    // and the catch below handles it like any other failure.
                    return new SecuredApplicationAppConfig(instance);
                }
                finally
                {
                    reader.Close();
                }
            }
            catch (Exception exception)
            {
                // Every exception from opening, parsing or deserializing is traced. With silent
                // true the method falls through and returns null; otherwise the exception is
                // rethrown.
                TraceBase<TraceStackModuleInfo>.Error(new StatusCode(exception, StatusCodes.BadConfigurationError, "Application settings could not be loaded from app.config." + exception.Message));

                if (!silent)
                {
                    throw exception;
                }
            }

            return null;
        }

        /// <summary>
        /// The XML of the section. Mono keeps it only inside the section object (GetRawXml returns
        /// null there), so it is then read from the application's configuration file.
        /// </summary>
        private static string GetRawXml(ConfigurationSection section)
        {
            // A null result here triggers the fallback. SelectSingleNode uses an absolute path, so
            // the section must sit directly under the configuration root element.
            string rawXml = section.SectionInformation.GetRawXml();

            if (rawXml == null)
            {
                XmlDocument file = new XmlDocument();
                file.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile);
                rawXml = file.SelectSingleNode("/configuration/UaApplicationConfiguration").OuterXml;
            }

            return rawXml;
        }
        /// <summary>
        /// Saves this instance.
        /// </summary>
        public override void Save()
        {
            // Save only rewrites the content of an existing section and never creates one, so a
            // missing section throws StatusException before anything is changed.
            System.Configuration.Configuration configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

            ConfigurationSection section = configuration.GetSection("UaApplicationConfiguration");

            if (section == null)
            {
                StatusCode error = new StatusCode(StatusCodes.BadConfigurationError, "Configuration section was not found.");
                TraceBase<TraceStackModuleInfo>.Error(error);
                throw new StatusException(error);
            }

            try
            {
                // set last export time
                LastExportTime = DateTime.UtcNow;

                // No XML declaration is written because the text is embedded inside the section
                // element. NewLineHandling.Entitize writes newline characters as character
                // references where reading would otherwise normalize them.
                StringBuilder builder = new StringBuilder();
                using (XmlWriter writer = XmlWriter.Create(builder, new XmlWriterSettings { OmitXmlDeclaration = true, Indent = true, NewLineHandling = NewLineHandling.Entitize }))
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
                    // UpdateXmlExtenions is called before Extensions is copied, so whatever it
                    // does to the list with the cached settings objects is included in the output.
                    UpdateXmlExtenions();
                    instance.Extensions = Extensions;

                    DataContractSerializer serializer = new DataContractSerializer(typeof(SecuredApplication));
                    serializer.WriteObject(writer, instance);
                }

                XmlDocument document = new XmlDocument();
                // The current raw XML is read again to keep the section's outer element and its
                // attributes; only the inner XML is replaced by the serialized SecuredApplication.
                document.InnerXml = section.SectionInformation.GetRawXml();
                document.DocumentElement.InnerXml = builder.ToString();

                section.SectionInformation.SetRawXml(document.OuterXml);

                // Modified mode writes only changed sections. RefreshSection makes the next
                // GetSection read the saved file instead of a cached copy.
                configuration.Save(ConfigurationSaveMode.Modified);
                ConfigurationManager.RefreshSection("UaApplicationConfiguration");
            }
            catch (Exception exception)
            {
                // Any failure after the section lookup, including write errors, is traced and
                // rethrown as StatusException with BadConfigurationError.
                StatusCode error = new StatusCode(exception, StatusCodes.BadConfigurationError, "Application settings could not be saved to app.config." + exception.Message);
                TraceBase<TraceStackModuleInfo>.Error(error);
                throw new StatusException(error);
            }
        }
        #endregion
    }
}
