/*
 * Base class for SecuredApplication objects that expose the XML elements in Extensions as typed
 * settings objects and implement IConfiguration over the inherited properties. Each settings
 * property parses its element on first read through GetConfigurationExtension and caches the
 * result in a private field. SetConfigurationExtension serializes an object into Extensions
 * through UpdateExtension, then refills the cache from the new XML. Both directions use
 * XmlSerializer when the type carries XmlType or XmlRoot attributes, and DataContractSerializer
 * otherwise. They match elements by the XML name EncodeableFactory reports for the type. Before
 * saving, subclasses call UpdateXmlExtenions to pass the cached objects to Set; Save itself is
 * left to subclasses.
 */
using System;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using NormeTra.UaBase;

namespace NormeTra.UaSchema
{
    /// <summary>
    /// Extends SecuredApplication by extension methods.
    /// </summary>
    [Serializable]
    [DataContract(Namespace = Namespaces.UaSdkSchema, Name = "SecuredApplication")]
    public abstract class SecuredApplicationEx : SecuredApplication, IConfiguration
    {
        #region Private Fields
        /// <summary>
        /// Caches for the ten settings pages. Null means either not read yet or not present in
        /// Extensions, so a getter repeats the lookup on every read until an element is found.
        /// </summary>
        private CertificateCheckSettings m_certificateCheckSettings = null;
        private ClientSettings m_clientSettings = null;
        private EndpointSettings m_endpointSettings = null;
        private InstallationSettings m_installationSettings = null;
        private SessionSettings m_sessionSettings = null;
        private SubscriptionSettings m_subsrciptionSettings = null;
        private ServerSettings m_serverSettings = null;
        private ThreadPoolSettings m_threadPoolSettings = null;
        private TraceSettings m_traceSettings = null;
        private TransportSettings m_transportSettings = null;
        #endregion

