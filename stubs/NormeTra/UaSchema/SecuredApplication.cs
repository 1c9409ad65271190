// Stand-in for the missing NormeTra UA SDK: the configuration document (SecuredApplication and its lists,
// certificate identifiers) that 019's SecuredApplicationEx/File/Stream/AppConfig derive from and persist with the
// DataContractSerializer. Settings sections are kept as XML elements in Extensions (Get/Set).
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using NormeTra.UaBase;

namespace NormeTra.UaSchema
{
    #region SecuredApplication Class
    /// <summary>
    /// The configuration of a UA application: identity, certificate stores, base addresses, security profiles and
    /// settings sections (extensions).
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema, Name = "SecuredApplication")]
    public class SecuredApplication
    {
        #region Persisted Properties
        [DataMember(Order = 1)]
        public string ApplicationName { get; set; }

        [DataMember(Order = 2)]
        public string ApplicationUri { get; set; }

        [DataMember(Order = 3)]
        public ApplicationType ApplicationType { get; set; }

        [DataMember(Order = 4)]
        public string ProductName { get; set; }

        [DataMember(Order = 5, EmitDefaultValue = false)]
        public string ConfigurationMode { get; set; }

        [DataMember(Order = 6)]
        public DateTime LastExportTime { get; set; }

        [DataMember(Order = 7, EmitDefaultValue = false)]
        public string ConfigurationFile { get; set; }

        [DataMember(Order = 8, EmitDefaultValue = false)]
        public string ExecutableFile { get; set; }

        [DataMember(Order = 9, EmitDefaultValue = false)]
        public CertificateIdentifier ApplicationCertificate { get; set; }

        [DataMember(Order = 10, EmitDefaultValue = false)]
        public CertificateStoreIdentifier TrustedCertificateStore { get; set; }

        [DataMember(Order = 11, EmitDefaultValue = false)]
        public CertificateList TrustedCertificates { get; set; }

        [DataMember(Order = 12, EmitDefaultValue = false)]
        public CertificateStoreIdentifier IssuerCertificateStore { get; set; }

        [DataMember(Order = 13, EmitDefaultValue = false)]
        public CertificateList IssuerCertificates { get; set; }

        [DataMember(Order = 14, EmitDefaultValue = false)]
        public CertificateStoreIdentifier RejectedCertificatesStore { get; set; }

        [DataMember(Order = 15, EmitDefaultValue = false)]
        public ListOfBaseAddresses BaseAddresses { get; set; }

        [DataMember(Order = 16, EmitDefaultValue = false)]
        public ListOfSecurityProfiles SecurityProfiles { get; set; }

        [DataMember(Order = 17, EmitDefaultValue = false)]
        public ListOfExtensions Extensions { get; set; }
        #endregion

        #region Settings Sections
        /// <summary>
        /// The certificate store settings section (null if the configuration has none).
        /// </summary>
        public CertificateStoreSettings CertificateStoreSettings
        {
            get { return Get<CertificateStoreSettings>(true, null); }
        }

        /// <summary>
        /// Builds the index of the extensions by element name (after the list was changed from outside).
        /// </summary>
        public void IndexExtensions()
        {
            m_index = new Dictionary<XmlQualifiedName, int>();

            if (Extensions != null)
            {
                for (int ii = 0; ii < Extensions.Count; ii++)
                {
                    XmlElement element = Extensions[ii];

                    if (element != null)
                    {
                        XmlQualifiedName name = new XmlQualifiedName(element.LocalName, element.NamespaceURI);

                        if (!m_index.ContainsKey(name))
                        {
                            m_index.Add(name, ii);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads a settings section from the extensions.
        /// </summary>
        /// <param name="silent">If true, a missing or unreadable section gives null instead of an exception.</param>
        /// <param name="name">The element name (null: the name of T's data contract).</param>
        public T Get<T>(bool silent, XmlQualifiedName name) where T : class
        {
            name = name ?? EncodeableFactory.GetXmlName(typeof(T));
            XmlElement element = FindExtension(name);

            if (element == null)
            {
                if (silent)
                {
                    return null;
                }

                throw new StatusException(StatusCodes.BadConfigurationError, "The configuration has no section {0}.", name);
            }

            try
            {
                using (XmlNodeReader reader = new XmlNodeReader(element))
                {
                    DataContractSerializer serializer = new DataContractSerializer(typeof(T), element.LocalName, element.NamespaceURI);
                    return (T)serializer.ReadObject(reader);
                }
            }
            catch (Exception exception)
            {
                if (silent)
                {
                    return null;
                }

                throw new StatusException(exception, StatusCodes.BadConfigurationError, "The section {0} cannot be read: {1}", name, exception.Message);
            }
        }

        /// <summary>
        /// Writes a settings section into the extensions, replacing one of the same name; null removes it.
        /// </summary>
        public void Set<T>(T extension, XmlQualifiedName name) where T : class
        {
            name = name ?? EncodeableFactory.GetXmlName(typeof(T));

            if (Extensions == null)
            {
                Extensions = new ListOfExtensions();
            }

            XmlElement existing = FindExtension(name);

            if (extension == null)
            {
                if (existing != null)
                {
                    Extensions.Remove(existing);
                }

                IndexExtensions();
                return;
            }

            StringBuilder builder = new StringBuilder();

            using (XmlWriter writer = XmlWriter.Create(builder, new XmlWriterSettings() { OmitXmlDeclaration = true }))
            {
                new DataContractSerializer(typeof(T), name.Name, name.Namespace).WriteObject(writer, extension);
            }

            XmlDocument document = new XmlDocument();
            document.LoadXml(builder.ToString());

            if (existing != null)
            {
                Extensions[Extensions.IndexOf(existing)] = document.DocumentElement;
            }
            else
            {
                Extensions.Add(document.DocumentElement);
            }

            IndexExtensions();
        }

        private XmlElement FindExtension(XmlQualifiedName name)
        {
            if (Extensions == null || name == null)
            {
                return null;
            }

            if (m_index == null || m_index.Count > Extensions.Count)
            {
                IndexExtensions();
            }

            int index;

            if (m_index.TryGetValue(name, out index) && index < Extensions.Count)
            {
                XmlElement element = Extensions[index];

                if (element != null && element.LocalName == name.Name && element.NamespaceURI == name.Namespace)
                {
                    return element;
                }
            }

            // the list was changed since it was indexed.
            IndexExtensions();
            return m_index.TryGetValue(name, out index) ? Extensions[index] : null;
        }

        private Dictionary<XmlQualifiedName, int> m_index;
        #endregion
    }
    #endregion

    #region Lists
    /// <summary>
    /// The base addresses (URLs) a server listens on.
    /// </summary>
    [CollectionDataContract(Name = "ListOfBaseAddresses", Namespace = Namespaces.UaSdkSchema, ItemName = "BaseAddress")]
    public class ListOfBaseAddresses : List<string>
    {
    }

    /// <summary>
    /// The security profiles an application offers.
    /// </summary>
    [CollectionDataContract(Name = "ListOfSecurityProfiles", Namespace = Namespaces.UaSdkSchema, ItemName = "SecurityProfile")]
    public class ListOfSecurityProfiles : List<SecurityProfile>
    {
    }

    /// <summary>
    /// The settings sections, each an XML element.
    /// </summary>
    [CollectionDataContract(Name = "ListOfExtensions", Namespace = Namespaces.UaSdkSchema, ItemName = "Extension")]
    public class ListOfExtensions : List<XmlElement>
    {
    }

    /// <summary>
    /// A list of certificates given by identifier.
    /// </summary>
    [CollectionDataContract(Name = "CertificateList", Namespace = Namespaces.UaSdkSchema, ItemName = "Certificate")]
    public class CertificateList : List<CertificateIdentifier>
    {
    }
    #endregion

    #region SecurityProfile Class
    /// <summary>
    /// A security policy an application offers.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class SecurityProfile
    {
        [DataMember(Order = 1)]
        public string ProfileUri { get; set; }

        [DataMember(Order = 2)]
        public bool Enabled { get; set; }
    }
    #endregion

    #region Certificate Identifiers
    /// <summary>
    /// The kinds of certificate store.
    /// </summary>
    public static class CertificateStoreType
    {
        /// <summary>
        /// A directory with certs/ and private/ subdirectories.
        /// </summary>
        public const string Directory = "Directory";
    }

    /// <summary>
    /// Names a certificate store.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class CertificateStoreIdentifier
    {
        public CertificateStoreIdentifier()
        {
            StoreType = CertificateStoreType.Directory;
        }

        [DataMember(Order = 1)]
        public string StoreType { get; set; }

        [DataMember(Order = 2)]
        public string StorePath { get; set; }
    }

    /// <summary>
    /// Names a certificate by store, subject name and thumbprint.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class CertificateIdentifier
    {
        public CertificateIdentifier()
        {
            StoreType = CertificateStoreType.Directory;
        }

        [DataMember(Order = 1)]
        public string StoreType { get; set; }

        [DataMember(Order = 2)]
        public string StorePath { get; set; }

        [DataMember(Order = 3, EmitDefaultValue = false)]
        public string SubjectName { get; set; }

        [DataMember(Order = 4, EmitDefaultValue = false)]
        public string Thumbprint { get; set; }
    }
    #endregion
}
