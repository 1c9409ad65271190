/*
 * Keeps a SecuredApplication in an XML file named by ConfigurationFile. Load opens the file
 * read-only, deserializes it with a DataContractSerializer, records the path in ConfigurationFile
 * and wraps the result in a new instance. Save truncates the same file and writes the current
 * properties as a plain SecuredApplication, after UpdateXmlExtenions. Errors during
 * deserialization or serialization are traced and rethrown as StatusException with
 * BadConfigurationError.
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
    /// Application configuration based on SecuredApplication and provides load and save to file.
    /// </summary>
    public class SecuredApplicationFile : SecuredApplicationEx
    {
        #region Constructors
        /// <summary>
        /// Intialize a new instance.
        /// </summary>
        public SecuredApplicationFile()
        {
        }


        /// <summary>
        /// Intialize a new instance based on SecuredApplication.
        /// </summary>
        private SecuredApplicationFile(SecuredApplication configuration)
        {
            // Copies the persisted properties. The settings caches inherited from
            // SecuredApplicationEx start null and are parsed from Extensions on first read.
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
        /// Loads the specified filename.
        /// </summary>
        /// <param name="filename">Data origin.</param>
        /// <returns>Non-null instance of SecuredApplication.</returns>
        public static SecuredApplicationFile Load(string filename)
        {
            if (filename == null)
            {
                throw new ArgumentNullException("filename");
            }

            Stream istrm = null;

            // FileShare.Read lets other readers open the file at the same time. A missing file or
            // an access error is thrown by File.Open before the try block, so it is not wrapped in
            // StatusException.
            using (istrm = File.Open(filename, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                XmlReader reader = XmlReader.Create(istrm);

                try
                {
                    // Passing false to ReadObject means the root element's name and namespace are
                    // not checked against the serializer's contract.
                    DataContractSerializer serializer = new DataContractSerializer(typeof(SecuredApplicationFile));
                    SecuredApplication instance = serializer.ReadObject(reader, false) as SecuredApplication;
                    // The path actually opened overrides any ConfigurationFile stored in the XML,
                    // so a later Save writes back to the same file.
                    instance.ConfigurationFile = filename;
                    return new SecuredApplicationFile(instance);
                }
                catch (Exception exception)
                {
                    StatusCode error = new StatusCode(exception, StatusCodes.BadConfigurationError, "Application settings could not be loaded from stream. " + exception.Message);
                    TraceBase<TraceStackModuleInfo>.Error(error);
                    throw new StatusException(error);
                }
                finally
                {
                    reader.Close();
                }
            }

        }

        /// <summary>
        /// Saves this instance.
        /// </summary>
        public override void Save()
        {
            // Save needs a target path, which Load sets or the caller assigns.
            if (ConfigurationFile == null)
            {
                throw new ArgumentNullException("ConfigurationFile");
            }

            Stream istrm = null;

            // FileMode.Create creates the file or truncates it before serialization starts. An
            // exception while writing leaves only what had been written so far.
            using (istrm = File.Open(ConfigurationFile, FileMode.Create, FileAccess.Write, FileShare.Read))
            {
                // Output uses four-space indentation and UTF-8 without a byte order mark.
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
                        // The cached settings objects are handed on before Extensions is read, so
                        // edits made through the typed properties can reach the file.
                        UpdateXmlExtenions();
                        instance.Extensions = Extensions;

                        DataContractSerializer serializer = new DataContractSerializer(typeof(SecuredApplication));
                        serializer.WriteObject(xmlWriter, instance);
                    }
                    catch (Exception exception)
                    {
                        // Errors from UpdateXmlExtenions and serialization are traced and
                        // rethrown, and the using blocks still dispose the writer and the file.
                        StatusCode error = new StatusCode(exception, StatusCodes.BadConfigurationError, "Application settings could not be saved to file. " + exception.Message);
                        TraceBase<TraceStackModuleInfo>.Error(error);
                        throw new StatusException(error);
                    }
                }
            }
        }
        #endregion
    }
}