        #region Protected Methods
        /// <summary>
        /// Gets the configuration extension.
        /// </summary>
        protected T GetConfigurationExtension<T>() where T : class
        {
            // With no extensions there is nothing to match, so null is returned before checking
            // that T has an XML name at all.
            if (Extensions == null || Extensions.Count == 0)
            {
                return null;
            }

            T configurationExtension = null;

            // The element name and namespace come from EncodeableFactory.GetXmlName. A type
            // without an XML name is an error, not a miss.
            XmlQualifiedName name = EncodeableFactory.GetXmlName(typeof(T));

            if (name == null)
            {
                throw new System.ArgumentException("Type does not seem to support XML serialization");
            }

            XmlQualifiedName qualifiedName = name;
            // Scans in list order and returns from the first element whose local name and
            // namespace both match. A duplicate later in the list is never read.
            for (int ii = 0; ii < Extensions.Count; ii++)
            {
                XmlElement element = Extensions[ii];

                if (element.LocalName != qualifiedName.Name || element.NamespaceURI != qualifiedName.Namespace)
                {
                    continue;
                }

                XmlNodeReader reader = new XmlNodeReader(element);

                try
                {
                    // XmlSerializer reads the element through the type's own root mapping. The
                    // DataContractSerializer is instead given the matched element's name and
                    // namespace as its root.
                    if (UsesXmlSerialization(typeof(T)))
                    {
                        XmlSerializer serializer = new XmlSerializer(typeof(T));
                        return (T)serializer.Deserialize(reader);

                    }

                    DataContractSerializer serializer2 = new DataContractSerializer(typeof(T), element.LocalName, element.NamespaceURI);
                    return (T)serializer2.ReadObject(reader);
                }
                finally
                {
                    // Closed in finally, so a deserialization error reaches the caller with the
                    // reader released.
                    reader.Close();
                }
            }

            // No element matched, so null is returned.
            return configurationExtension;
        }
        /// <summary>
        /// Determines given system type is XML serialized.
        /// </summary>
        private static bool UsesXmlSerialization(Type systemType)
        {
            if (systemType == null)
            {
                return false;
            }

            // Walks the type's attributes, inherited ones included, and decides on the first
            // relevant one found. DataContract or CollectionDataContract means false; XmlType or
            // XmlRoot means true. A type carrying both DataContract and XmlRoot gets whichever
            // answer comes first in the array, and a type with none of them gets false.
            object[] attributes = systemType.GetCustomAttributes(true);

            if (attributes != null)
            {
                for (int ii = 0; ii < attributes.Length; ii++)
                {
                    if (attributes[ii] is DataContractAttribute)
                    {
                        return false;
                    }

                    if (attributes[ii] is CollectionDataContractAttribute)
                    {
                        return false;
                    }

                    if (attributes[ii] is XmlTypeAttribute)
                    {
                        return true;
                    }

                    if (attributes[ii] is XmlRootAttribute)
                    {
                        return true;
                    }
                }
            }

            return false;
        }
        /// <summary>
        /// Sets the configuration extension.
        /// </summary>
        protected void SetConfigurationExtension<T>(T extension) where T : class
        {
            // The list is created on first use so that UpdateExtension can index into it and add
            // to it.
            if (Extensions == null)
            {
                Extensions = new ListOfExtensions();
            }

            // The object is serialized into Extensions first, and the cache is then refilled by
            // parsing the stored XML back. The field therefore holds a new object, not the one
            // passed in, and becomes null when a null argument removed the element. For a type
            // other than the ten settings classes, only Extensions changes.
            UpdateExtension<T>(extension);

            if (typeof(T) == typeof(CertificateCheckSettings))
            {
                m_certificateCheckSettings = this.GetConfigurationExtension<CertificateCheckSettings>();
                return;
            }

            if (typeof(T) == typeof(ClientSettings))
            {
                m_clientSettings = this.GetConfigurationExtension<ClientSettings>();
                return;
            }

            if (typeof(T) == typeof(EndpointSettings))
            {
                m_endpointSettings = this.GetConfigurationExtension<EndpointSettings>();
                return;
            }

            if (typeof(T) == typeof(InstallationSettings))
            {
                m_installationSettings = this.GetConfigurationExtension<InstallationSettings>();
                return;
            }

            if (typeof(T) == typeof(SessionSettings))
            {
                m_sessionSettings = this.GetConfigurationExtension<SessionSettings>();
                return;
            }

            if (typeof(T) == typeof(SubscriptionSettings))
            {
                m_subsrciptionSettings = this.GetConfigurationExtension<SubscriptionSettings>();
                return;
            }

            if (typeof(T) == typeof(ServerSettings))
            {
                m_serverSettings = this.GetConfigurationExtension<ServerSettings>();
                return;
            }

            if (typeof(T) == typeof(ThreadPoolSettings))
            {
                m_threadPoolSettings = this.GetConfigurationExtension<ThreadPoolSettings>();
                return;
            }

            if (typeof(T) == typeof(TraceSettings))
            {
                m_traceSettings = this.GetConfigurationExtension<TraceSettings>();
                return;
            }

            if (typeof(T) == typeof(TransportSettings))
            {
                m_transportSettings = this.GetConfigurationExtension<TransportSettings>();
                return;
            }

        }
        /// <summary>
        /// Updates the extension.
        /// </summary>
        private void UpdateExtension<T>(object value)
        {
            // For a null value the document stays empty; it is then used neither to replace nor to
            // add an element.
            XmlDocument document = new XmlDocument();

            if (value != null)
            {
                StringBuilder builder = new StringBuilder();
                XmlWriter writer = XmlWriter.Create(builder);

                try
                {
                    // This choice must agree with the one GetConfigurationExtension makes for the
                    // same type, or the stored element could not be read back.
                    if (UsesXmlSerialization(typeof(T)))
                    {
                        XmlSerializer serializer = new XmlSerializer(typeof(T));
                        serializer.Serialize(writer, value);
                    }
                    else
                    {
                        DataContractSerializer serializer2 = new DataContractSerializer(typeof(T));
                        serializer2.WriteObject(writer, value);
                    }
                }
                finally
                {
                    writer.Close();
                }

                document.InnerXml = builder.ToString();
            }

            // The lookup runs even for a null value, so removal also needs a type that has an XML
            // name.
            XmlQualifiedName name = EncodeableFactory.GetXmlName(typeof(T));

            if (name == null)
            {
                throw new ArgumentException("Type does not seem to support DataContract serialization");
            }

            XmlQualifiedName qualifiedName = name;


            // Only the first matching element is replaced or removed, and null entries are
            // skipped. Example: with extensions [A, B] and a new value for B, index 1 is
            // overwritten. With value null, B is removed and A stays.
            for (int ii = 0; ii < Extensions.Count; ii++)
            {
                if (Extensions[ii] != null && Extensions[ii].LocalName == qualifiedName.Name && Extensions[ii].NamespaceURI == qualifiedName.Namespace)
                {
                    if (value == null)
                    {
                        Extensions.RemoveAt(ii);
                    }
                    else
                    {
                        Extensions[ii] = document.DocumentElement;
                    }

                    return;
                }
            }

            // With no match a new element is appended; a null value with no match leaves the list
            // unchanged.
            if (value != null)
            {
                Extensions.Add(document.DocumentElement);
            }
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets the CertificateCheckSettings page of the SecuredApplication.
        /// </summary>
        public CertificateCheckSettings CertificateCheckSettings
        {
            get
            {
                // The lookup repeats on every read while the extension is missing. Once an element
                // is found, later edits to Extensions are not seen until SetConfigurationExtension
                // refreshes this field.
                if (m_certificateCheckSettings == null)
                {
                    m_certificateCheckSettings = this.GetConfigurationExtension<CertificateCheckSettings>();
                    return m_certificateCheckSettings;
                }

                return m_certificateCheckSettings;
            }
        }
        /// <summary>
        /// Gets the ClientSettings page of the SecuredApplication.
        /// </summary>
        public ClientSettings ClientSettings
        {
            get
            {
                if (m_clientSettings == null)
                {
                    m_clientSettings = this.GetConfigurationExtension<ClientSettings>();
                    return m_clientSettings;
                }

                return m_clientSettings;
            }
        }
        /// <summary>
        /// Gets or sets the EndpointSettings page of the SecuredApplication.
        /// </summary>
        public EndpointSettings EndpointSettings
        {
            get
            {
                if (m_endpointSettings == null)
                {
                    m_endpointSettings = this.GetConfigurationExtension<EndpointSettings>();
                    return m_endpointSettings;
                }

                return m_endpointSettings;
            }
            set
            {
                // The setter only replaces the cached object; Extensions changes later, when
                // UpdateXmlExtenions passes the field to Set. Setting null makes the next read
                // parse the stored element again.
                m_endpointSettings = value;
            }
        }
        /// <summary>
        /// Gets the InstallationSettings page of the SecuredApplication.
        /// </summary>
        public InstallationSettings InstallationSettings
        {
            get
            {
                if (m_installationSettings == null)
                {
                    m_installationSettings = this.GetConfigurationExtension<InstallationSettings>();
                    return m_installationSettings;
                }

                return m_installationSettings;
            }
        }
        /// <summary>
        /// Gets the SessionSettings page of the SecuredApplication.
        /// </summary>
        public SessionSettings SessionSettings
        {
            get
            {
                if (m_sessionSettings == null)
                {
                    m_sessionSettings = this.GetConfigurationExtension<SessionSettings>();
                    return m_sessionSettings;
                }

                return m_sessionSettings;
            }
        }
        /// <summary>
        /// Gets the SubscriptionSettings page of the SecuredApplication.
        /// </summary>
        public SubscriptionSettings SubscriptionSettings
        {
            get
            {
                if (m_subsrciptionSettings == null)
                {
                    m_subsrciptionSettings = this.GetConfigurationExtension<SubscriptionSettings>();
                    return m_subsrciptionSettings;
                }

                return m_subsrciptionSettings;
            }
        }
        /// <summary>
        /// Gets the ServerSettings page of the SecuredApplication.
        /// </summary>
        public ServerSettings ServerSettings
        {
            get
            {
                if (m_serverSettings == null)
                {
                    m_serverSettings = this.GetConfigurationExtension<ServerSettings>();
                    return m_serverSettings;
                }

                return m_serverSettings;
            }
        }
        /// <summary>
        /// Gets the ThreadPoolSettings page of the SecuredApplication.
        /// </summary>
        public ThreadPoolSettings ThreadPoolSettings
        {
            get
            {
                if (m_threadPoolSettings == null)
                {
                    m_threadPoolSettings = this.GetConfigurationExtension<ThreadPoolSettings>();
                    return m_threadPoolSettings;
                }

                return m_threadPoolSettings;
            }
        }
        /// <summary>
        /// Gets or sets the TraceSettings page of the SecuredApplication.
        /// </summary>
        public TraceSettings TraceSettings
        {
            get
            {
                if (m_traceSettings == null)
                {
                    m_traceSettings = this.GetConfigurationExtension<TraceSettings>();
                    return m_traceSettings;
                }

                return m_traceSettings;
            }
            set
            {
                // As with EndpointSettings, only the cache is replaced here, and the new object is
                // handed to Set during UpdateXmlExtenions.
                m_traceSettings = value;
            }
        }
        /// <summary>
        /// Gets the TransportSettings page of the SecuredApplication.
        /// </summary>
        public TransportSettings TransportSettings
        {
            get
            {
                if (m_transportSettings == null)
                {
                    // Same lazy lookup as the other pages. With no setter, a new object goes
                    // through SetConfigurationExtension, while edits to the returned object are
                    // passed on by UpdateXmlExtenions.
                    m_transportSettings = this.GetConfigurationExtension<TransportSettings>();
                    return m_transportSettings;
                }

                return m_transportSettings;
            }
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Updates the XML extenions.
        /// </summary>
        protected void UpdateXmlExtenions()
        {
            // IndexExtensions runs before any Set call. Then each cached page that is not null
            // goes to Set with a null name, so pages never read or set are not passed to Set.
            IndexExtensions();

            if (m_certificateCheckSettings != null)
            {
                Set<CertificateCheckSettings>(m_certificateCheckSettings, null);
            }

            if (m_clientSettings != null)
            {
                Set<ClientSettings>(m_clientSettings, null);
            }

            if (m_endpointSettings != null)
            {
                Set<EndpointSettings>(m_endpointSettings, null);
            }

            if (m_installationSettings != null)
            {
                Set<InstallationSettings>(m_installationSettings, null);
            }

            if (m_sessionSettings != null)
            {
                Set<SessionSettings>(m_sessionSettings, null);
            }

            if (m_subsrciptionSettings != null)
            {
                Set<SubscriptionSettings>(m_subsrciptionSettings, null);
            }

            if (m_serverSettings != null)
            {
                Set<ServerSettings>(m_serverSettings, null);
            }

            if (m_threadPoolSettings != null)
            {
                Set<ThreadPoolSettings>(m_threadPoolSettings, null);
            }

            if (m_traceSettings != null)
            {
                Set<TraceSettings>(m_traceSettings, null);
            }

            if (m_transportSettings != null)
            {
                Set<TransportSettings>(m_transportSettings, null);
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Saves this instance.
        /// </summary>
        public virtual void Save()
        {
            // Persisting subclasses override this; on this base class it always throws
            // NotSupportedException.
            throw new NotSupportedException();
        }
        #endregion

        #region IConfiguration Members
        /// <summary>
        /// The explicit IConfiguration members forward to the inherited SecuredApplication
        /// properties. ConfigurationMode, LastExportTime, ConfigurationFile, TrustedCertificates
        /// and IssuerCertificates are read-only through the interface.
        /// </summary>
        string IConfiguration.ApplicationName
        {
            get { return ApplicationName; }
            set { ApplicationName = value; }
        }


        string IConfiguration.ApplicationUri
        {
            get { return ApplicationUri; }
            set { ApplicationUri = value; }
        }


        ApplicationType IConfiguration.ApplicationType
        {
            get { return ApplicationType; }
            set { ApplicationType = value; }
        }


        string IConfiguration.ProductName
        {
            get { return ProductName; }
            set { ProductName = value; }
        }


        string IConfiguration.ConfigurationMode
        {
            get { return ConfigurationMode; }
        }


        DateTime IConfiguration.LastExportTime
        {
            get { return LastExportTime; }
        }


        string IConfiguration.ConfigurationFile
        {
            get { return ConfigurationFile; }
        }


        string IConfiguration.ExecutableFile
        {
            get { return ExecutableFile; }
            set { ExecutableFile = value; }
        }

        CertificateIdentifier IConfiguration.ApplicationCertificate
        {
            get { return ApplicationCertificate; }
            set { ApplicationCertificate = value; }
        }


        CertificateStoreIdentifier IConfiguration.TrustedCertificateStore
        {
            get { return TrustedCertificateStore; }
            set { TrustedCertificateStore = value; }
        }

        CertificateList IConfiguration.TrustedCertificates
        {
            get { return TrustedCertificates; }
        }

        CertificateStoreIdentifier IConfiguration.IssuerCertificateStore
        {
            get { return IssuerCertificateStore; }
            set { IssuerCertificateStore = value; }
        }

        CertificateList IConfiguration.IssuerCertificates
        {
            get { return IssuerCertificates; }
        }

        CertificateStoreIdentifier IConfiguration.RejectedCertificatesStore
        {
            get { return RejectedCertificatesStore; }
            set { RejectedCertificatesStore = value; }
        }

        ListOfBaseAddresses IConfiguration.BaseAddresses
        {
            get { return BaseAddresses; }
            set { BaseAddresses = value; }
        }

        ListOfSecurityProfiles IConfiguration.SecurityProfiles
        {
            get { return SecurityProfiles; }
            set { SecurityProfiles = value; }
        }

        /// <summary>
        /// The generic Get and Set members forward to this object's Get&lt;T&gt; and Set&lt;T&gt;,
        /// passing the optional XML name through unchanged.
        /// </summary>
        T IConfiguration.Get<T>(bool silent, XmlQualifiedName name)
        {
            return Get<T>(silent, name);
        }

        void IConfiguration.Set<T>(T extension, XmlQualifiedName name)
        {
            Set<T>(extension, name);
        }
        #endregion
    }
}
