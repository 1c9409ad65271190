using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using NormeTra.UaBase;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml;
using NormeTra.UaSchema;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace NormeTra.UaBase
{
    /// <summary>
    /// A class that supports initial configuration of an OPC UA application.
    /// </summary>
    public class ApplicationInstanceBase
    {
    #region Public Static Properties
        /// <summary>
        /// Gets an instance of a <code>ApplicationInstanceBase</code>.
        /// </summary>
        public static ApplicationInstanceBase Default
        {
            get
            {
                return m_Default;
            }
        }
    #endregion

    #region Public Properties
        /// <summary>
        /// Gets or sets the name of the application.
        /// </summary>
        /// <value>The name of the application.</value>
        public string ApplicationName
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the application URI.
        /// </summary>
        /// <value>The application URI.</value>
        public string ApplicationUri
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the type of the application.
        /// </summary>
        /// <value>The type of the application.</value>
        public ApplicationType ApplicationType
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the product URI.
        /// </summary>
        /// <value>The product URI.</value>
        public string ProductUri
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the product version.
        /// </summary>
        /// <value>The product version.</value>
        public string ProductVersion
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the protocol factory.
        /// </summary>
        /// <value>The protocol factory.</value>
        public IProtocolFactory ProtocolFactory
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the security provider.
        /// </summary>
        /// <value>The security provider.</value>
        public ISecurityProvider SecurityProvider
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets the application instance certificate.
        /// </summary>
        /// <value>The application instance certificate.</value>
        public ICertificate ApplicationCertificate
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets the store containing the trusted certificates.
        /// </summary>
        /// <value>The trusted certificate store.</value>
        public ICertificateStore TrustedStore
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets the store containing the trusted certificate authorities
        /// that are used to check certificate signatures and chains.
        /// </summary>
        /// <value>The issuer store.</value>
        public ICertificateStore IssuerStore
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets the store containing the invalid certificates.
        /// </summary>
        /// <value>The invalid certificate store.</value>
        public ICertificateStore RejectedStore
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets the object used to validate certificates.
        /// </summary>
        /// <value>The certificate validator.</value>
        public ICertificateValidator CertificateValidator
        {
            get;
            set;
        }
                
        /// <summary>
        /// Gets or sets the known type factory.
        /// </summary>
        /// <value>The known type factory.</value>
        public EncodeableFactory KnownTypeFactory
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets the default endpoint configuration.
        /// </summary>
        /// <value>The default endpoint configuration.</value>
        public EndpointConfiguration DefaultEndpointConfiguration
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets the server thread pool.
        /// </summary>
        /// <value>The server thread pool.</value>
        public ApplicationThreadPool ThreadPool
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the certificate group configuration.
        /// </summary>
        /// <value>The certificate group configuration.</value>
        public IList<CertificateGroup> CertificateGroups
        {
            get;
            private set;
        }
        
        /// <summary>
        /// Gets or sets the implementation of the reverse connect manager.
        /// </summary>
        /// <value>The reverse connect manager is available in the server object.</value>
        public ReverseConnectManager ReverseConnectManager
        { 
            get
            {
                if (m_reverseConnect == null)
                {
                    this.m_reverseConnect = new ReverseConnectManager();
                    this.m_reverseConnect.Start(this);
                }
                    
                return this.m_reverseConnect;
            }
            private set
            {
                m_reverseConnect = value;
            }
        }

        /// <summary>
        /// Gets or sets the implementation of the global discovery service.
        /// </summary>
        /// <value>The GDS handler is available in the server object.</value>
        public IGlobalDiscoveryService GdsHandler { get; set; }
    #endregion

        /// <summary>
        /// Finds the certificate validator configured for an endpoint.
        /// </summary>
        /// <param name="endpointUrl">The endpoint URL.</param>
        /// <returns>The certificate validator.</returns>
        public ICertificateValidator FindCertificateValidator(string endpointUrl)
        {
            if (Endpoints != null)
            {
                foreach (EndpointDescription endpoint in Endpoints)
                { 
                    NormeTra.UaSchema.EndpointConfiguration config = endpoint.UserData as NormeTra.UaSchema.EndpointConfiguration;
                                            
                    if (config != null)
                    {
                        if (String.Compare(config.EndpointUrl, endpointUrl, StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            return config.CertificateValidator;
                        }
                    }
                }
            }

            return CertificateValidator;
        }

        /// <summary>
        /// Updates the certificate validator used for an endpoint.
        /// </summary>
        /// <param name="endpointUrl">The endpoint Url.</param>
        /// <param name="validator">The new validator.</param>
        /// <exception cref="System.ArgumentNullException">'validator'</exception>
        /// <exception cref="System.ArgumentException">No validator has been configured for the specified endpoint.;'endpointUrl'</exception>
        public void UpdateCertificateValidator(string endpointUrl, ICertificateValidator validator)
        {
            if (validator == null)
            {
                throw new ArgumentNullException("validator");
            }

            if (String.IsNullOrEmpty(endpointUrl))
            {
                CertificateValidator = validator;
                return;
            }

            if (Endpoints != null)
            {
                foreach (EndpointDescription endpoint in Endpoints)
                {
                    NormeTra.UaSchema.EndpointConfiguration config = endpoint.UserData as NormeTra.UaSchema.EndpointConfiguration;
                                            
                    if (config != null)
                    {
                        if (String.Compare(config.EndpointUrl, endpointUrl, StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            config.CertificateValidator = validator;
                            return;
                        }
                    }
                }
            }

            throw new ArgumentException("No validator has been configured for the specified endpoint.", "endpointUrl");
        }

        /// <summary>
        /// Creates the default protocol factory.
        /// </summary>
        protected virtual void CreateDefaultProtocolFactory()
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
            { 
                TraceBase<TraceStackModuleInfo>.ProgramFlow("=> ApplicationInstanceBase.ProtocolFactory");
            }

            try
            {
                this.ProtocolFactory = new DefaultProtocolFactory();
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                {
                    TraceBase<TraceStackModuleInfo>.ProgramFlow("<= ApplicationInstanceBase.ProtocolFactory");
                }
            }
        }
        
        /// <summary>
        /// Creates the default security provider
        /// </summary>
        protected virtual void CreateDefaultSecurityProvider()
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
            {
                TraceBase<TraceStackModuleInfo>.ProgramFlow("=> ApplicationInstanceBase.CreateSecurityProvider");
            }

            try
            {
                this.SecurityProvider = new DefaultSecurityProvider();
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                {
                    TraceBase<TraceStackModuleInfo>.ProgramFlow("<= ApplicationInstanceBase.CreateSecurityProvider");
                }
            }
        }

        /// <summary>
        /// Changes the application certificate used in the server.
        /// </summary>
        /// <remarks>
        /// Will convert the certificate to a form suitable for transmitting over a UA connection.
        /// </remarks>
        public void ChangeCertificate(ICertificate oldCertificate, ICertificate newCertificate)
        {
            if (newCertificate == null)
            {
                throw new ArgumentNullException("newCertificate");
            }

            if (this.ApplicationCertificate == null || (oldCertificate != null && this.ApplicationCertificate.Thumbprint == oldCertificate.Thumbprint))
            {
                this.ApplicationSettings.ApplicationCertificate.SubjectName = newCertificate.SubjectName;
                this.ApplicationSettings.ApplicationCertificate.Thumbprint = newCertificate.Thumbprint;

                this.ApplicationCertificate = newCertificate;
                this.CertificateValidator.ChangeApplicationCertificate(newCertificate);

                if (TraceBase<TraceStackModuleInfo>.IncludeInfo)
                { 
                    TraceBase<TraceStackModuleInfo>.Info("New ApplicationInstanceCertificate (" + newCertificate.Thumbprint + ") assigned.");
                }
            }

            bool endpointSettingsChanged = false;

            EndpointSettings endpointSettings = this.ApplicationSettings.EndpointSettings;

            if (Endpoints != null)
            {
                List<EndpointDescription> remainingEndpoints = new List<EndpointDescription>();
                List<NormeTra.UaSchema.EndpointConfiguration> changedEndpoints = new List<NormeTra.UaSchema.EndpointConfiguration>();

                foreach (EndpointDescription endpoint in this.Endpoints)
                {
                    NormeTra.UaSchema.EndpointConfiguration config = endpoint.UserData as NormeTra.UaSchema.EndpointConfiguration;

                    if (config == null)
                    {
                        remainingEndpoints.Add(endpoint);
                        continue;
                    }

                    // only change endpoints using the old certificate
                    if (config.Certificate != null && oldCertificate != null && config.Certificate.Thumbprint == oldCertificate.Thumbprint)
                    {
                        if (!changedEndpoints.Contains(config))
                        {
                            changedEndpoints.Add(config);
                        }

                        remainingEndpoints.Add(endpoint);
                    }
                }

                // assign the new certificate to the endpoints using the old certificate.
                foreach (NormeTra.UaSchema.EndpointConfiguration endpoint in changedEndpoints)
                {
                    endpoint.Certificate = newCertificate;

                    if (endpoint.CertificateValidator != null)
                    {
                        endpoint.CertificateValidator.ChangeApplicationCertificate(newCertificate);
                    }

                    endpoint.ApplicationCertificateSubjectName = newCertificate.SubjectName;
                    endpoint.ApplicationCertificateThumbprint = newCertificate.Thumbprint;

                    foreach (NormeTra.UaSchema.EndpointConfiguration setting in endpointSettings.Endpoint)
                    {
                        if (setting.EndpointUrl == endpoint.EndpointUrl)
                        {
                            setting.ApplicationCertificateSubjectName = newCertificate.SubjectName;
                            setting.ApplicationCertificateThumbprint = newCertificate.Thumbprint;
                            endpointSettingsChanged = true;
                            break;
                        }
                    }
                }

                // update certificates for any remaining endpoints.
                if (remainingEndpoints.Count != 0)
                {
                    foreach (EndpointDescription endpoint in remainingEndpoints)
                    {
                        NormeTra.UaSchema.EndpointConfiguration config = endpoint.UserData as NormeTra.UaSchema.EndpointConfiguration;

                        // format the certificate information.
                        List<byte[]> certificateData = new List<byte[]>();
                        certificateData.Add(newCertificate.GetRawData(false));

                        if (config == null || !config.DisableIncludeChains)
                        {
                            ICertificateValidator certificateValidator = this.CertificateValidator;

                            if (config != null && config.CertificateValidator != null)
                            {
                                certificateValidator = config.CertificateValidator;
                            }

                            foreach (ICertificate issuer in certificateValidator.GetIssuers(newCertificate))
                            {
                                certificateData.Add(issuer.GetRawData(false));
                            }
                        }

                        endpoint.ServerCertificate = SecurityUtils.Concat(certificateData.ToArray());

                        if (TraceBase<TraceStackModuleInfo>.IncludeInfo)
                        { 
                            TraceBase<TraceStackModuleInfo>.Info("New Certificate (" + newCertificate.Thumbprint + ") assigned to endpoint " + endpoint.EndpointUrl + ", " + endpoint.SecurityPolicyUri + ".");
                        }
                    }
                }
            }

            if (endpointSettingsChanged)
            {
                this.ApplicationSettings.EndpointSettings = endpointSettings;
            }

            // update the certificate group cache.
            CreateCertificateGroups();
        }

        /// <summary>
        /// Gets or sets the endpoints the application supports.
        /// </summary>
        /// <value>The endpoints.</value>
        public IList<EndpointDescription> Endpoints
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets a value indicating whether this instance has been started.
        /// </summary>
        /// <value><c>true</c> if this instance is started; otherwise, <c>false</c>.</value>
        public bool IsStarted
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets or sets a value indicating whether the application instance certificate
        /// will be automatically created on load if it does not exist.
        /// </summary>
        /// <value><c>true</c> if setting create on load; otherwise, <c>false</c>.</value>
        public bool AutoCreateCertificate
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a value indicating whether error reporting should be suppressed.
        /// </summary>
        /// <value><c>true</c> if suppress error reporting; otherwise, <c>false</c>.</value>
        public bool SuppressErrorReporting
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the application configuration.
        /// </summary>
        /// <value>The application settings.</value>
        public IConfiguration ApplicationSettings
        {
            get;
            protected set;
        }
        
        /// <summary>
        /// Occurs when an application certificate isn't found in the store.
        /// </summary>
        public event CreateCertificateEventHandler MissingApplicationCertificate;
        
        /// <summary>
        /// Gets or sets the configuration file path.
        /// </summary>
        /// <value>The configuration file path.</value>
        public string ConfigurationFilePath
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets the name of the embedded configuration assembly.
        /// </summary>
        /// <value>The name of the embedded configuration assembly.</value>
        public string EmbeddedConfigurationAssemblyName
        {
            get;
            set;
        }

        /// <summary>
        /// Occurs when an untrusted certificate is encountered.
        /// </summary>
        public event UntrustedCertificateEventHandler UntrustedCertificate;

        /// <summary>
        /// An event raised when configuration changed after load.
        /// </summary>
        public event EventHandler ConfigurationChanged;

        /// <summary>
        /// An event raised after configuration has been loaded.
        /// </summary>
        public event EventHandler ApplicationSettingsLoaded;

        /// <summary>
        /// Gets or sets a value indicating whether any unsaved changes to the configuration
        /// need to be saved.
        /// </summary>
        /// <value><c>true</c> if configuration dirty; otherwise, <c>false</c>.</value>
        protected bool ConfigurationDirty
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets a value indicating whether configuration was loaded.
        /// </summary>
        /// <value><c>true</c> if configuration loaded; otherwise, <c>false</c>.</value>
        protected bool ConfigurationLoaded
        {
            get;
            set;
        }
        
        private static readonly ApplicationInstanceBase m_Default = new ApplicationInstanceBase();
        private static readonly List<string> s_AcceptedHttpsCertificates = new List<string>();
        private readonly object m_lock = new object();
        private List<StatusCode> m_endpointStatus;
        private ReverseConnectManager m_reverseConnect;
        
        /// <summary>
        /// An event raised when an untrusted Https certificate is encountered.
        /// </summary>
        private static event UntrustedCertificateEventHandler s_UntrustedHttpsCertificate;

        /// <summary>
        /// Handles the show certificate validation event.
        /// </summary>
        private static bool HttpsCertificateValidationCallback(
            object sender,
            X509Certificate certificate,
            X509Chain chain,
            SslPolicyErrors sslPolicyErrors)
        {
            // convert to internal certificate type.
            ICertificate application = null;
            List<ICertificate> issuers = new List<ICertificate>();
            
            for (int ii = 0; ii < chain.ChainElements.Count; ii++)
            {
                X509ChainElement element = chain.ChainElements[ii];
                
                if (ii == 0)
                {
                    application = new NormeTra.UaBase.Certificate(element.Certificate);
                }
                else
                {
                    issuers.Add(new NormeTra.UaBase.Certificate(element.Certificate));
                }
            }

            if (s_AcceptedHttpsCertificates.Contains(application.Thumbprint))
            {
                return true;
            }

            StatusCode error = 0;

            foreach (X509ChainStatus status in chain.ChainStatus)
            {
                X509ChainStatusFlags flag = status.Status;
                
                if (flag == X509ChainStatusFlags.UntrustedRoot || flag == X509ChainStatusFlags.PartialChain)
                {
                    error = StatusCodes.BadCertificateUntrusted;
                }
            }
            
            // raise an error event.
            CertificateValidationEventArgs e = new CertificateValidationEventArgs(
                null,
                null,
                null,
                null,
                error,
                application,
                issuers.ToArray());

            UntrustedCertificateEventArgs arg = new UntrustedCertificateEventArgs(Default, e);

            if (s_UntrustedHttpsCertificate != null)
            {
                s_UntrustedHttpsCertificate(Default, arg);

                if (arg.Accept)
                {
                    s_AcceptedHttpsCertificates.Add(application.Thumbprint);
                    return true;
                }
            }
             
            return false;
        }

        internal X509Certificate2[] GetDefaultCertificateChain()
        {
            ClientSettings settings = ApplicationSettings.ClientSettings;

            if (settings != null && settings.DisableIncludeChains)
            {
                return null;
            }

            List<X509Certificate2> certificateChain = new List<X509Certificate2>();

            if (ApplicationCertificate != null)
            {
                IList<ICertificate> issuers = CertificateValidator.GetIssuers(ApplicationCertificate);

                if (issuers != null)
                {
                    foreach (ICertificate issuer in issuers)
                    {
                        certificateChain.Add(issuer.InternalCertificate);
                    }
                }
            }

            return certificateChain.ToArray();
        }

        /// <summary>
        /// Creates the server wide message context suitable for initializing transport channels.
        /// </summary>
        /// <returns></returns>
        public MessageContext GetServerMessageContext()
        {
            MessageContext messageContext = new MessageContext(this.DefaultEndpointConfiguration)
            {
                Factory =  KnownTypeFactory,
                NamespaceUris = { ApplicationUri },
                ServerUris = { ApplicationUri }
            };
           
            return messageContext;
        }
        
        /// <summary>
        /// Returns the status associated with the endpoint.
        /// </summary>
        /// <param name="endpoint">The endpoint.</param>
        /// <returns>The endpoint status.</returns>
        public StatusCode GetEndpointStatus(EndpointDescription endpoint)
        {
            lock (m_lock)
            {
                if (m_endpointStatus != null)
                {
                    for (int ii = 0; ii < this.Endpoints.Count; ii++)
                    {
                        if (Object.ReferenceEquals(endpoint, this.Endpoints[ii]))
                        {
                            return m_endpointStatus[ii];
                        }
                    }
                }
            }

            return StatusCodes.BadNoData;
        }

        /// <summary>
        /// Sets the status associated with the endpoint.
        /// </summary>
        public void SetEndpointStatus(EndpointDescription endpoint, StatusCode status)
        {
            lock (m_lock)
            {
                if (m_endpointStatus == null)
                {
                    m_endpointStatus = new List<StatusCode>(this.Endpoints.Count);

                    for (int ii = 0; ii < this.Endpoints.Count; ii++)
                    {
                        m_endpointStatus.Add(StatusCodes.Uncertain);
                    }
                }

                for (int ii = 0; ii < this.Endpoints.Count; ii++)
                {
                    if (Object.ReferenceEquals(endpoint, this.Endpoints[ii]))
                    {
                        m_endpointStatus[ii] = status;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Assigns some base parameters for the application instance.
        /// </summary>
        /// <param name="settings">The settings.</param>
        public virtual void SetApplicationSettings(IConfiguration settings)
        {
            if (this.ConfigurationLoaded)
            { 
                throw new InvalidOperationException("This method cannot be called after Start() has been called.");
            }

            this.ApplicationSettings = settings;

            ApplyTraceSettings();
        }
        
        /// <summary>
        /// Loads an extension to the application configuration.
        /// </summary>
        /// <typeparam name="T">The type of the extension.</typeparam>
        /// <param name="silent">if set to <c>true</c> [silent].</param>
        /// <param name="elementName">The name of the XML element containing the extension.</param>
        /// <returns>The configuration with the extension.</returns>
        public T GetConfigurationExtension<T>(bool silent, XmlQualifiedName elementName = null)
            where T : class, new()
        {
            return this.ApplicationSettings.Get<T>(silent, elementName);
        }
        
        /// <summary>
        /// Sets an extension to the application configuration.
        /// </summary>
        /// <typeparam name="T">The type of the extension.</typeparam>
        /// <param name="extension">The extension.</param>
        public void SetConfigurationExtension<T>(T extension)
            where T : class
        {
            ApplicationSettings.Set(extension);
        }

        /// <summary>
        /// Validates a certificate.
        /// </summary>
        public virtual void ValidateCertificate(ICertificate certificate)
        {
            ValidateCertificate(certificate, null, null);
        }
        
        /// <summary>
        /// Validates a certificate for a specific endpoint.
        /// </summary>
        public void ValidateCertificate(ICertificate certificate, string applicationUri, string endpointUrl)
        {
            if (CertificateValidator == null)
            {
                // update the validator.
                InitializeCertificateValidator();
            }
            
            CertificateValidator.Validate(certificate, applicationUri, endpointUrl);
        }
        
        /// <summary>
        /// Initializes the certificate validator.
        /// </summary>
        private void InitializeCertificateValidator()
        {
            if (CertificateValidator == null)
            {   
                NormeTra.UaSchema.CertificateCheckSettings settings = this.ApplicationSettings.CertificateCheckSettings;

                if (settings != null)
                {
                    // pre-index checks for faster lookup.
                    settings.BuildIndex();
                }

                this.CertificateValidator = this.SecurityProvider.CreateCertificateValidator(
                    new CertificateValidatorSettings()
                    {
                        ApplicationCertificate = this.ApplicationCertificate,
                        TrustedStore = this.TrustedStore,
                        IssuersStore = this.IssuerStore,
                        RejectedStore = this.RejectedStore,
                        DefaultCheckSettings = (settings != null) ? settings.Default : null,
                        PerCertificateCheckSettings = (settings != null) ? settings.PerCertificateSettings : null,
                        CacheAfterValidation = true
                    });
            
                this.CertificateValidator.ValidationError += this.CertificateValidator_ValidationError;
            }
        }

        /// <summary>
        /// Writes a certificate to the trusted certificate store.
        /// </summary>
        public virtual void AddCertificateToTrustList(ICertificate certificate)
        {
            try
            {
                // only way to check if its already in the trust list is to validate.
                ValidateCertificate(certificate);
            }
            catch (StatusException e)
            {
                if (e.StatusCode != StatusCodes.BadCertificateUntrusted)
                {
                    throw;
                }
            }

            if (this.TrustedStore == null)
            {
                throw new StatusException(StatusCodes.BadConfigurationError, "The application does not have a trust list defined.");
            }

            this.TrustedStore.Add(certificate, true, false, null);
        }

    #region Public Methods
        /// <summary>
        /// Starts the specified application.
        /// </summary>
        public void Start()
        {
            Start(null, null, null);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ApplicationInstanceBase"/> class.
        /// </summary>
        public ApplicationInstanceBase()
        {
            ApplicationLicenseManager.Initialize();
        }

        /// <summary>
        /// Starts a client connecting to a server.
        /// </summary>
        /// <param name="callback">This will be called once after the channel is connected.</param>
        /// <param name="userData">User Data.</param>
        public void Start(WaitCallback callback, object userData)
        {
            Start(null, callback, userData);
        }
        
        /// <summary>
        /// Starts a server listening for requests.
        /// </summary>
        public virtual void Start(ServerBase server, WaitCallback callback, object userData, bool silent = false)
        {
            try
            {
                // used to spread keep alive timers over the entire keep alive intervals.
                Utils.InitializeTickCounting();

                // clear dirty flag.
                this.ConfigurationDirty = false;

                // create default protocol factory if not explicitly set by user.
                if (this.ProtocolFactory == null)
                {
                    CreateDefaultProtocolFactory();
                }
                
                // create default security provider if not explicitly set by user.
                if (this.SecurityProvider == null)
                {
                    CreateDefaultSecurityProvider();
                }

                // load configuration from configured sources.
                if (this.ApplicationSettings == null)
                {
                    LoadConfiguration(silent, server != null);
                }

                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall)
                { 
                    TraceBase<TraceStackModuleInfo>.InterfaceCall("=> ApplicationInstanceBase.Start");
                }

                // ensure events are raised.
                CallApplicationSettingsLoaded();

                // validate configuration (e.g. create certificates as required).
                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                {
                    TraceBase<TraceStackModuleInfo>.ProgramFlow("=> Calling CheckConfiguration");
                }

                CheckConfiguration(silent);

                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                {
                    TraceBase<TraceStackModuleInfo>.ProgramFlow("<= Calling CheckConfiguration");
                }

                // save dirty changes.
                if (ConfigurationDirty)
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                    {
                        TraceBase<TraceStackModuleInfo>.ProgramFlow("=> Calling ChangesCompleted");
                    }

                    ChangesCompleted();

                    if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                    {
                        TraceBase<TraceStackModuleInfo>.ProgramFlow("<= Calling ChangesCompleted");
                    }
                }

                ConfigurationLoaded = true;

                ApplicationLicense license;

                if (LicenceManager.CheckLicense("PRODUCT-LICENSE-CERTIFICATE-PLACEHOLDER", server != null, this.ProductUri, out license) != StatusCodes.Good)
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                    {
                        TraceBase<TraceStackModuleInfo>.ProgramFlow("=> Calling ApplicationInDemoMode");
                    }

                    ApplicationInDemoMode(license);

                    if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                    {
                        TraceBase<TraceStackModuleInfo>.ProgramFlow("<= Calling ApplicationInDemoMode");
                    }
                }

                int workerThreads;
                int completionPortThreads;

                System.Threading.ThreadPool.GetMinThreads(out workerThreads, out completionPortThreads);
                System.Threading.ThreadPool.SetMinThreads(Math.Max(workerThreads, 25), completionPortThreads);

                if (server != null)
                {
                    server.Start(this);
                }

                IsStarted = true;

                StartGdsHandlerIfConfigured();

                // invoke the optional startup callback.
                if (callback != null)
                {
                    callback(userData);
                }
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall)
                {
                    TraceBase<TraceStackModuleInfo>.InterfaceCall("<= ApplicationInstanceBase.Start");
                }
            }
        }
    #endregion

    #region Protected Methods

        /// <summary>
        /// Ensures the ApplicationSettingsLoaded event is raised.
        /// </summary>
        protected void CallApplicationSettingsLoaded()
        {
            EventHandler handler = this.ApplicationSettingsLoaded;
            
            if (handler != null)
            {
                try
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                    { 
                        TraceBase<TraceStackModuleInfo>.ProgramFlow("CALL ApplicationSettingsLoaded {0}", handler.Method.Name);
                    }
                    
                    handler(this, new EventArgs());
                }
                catch (Exception e)
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeError)
                    { 
                        TraceBase<TraceStackModuleInfo>.Error(e, "Error on ApplicationSettingsLoaded");
                    }

                    throw;
                }
                finally
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                    {
                        TraceBase<TraceStackModuleInfo>.ProgramFlow("DONE ApplicationSettingsLoaded");
                    }
                }
            }
        }

        /// <summary>
        /// Raised when the application configuration changes.
        /// </summary>
        protected virtual void ChangesCompleted()
        {
            EventHandler handler = this.ConfigurationChanged;
            
            if (handler != null)
            {
                try
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                    { 
                        TraceBase<TraceStackModuleInfo>.ProgramFlow("CALL ConfigurationChanged {0}", handler.Method.Name);
                    }
                    
                    handler(this, new EventArgs());
                }
                catch (Exception e)
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeError)
                    { 
                        TraceBase<TraceStackModuleInfo>.Error(e, "Error on ConfigurationChanged");
                    }

                    throw;
                }
                finally
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                    {
                        TraceBase<TraceStackModuleInfo>.ProgramFlow("DONE ConfigurationChanged");
                    }
                }
            }
        }

        /// <summary>
        /// Notifies the base that the application is running in demo mode.
        /// </summary>
        protected virtual void ApplicationInDemoMode(ApplicationLicense license)
        {
            PlatformUtils.WriteEventLog(this, "OPC UA Application is running in demo mode", PlatformUtils.LogEntryType.Information);
        }

        /// <summary>
        /// Starts the GDS Handler to enable connection to a GDS server (only available in the secured toolkit).
        /// </summary>
        protected void StartGdsHandlerIfConfigured()
        {
            if (GdsHandler != null)
            {
                GdsSettings gdsSettings = ApplicationSettings.Get<GdsSettings>(true);

                if (gdsSettings != null)
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall)
                    {
                        TraceBase<TraceStackModuleInfo>.InterfaceCall("=> Calling GdsHandler.Start");
                    }

                    try
                    {
                        GdsHandler.Start(ApplicationSettings.Get<GdsSettings>(true));
                    }
                    catch (Exception e)
                    {
                        if (TraceBase<TraceStackModuleInfo>.IncludeError)
                        {
                            TraceBase<TraceStackModuleInfo>.Error(e, "Unexcepted error on GdsHandler.Start");
                        }

                        throw;
                    }
                    finally
                    {
                        if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall)
                        {
                            TraceBase<TraceStackModuleInfo>.InterfaceCall("<= Calling GdsHandler.Start");
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Reports the error to the raise the application log error event and trace interface.
        /// </summary>
        private void CertificateValidator_ValidationError(object sender, CertificateValidationEventArgs e)
        {
            UntrustedCertificateEventHandler handler = this.UntrustedCertificate;

            if (handler != null)
            {
                UntrustedCertificateEventArgs args = new UntrustedCertificateEventArgs(this, e);
                
                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                { 
                    TraceBase<TraceStackModuleInfo>.ProgramFlow("CALL UntrustedCertificate");
                }

                try
                {
                    handler(this, args);
                }
                catch (Exception exception)
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeError)
                    { 
                        TraceBase<TraceStackModuleInfo>.Error(exception, "Unexpected error raising UntrustedCertificate event");
                    }

                    throw;
                }

                e.Accept = args.Accept;
                e.AcceptAll = args.AcceptAll;

                if (args.Accept || args.AcceptAll)
                {
                    if (e.Error == StatusCodes.BadSecurityChecksFailed || e.Error == StatusCodes.BadCertificateUntrusted)
                    {
                        if (args.Persist && e.TrustedStore != null)
                        {
                            e.TrustedStore.Add(args.Certificate, true, false, null);

                            if (e.IssuerStore != null && args.Issuers != null)
                            {
                                foreach (ICertificate issuer in args.Issuers)
                                {
                                    e.IssuerStore.Add(issuer, true, false, null);
                                }
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Gets the default application name.
        /// </summary>
        private string GetDefaultApplicationName()
        {
            // try to infer application name from assembly.
            string appName = null;

            if (PlatformUtils.GetEntryAssembly() != null)
            {
                foreach (object attribute in PlatformUtils.GetCustomAttributes(PlatformUtils.GetEntryAssembly(), true))
                {
                    AssemblyTitleAttribute titleAttribute = attribute as AssemblyTitleAttribute;

                    if (titleAttribute != null)
                    {
                        appName = titleAttribute.Title.Replace(" ([FRAMEWORK])", "");
                        appName = appName.Replace(" ", "");
                        break;
                    }
                }
            }

            // try to infer application name for executable.
            if (String.IsNullOrEmpty(appName))
            {
                appName = Environment.GetCommandLineArgs()[0];
                
                int index = appName.LastIndexOf("\\");
                
                if (index >= 0)
                {
                    appName = appName.Substring(index+1);
                }

                index = appName.LastIndexOf(".");

                if (index >= 0)
                {
                    appName = appName.Substring(0, index);
                }
            }

            // last resort, user default application name.
            if (String.IsNullOrEmpty(appName))
            {
                appName = "InsertApplicationName";
            }

            appName += "@localhost";
            return appName;
        }

        /// <summary>
        /// Gets the default product name.
        /// </summary>
        private string GetDefaultProductName()
        {
            // try to infer product name from assembly.
            string productName = null;

            if (PlatformUtils.GetEntryAssembly() != null)
            {
                foreach (object attribute in PlatformUtils.GetCustomAttributes(PlatformUtils.GetEntryAssembly(), true))
                {
                    AssemblyProductAttribute productAttribute = attribute as AssemblyProductAttribute;

                    if (productAttribute != null)
                    {
                        productName = productAttribute.Product;
                        break;
                    }
                }
            }

            // use the application name as the default.
            if (String.IsNullOrEmpty(productName))
            {
                productName = GetDefaultApplicationName();
            }

            return productName;
        }

        /// <summary>
        /// Gets the name of the default organisation.
        /// </summary>
        protected string GetDefaultOrganisationName()
        {
            try
            {
                // try to infer product name from assembly.
                string organizationName = null;

                if (PlatformUtils.GetEntryAssembly() != null)
                {
                    foreach (object attribute in PlatformUtils.GetCustomAttributes(PlatformUtils.GetEntryAssembly(), true))
                    {
                        AssemblyCompanyAttribute companyAttribute = attribute as AssemblyCompanyAttribute;

                        if (companyAttribute != null)
                        {
                            organizationName = companyAttribute.Company;
                            break;
                        }
                    }
                }

                // use the application name as the default.
                if (String.IsNullOrEmpty(organizationName))
                {
                    organizationName = "YourCompanyName";
                }

                return organizationName;
            }
            catch (Exception)
            {
                return "YourCompanyName";
            }
        }

        /// <summary>
        /// Checks the certificates and ensures they are stored in the correct location.
        /// </summary>
        protected virtual bool CheckConfiguration(bool silent)
        {
            string hostName = Dns.GetHostName();

            if (String.IsNullOrEmpty(ApplicationSettings.ApplicationName))
            {
                ApplicationSettings.ApplicationName = GetDefaultApplicationName();
            }

            // check for localhost in DC field (unallowed since 1.05.00.184)
            if (ApplicationSettings.ApplicationName.EndsWith("@localhost"))
            {
                ApplicationSettings.ApplicationName = ApplicationSettings.ApplicationName.Replace("localhost", hostName);
            }

            if (String.IsNullOrEmpty(ApplicationSettings.ProductName))
            {
                ApplicationSettings.ProductName = GetDefaultProductName();
            }
                
            // check for application uri.
            if (String.IsNullOrEmpty(ApplicationSettings.ApplicationUri))
            {
                // generate a unique application uri.
                ApplicationSettings.ApplicationUri = "urn:" + hostName.ToLowerInvariant() + ":" + this.ApplicationSettings.ApplicationName;
                TraceBase<TraceStackModuleInfo>.Warning("Using auto-generated ApplicationUri: {0}", ApplicationSettings.ApplicationUri);
            }

            if (String.IsNullOrEmpty(ApplicationSettings.ExecutableFile))
            {
                ApplicationSettings.ExecutableFile = PlatformUtils.GetExecutableFileName();
            }

            if (!Uri.IsWellFormedUriString(ApplicationSettings.ApplicationUri, UriKind.Absolute))
            {
                StatusCode error = new StatusCode(
                    StatusCodes.BadConfigurationError,
                    "Application URI is not a valid URI: {0}",
                    ApplicationSettings.ApplicationUri);

                TraceBase<TraceStackModuleInfo>.Error(error);

                // throw if not silent?
                if (!silent)
                {
                    throw new StatusException(error);
                }

                // generate a unique application uri.
                ApplicationSettings.ApplicationUri = "urn:" + hostName.ToLowerInvariant() + ":" + this.ApplicationSettings.ApplicationName;
                TraceBase<TraceStackModuleInfo>.Warning("Using auto-generated ApplicationUri: {0}", ApplicationSettings.ApplicationUri);
            }

            UriBuilder builder = new UriBuilder(ApplicationSettings.ApplicationUri);

            if (String.IsNullOrEmpty(builder.Host) || SecurityUtils.AreDomainsEqual("localhost", builder.Host))
            {
                if (builder.Scheme != "urn")
                {
                    builder.Host = hostName.ToLowerInvariant();
                }
                else
                {
                    if (builder.Path.StartsWith("localhost", StringComparison.OrdinalIgnoreCase))
                    {
                        string path = hostName.ToLowerInvariant();
                        path += builder.Path.Substring("localhost".Length);
                        builder.Path = path;
                    }
                }

                ApplicationSettings.ApplicationUri = builder.ToString();
            }

            this.ApplicationName = ApplicationSettings.ApplicationName;
            this.ApplicationType = (ApplicationType)ApplicationSettings.ApplicationType;
            this.ApplicationUri = this.ApplicationSettings.ApplicationUri;
            
            // set the product uri from the client or server settings.
            ClientSettings clientSettings = ApplicationSettings.ClientSettings;

            if (clientSettings != null && !String.IsNullOrEmpty(clientSettings.ProductUri))
            {
                if (!Uri.IsWellFormedUriString(clientSettings.ProductUri, UriKind.Absolute))
                {
                    TraceBase<TraceStackModuleInfo>.Warning("ClientSettings.ProductUri is not a valid URI: " + clientSettings.ProductUri);
                }

                ProductUri = clientSettings.ProductUri;
            }
            
            ServerSettings serverSettings = ApplicationSettings.ServerSettings;

            if (serverSettings != null && !String.IsNullOrEmpty(serverSettings.ProductUri))
            {
                if (!Uri.IsWellFormedUriString(serverSettings.ProductUri, UriKind.Absolute))
                {
                    TraceBase<TraceStackModuleInfo>.Warning("ServerSettings.ProductUri is not a valid URI: " + serverSettings.ProductUri);
                }

                if (clientSettings != null && !String.IsNullOrEmpty(clientSettings.ProductUri))
                {
                    TraceBase<TraceStackModuleInfo>.Warning("Using ServerSettings.ProductUri to override ClientSettings.ProductUri.");
                }

                ProductUri = serverSettings.ProductUri;
            }
                                
            // format the application description.
            ApplicationDescription application = null;
            
            if (ApplicationSettings.BaseAddresses != null && ApplicationSettings.BaseAddresses.Count > 0)
            {                
                // initialize security profiles.
                if (ApplicationSettings.SecurityProfiles == null || ApplicationSettings.SecurityProfiles.Count == 0)
                {
                    ApplicationSettings.SecurityProfiles = new ListOfSecurityProfiles();
                    ApplicationSettings.SecurityProfiles.Add(new NormeTra.UaSchema.SecurityProfile() { ProfileUri = "http://opcfoundation.org/UA/SecurityPolicy#Aes128_Sha256_RsaOaep", Enabled = true });
                    ApplicationSettings.SecurityProfiles.Add(new NormeTra.UaSchema.SecurityProfile() { ProfileUri = "http://opcfoundation.org/UA/SecurityPolicy#Basic256Sha256", Enabled = true });
                    ApplicationSettings.SecurityProfiles.Add(new NormeTra.UaSchema.SecurityProfile() { ProfileUri = "http://opcfoundation.org/UA/SecurityPolicy#None", Enabled = true });
                }

                // initialize discovery URLs.
                List<string> discoveryUrls = new List<string>();
                
                if (this.ApplicationType != ApplicationType.Client)
                {
                    foreach (string baseAddress in ApplicationSettings.BaseAddresses)
                    {
                        if (!Uri.IsWellFormedUriString(baseAddress, UriKind.Absolute)) 
                        {
                            throw new StatusException(StatusCodes.BadConfigurationError, "Invalid URL in server configuration. " + baseAddress);
                        }

                        UriBuilder discoveryUrl = new UriBuilder(baseAddress);

                        if (SecurityUtils.AreDomainsEqual(discoveryUrl.Host, "localhost"))
                        {
                            discoveryUrl.Host = hostName;
                        }
                                                
                        if (baseAddress.StartsWith("http://", StringComparison.OrdinalIgnoreCase))
                        {
                            if (!baseAddress.EndsWith("/"))
                            {
                                discoveryUrl.Path += "/";
                            }

                            discoveryUrl.Path += "discovery";
                        }

                        discoveryUrls.Add(discoveryUrl.ToString());                                 
                    }
                }
                                
                // save application description.                                   
                application = new ApplicationDescription();
                application.ApplicationName = new LocalizedText("en-US", this.ApplicationName);
                application.ApplicationType = this.ApplicationType;
                application.ApplicationUri = this.ApplicationUri;
                application.ProductUri = this.ProductUri;
                application.DiscoveryUrls = new StringCollection(discoveryUrls);
            }

            // format the trusted certificate store.
            if (TrustedStore != null)
            {
                TrustedStore.Dispose();
                TrustedStore = null;
            }

            if (ApplicationSettings.TrustedCertificateStore != null)
            {
                TrustedStore = SecurityProvider.CreateCertificateStore(
                    new CertificateStoreSettings() {
                        StorePath = ApplicationSettings.TrustedCertificateStore.StorePath,
                        NoPrivateKeys = true
                    });
            }
            
            // format the trusted issuer certificate store.
            if (IssuerStore != null)
            {
                IssuerStore.Dispose();
                IssuerStore = null;
            }

            if (ApplicationSettings.IssuerCertificateStore != null)
            {
                IssuerStore = SecurityProvider.CreateCertificateStore(
                    new CertificateStoreSettings()
                    {
                        StorePath = ApplicationSettings.IssuerCertificateStore.StorePath,
                        NoPrivateKeys = true
                    });
            }
            
            // format the untrusted certificate store.
            if (RejectedStore != null)
            {
                RejectedStore.Dispose();
                RejectedStore = null;
            }

            if (ApplicationSettings.RejectedCertificatesStore != null)
            {
                RejectedStore = SecurityProvider.CreateCertificateStore(
                    new CertificateStoreSettings()
                    {
                        StorePath = ApplicationSettings.RejectedCertificatesStore.StorePath,
                        NoPrivateKeys = true,
                        MaxCertificates = (uint)((ApplicationSettings.CertificateStoreSettings != null)?(int)ApplicationSettings.CertificateStoreSettings.MaxRejectedCertificatesCount:100)
                    });
            }
                       
            // load the application certificate.
            LoadApplicationCertificate(application, hostName, silent);
            
            // create the endpoint description factory.
            if (KnownTypeFactory == null)
            {   
                KnownTypeFactory = EncodeableFactory.GlobalFactory;
            }

            // load the default endpoint configuration.
            DefaultEndpointConfiguration = new EndpointConfiguration();
            DefaultEndpointConfiguration.SetDefaults();

            TransportSettings transportSettings = ApplicationSettings.TransportSettings;
            if (transportSettings != null)
            {
                DefaultEndpointConfiguration.Update(transportSettings);
            }
                        
            if (CertificateValidator == null)
            {
                // update the validator.
                InitializeCertificateValidator();
            }

            // format the endpoint descriptions.
            if (ApplicationSettings.BaseAddresses != null && ApplicationSettings.BaseAddresses.Count > 0)
            {   
                InitializeServerEndpoints(
                    application,
                    serverSettings,
                    silent);
            }

            // initialize certificate group cache.
            CreateCertificateGroups();

            return false;
        }

        /// <summary>
        /// Creates the certificate groups supported by the application settings.
        /// </summary>
        public virtual void CreateCertificateGroups()
        {
            List<CertificateGroup> groups = new List<CertificateGroup>();

            // create certificate group for default certificate.
            CertificateGroup defaultCertificateGroup = CreateDefaultGroup();
            groups.Add(defaultCertificateGroup);
                        
            EndpointSettings settings = ApplicationSettings.EndpointSettings;
            
            // create certificate groups for endpoint settings.
            if (settings != null)
            {
                foreach (NormeTra.UaSchema.EndpointConfiguration endpoint in settings.Endpoint)
                {
                    CertificateGroup endpointGroup = CreateGroupFromEndpointSettings(endpoint);

                    if (endpointGroup.TrustedStoreLocation == defaultCertificateGroup.TrustedStoreLocation &&
                        endpointGroup.CertificateTypes[0].StorePath == defaultCertificateGroup.CertificateTypes[0].StorePath &&
                        endpointGroup.CertificateTypes[0].SubjectName == defaultCertificateGroup.CertificateTypes[0].SubjectName)
                    {
                        defaultCertificateGroup.CertificateTypes[0].PublicKeyAlgorithm = endpointGroup.CertificateTypes[0].PublicKeyAlgorithm;
                        defaultCertificateGroup.CertificateTypes[0].HashAlgorithm = endpointGroup.CertificateTypes[0].HashAlgorithm;
                    }
                    else
                    {
                        groups.Add(endpointGroup);
                    }
                }
            }

            CertificateGroups = groups;
        }

        /// <summary>
        /// Creates the default certificate group.
        /// </summary>
        /// <returns>The default certificate group.</returns>
        private CertificateGroup CreateDefaultGroup()
        {
            CertificateGroup group = new CertificateGroup();
            group.Name = "DefaultApplicationGroup";

            if (ApplicationSettings.TrustedCertificateStore != null)
            {
                group.TrustedStoreLocation = ApplicationSettings.TrustedCertificateStore.StorePath;
            }

            if (ApplicationSettings.IssuerCertificateStore != null)
            {
                group.IssuersStoreLocation = ApplicationSettings.IssuerCertificateStore.StorePath;
            }

            CertificateGroup.CertificateType certificateType = new CertificateGroup.CertificateType() 
            {
                Id = ObjectTypeIds.RsaSha256ApplicationCertificateType,
                PublicKeyAlgorithm = PublicKeyAlgorithm.RSA2048,
                HashAlgorithm = HashAlgorithm.SHA256
            };
           
            if (ApplicationSettings.ApplicationCertificate != null)
            {
                certificateType.StorePath = ApplicationSettings.ApplicationCertificate.StorePath;
                certificateType.SubjectName = ApplicationSettings.ApplicationCertificate.SubjectName;

                if (this.ApplicationCertificate != null)
                {
                    certificateType.Thumbprint = this.ApplicationCertificate.Thumbprint;
                }
            }

            group.CertificateTypes = new CertificateGroup.CertificateType[] { certificateType };
            return group;
        }
       
        /// <summary>
        /// Creates a certificate group for a configured endpoint.
        /// </summary>
        /// <param name="endpoint">The endpoint.</param>
        /// <returns>The certificate group.</returns>
        private CertificateGroup CreateGroupFromEndpointSettings(NormeTra.UaSchema.EndpointConfiguration endpoint)
        {
            CertificateGroup group = new CertificateGroup();
            group.Name = endpoint.EndpointUrl;
            group.TrustedStoreLocation = endpoint.TrustedCertificateStore;
            group.IssuersStoreLocation = endpoint.IssuerCertificateStore;

            if (String.IsNullOrEmpty(endpoint.TrustedCertificateStore))
            {
                if (ApplicationSettings.TrustedCertificateStore != null)
                {
                    group.TrustedStoreLocation = ApplicationSettings.TrustedCertificateStore.StorePath;
                }

                if (ApplicationSettings.IssuerCertificateStore != null)
                {
                    group.IssuersStoreLocation = ApplicationSettings.IssuerCertificateStore.StorePath;
                }
            }

            CertificateGroup.CertificateType certificateType = new CertificateGroup.CertificateType()
            {
                StorePath = endpoint.ApplicationCertificateStore,
                SubjectName = endpoint.ApplicationCertificateSubjectName,
                PublicKeyAlgorithm = PublicKeyAlgorithm.RSA2048,
                HashAlgorithm = HashAlgorithm.SHA256
            };

            if (String.IsNullOrEmpty(certificateType.StorePath))
            {
                if (ApplicationSettings.ApplicationCertificate != null)
                {
                    certificateType.StorePath = ApplicationSettings.ApplicationCertificate.StorePath;
                    certificateType.SubjectName = ApplicationSettings.ApplicationCertificate.SubjectName;
                    certificateType.Thumbprint = ApplicationSettings.ApplicationCertificate.Thumbprint;

                    using (ICertificateStore store = SecurityProvider.CreateCertificateStore(new CertificateStoreSettings() {
                        StorePath = certificateType.StorePath}))
                    {
                        ICertificate certificate = LoadCertificateByThumbprint(endpoint, store);

                        if (certificate != null)
                        {
                            certificateType.Thumbprint = certificate.Thumbprint;
                        }
                    }
                }
            }

            if (endpoint.CertificateConfiguration != null)
            {
                switch (endpoint.CertificateConfiguration.HashSize) 
                {
                    case 160: { certificateType.HashAlgorithm = HashAlgorithm.SHA1; break; }
                    case 256: { certificateType.HashAlgorithm = HashAlgorithm.SHA256; break; }
                    case 384: { certificateType.HashAlgorithm = HashAlgorithm.SHA384; break; }
                    case 512: { certificateType.HashAlgorithm = HashAlgorithm.SHA512; break; }
                    default: { certificateType.HashAlgorithm = HashAlgorithm.SHA256; break; }
                }

                switch (endpoint.CertificateConfiguration.KeySize) 
                {
                    case 1024: { certificateType.PublicKeyAlgorithm = PublicKeyAlgorithm.RSA1024; break; }
                    case 2048: { certificateType.PublicKeyAlgorithm = PublicKeyAlgorithm.RSA2048; break; }
                    case 3072: { certificateType.PublicKeyAlgorithm = PublicKeyAlgorithm.RSA3072; break; }
                    case 4096: { certificateType.PublicKeyAlgorithm = PublicKeyAlgorithm.RSA4096; break; }
                    default: { certificateType.PublicKeyAlgorithm = PublicKeyAlgorithm.RSA2048; break; }
                }
            }
                
            if (certificateType.HashAlgorithm == HashAlgorithm.SHA1 || 
                certificateType.PublicKeyAlgorithm == PublicKeyAlgorithm.RSA1024)
            {
                certificateType.Id = ObjectTypeIds.RsaMinApplicationCertificateType;
            }
            else
            {
                certificateType.Id = ObjectTypeIds.RsaSha256ApplicationCertificateType;
            }

            group.CertificateTypes = new CertificateGroup.CertificateType[] { certificateType };
            return group;
        }

        /// <summary>
        /// Initializes the server endpoints from the configuration.
        /// </summary>
        /// <param name="application">The application.</param>
        /// <param name="settings">The server settings.</param>
        /// <param name="silent">if set to <c>true</c> [silent].</param>
        private void InitializeServerEndpoints(
            ApplicationDescription application, 
            NormeTra.UaSchema.ServerSettings settings,
            bool silent)
        {
            // load the supported user token policies.
            UserTokenPolicyCollection userTokenPolicies = new UserTokenPolicyCollection();

            if (settings != null && settings.UserIdentity != null)
            {
                if (settings.UserIdentity.EnableAnonymous)
                {
                    userTokenPolicies.Add(new UserTokenPolicy() { PolicyId = UserTokenType.Anonymous.ToString(), TokenType = UserTokenType.Anonymous });
                }

                if (settings.UserIdentity.EnableUserName)
                {
                    userTokenPolicies.Add(new UserTokenPolicy() { PolicyId = UserTokenType.UserName.ToString(), TokenType = UserTokenType.UserName });
                }

                if (settings.UserIdentity.EnableCertificate)
                {
                    userTokenPolicies.Add(new UserTokenPolicy() { PolicyId = UserTokenType.Certificate.ToString(), TokenType = UserTokenType.Certificate });
                }

                if (settings.UserIdentity.IssuedToken != null && settings.UserIdentity.IssuedToken.Length > 0)
                {
                    foreach (IssuedTokenSettings issuedToken in settings.UserIdentity.IssuedToken)
                    {
                        userTokenPolicies.Add(new UserTokenPolicy() { PolicyId = issuedToken.PolicyId, TokenType = UserTokenType.IssuedToken, IssuedTokenType = issuedToken.TokenType, IssuerEndpointUrl = issuedToken.EndpointUrl });
                    }
                }
            }

            // anonymous is always enabled.
            if (userTokenPolicies.Count == 0)
            {
                userTokenPolicies.Add(new UserTokenPolicy() { PolicyId = UserTokenType.Anonymous.ToString(), TokenType = UserTokenType.Anonymous });
            }
            
            // format the list of base addresses.
            Dictionary<string,NormeTra.UaSchema.EndpointConfiguration> endpointConfigurations = new Dictionary<string,NormeTra.UaSchema.EndpointConfiguration>();
            EndpointSettings endpointSettings = ApplicationSettings.EndpointSettings;
            
            if (endpointSettings != null && endpointSettings.Endpoint != null)
            {
                NormeTra.UaSchema.CertificateCheckSettings checkSettings = ApplicationSettings.CertificateCheckSettings;

                if (checkSettings != null)
                {
                    // pre-index checks for faster lookup.
                    checkSettings.BuildIndex();
                }

                foreach (NormeTra.UaSchema.EndpointConfiguration endpoint in endpointSettings.Endpoint)
                {
                    if (ApplicationSettings.BaseAddresses.Contains(endpoint.EndpointUrl))
                    {
                        // format the endpoint.
                        InitializeEndpointConfiguration(endpoint, checkSettings, silent);
                        endpointConfigurations[endpoint.EndpointUrl] = endpoint;
                    }
                }
            }
                        
            List<EndpointDescription> endpointDescriptions = new List<EndpointDescription>();

            foreach (string baseAddress in ApplicationSettings.BaseAddresses)
            {
                NormeTra.UaSchema.EndpointConfiguration config = null;
                
                if (!endpointConfigurations.TryGetValue(baseAddress, out config))
                {
                    config = null;
                }

                foreach (NormeTra.UaSchema.SecurityProfile securityProfile in ApplicationSettings.SecurityProfiles)
                {
                    if (this.ApplicationCertificate == null && securityProfile.ProfileUri != "http://opcfoundation.org/UA/SecurityPolicy#None")
                    {
                        TraceBase<TraceStackModuleInfo>.Error("Cannot open endpoint with SecurityProfile {0} because an ApplicationInstanceBase certificate is not available.", securityProfile.ProfileUri);
                        continue;
                    }

                    if (!securityProfile.Enabled)
                    {
                        continue;
                    }

                    if (settings == null || !settings.AllowDepreciatedPolicies)
                    {
                        string securitypolicyUri = securityProfile.ProfileUri;
                        
                        if (securitypolicyUri == "http://opcfoundation.org/UA/SecurityPolicy#Basic128Rsa15" ||
                            securitypolicyUri == "http://opcfoundation.org/UA/SecurityPolicy#Basic256")
                        {
                            TraceBase<TraceStackModuleInfo>.Info("AllowDepreciatedPolicies is FALSE and the Server is configured to use a depreciated SecurityPolicy: {0}.", securityProfile.ProfileUri);
                            throw new StatusException(StatusCodes.BadConfigurationError, "AllowDepreciatedPolicies is FALSE and the Server is configured to use a depreciated SecurityPolicy: {0}.", securityProfile.ProfileUri);
                        }
                    }

                    // check the profile is supported.
                    try
                    {
                        using (SecurityProvider.CreateCryptoProvider(new CryptoProviderSettings() { SecurityProfileUri = securityProfile.ProfileUri })) {  }
                    }
                    catch (Exception)
                    {
                        throw new StatusException(StatusCodes.BadConfigurationError, "SecurityProfile {0} not supported", securityProfile.ProfileUri);
                    }

                    // create the endpoint description.
                    EndpointDescription endpoint = null;
                    
                    // always add the link with security.
                    if (securityProfile.ProfileUri != "http://opcfoundation.org/UA/SecurityPolicy#None")
                    {
                        // the application certificate must support the security profile.
                        if (SecurityUtils.DoesCertificateSupportSecurityPolicy((config != null && config.Certificate != null) ? config.Certificate : this.ApplicationCertificate, securityProfile.ProfileUri))
                        {
                            // add the link with sign and encryption.
                            if (config == null || !config.DisableSignAndEncrypt)
                            {
                                // create the correct user token from security mode combination
                                UserTokenPolicyCollection userTokenPoliciesList = CreateUserTokensWithCorrectPolicyIds(userTokenPolicies, securityProfile, MessageSecurityMode.SignAndEncrypt);

                                endpoint = GetEndpointDescription(baseAddress, config, securityProfile.ProfileUri, MessageSecurityMode.SignAndEncrypt, application);
                                endpoint.UserIdentityTokens = userTokenPoliciesList;
                                endpointDescriptions.Add(endpoint);

                                TraceBase<TraceStackModuleInfo>.Info("Added Endpoint (SignAndEncrypt): {0}", endpoint);
                            }

                            // add the link with sign.
                            if (config != null && config.EnableSignOnly)
                            {
                                // create the correct user token from security mode combination
                                UserTokenPolicyCollection userTokenPoliciesList = CreateUserTokensWithCorrectPolicyIds(userTokenPolicies, securityProfile, MessageSecurityMode.Sign);

                                endpoint = GetEndpointDescription(baseAddress, config, securityProfile.ProfileUri, MessageSecurityMode.Sign, application);
                                endpoint.UserIdentityTokens = userTokenPoliciesList;
                                endpoint.UserData = config;
                                endpointDescriptions.Add(endpoint);

                                TraceBase<TraceStackModuleInfo>.Info("Added Endpoint (Sign): {0}", endpoint);
                            }
                        }
                        else
                        {
                            TraceBase<TraceStackModuleInfo>.Error("Cannot add SecurityProfile {0} to endpoint because the ApplicationInstanceBase certificate does not support this security profile", securityProfile.ProfileUri);
                        }
                    }

                    // always add the link with no security.
                    else
                    {
                        if (config == null || !config.DisableNoSecurity)
                        {
                            string noSecurityUserSecurityPolicy = "http://opcfoundation.org/UA/SecurityPolicy#Basic256Sha256";
                            
                            if (config != null && !String.IsNullOrEmpty(config.NoSecurityUserSecurityPolicy))
                            {
                                noSecurityUserSecurityPolicy = config.NoSecurityUserSecurityPolicy;
                            }
                            
                            endpoint = GetEndpointDescription(baseAddress, config, securityProfile.ProfileUri, MessageSecurityMode.None, application);

                            // format the user token policies with correct combined policy and security policy
                            endpoint.UserIdentityTokens = new UserTokenPolicyCollection();

                            for (int ii = 0; ii < userTokenPolicies.Count; ii++)
                            {
                                UserTokenPolicy policy = (UserTokenPolicy)userTokenPolicies[ii].Clone();
                                policy.PolicyId = policy.PolicyId + " - None - None";

                                // use the same policies as the user tokens with exception of anonymous.
                                if (userTokenPolicies[ii].TokenType != UserTokenType.Anonymous)
                                {
                                    policy.SecurityPolicyUri = noSecurityUserSecurityPolicy;
                                }

                                endpoint.UserIdentityTokens.Add(policy);
                            }

                            endpointDescriptions.Add(endpoint);

                            TraceBase<TraceStackModuleInfo>.Info("Added Endpoint (None): {0}", endpoint);
                        }
                    }    
                }
            }

            if (endpointDescriptions.Count == 0)
            {
                throw new StatusException(StatusCodes.BadConfigurationError, "Server has no endpoints available given the current configuration.");
            }

            this.Endpoints = endpointDescriptions;
        }

        /// <summary>
        /// Creates the user tokens with correct policy ids.
        /// Applications can then name the policy ids programmatically.
        /// </summary>
        /// <param name="userTokenPolicies">The user token policies.</param>
        /// <param name="securityProfile">The security profile.</param>
        /// <param name="mode">The mode.</param>
        /// <returns>The user token policy collection.</returns>
        private static UserTokenPolicyCollection CreateUserTokensWithCorrectPolicyIds(
            UserTokenPolicyCollection userTokenPolicies, 
            NormeTra.UaSchema.SecurityProfile securityProfile, 
            MessageSecurityMode mode)
        {
            UserTokenPolicyCollection userTokenPoliciesList = new UserTokenPolicyCollection();

            foreach (UserTokenPolicy policy in userTokenPolicies)
            { 
                UserTokenPolicy userTokenPolicy = policy.Clone() as UserTokenPolicy;
                    
                userTokenPolicy.PolicyId = policy.PolicyId + " - " + securityProfile.ProfileUri.Remove(0, "http://opcfoundation.org/UA/SecurityPolicy#".Length) + " - " + mode.ToString();
                userTokenPoliciesList.Add(userTokenPolicy);
            }

            return userTokenPoliciesList;
        }

        /// <summary>
        /// Creates the reverse connect module.
        /// </summary>
        protected virtual void CreateReverseConnect()
        {
            this.ReverseConnectManager = new ReverseConnectManager();
        }
        
        /// <summary>
        /// Loads the application certificate.
        /// </summary>
        /// <param name="application">The application.</param>
        /// <param name="hostName">Name of the host.</param>
        /// <param name="silent">if set to <c>true</c> [silent].</param>
        private void LoadApplicationCertificate(ApplicationDescription application, string hostName, bool silent)
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
            {
                TraceBase<TraceStackModuleInfo>.ProgramFlow("=> ApplicationInstanceBase.LoadApplicationCertificate");
            }
            
            try
            {
                if (ApplicationSettings.ApplicationCertificate != null)
                {
                    NormeTra.UaSchema.CertificateIdentifier certificateIdentifier = ApplicationSettings.ApplicationCertificate;

                    // format the application instance certificate.
                    string subjectName = null;
                    string storePath = certificateIdentifier.StorePath;

                    try
                    {
                        subjectName = certificateIdentifier.SubjectName;

                        if (subjectName != null)
                        {
                            if (subjectName.Contains("DC=localhost"))
                            {
                                certificateIdentifier.SubjectName = subjectName.Replace("DC=localhost", "DC=" + hostName);
                            }

                            // check for localhost in DC field (unallowed since 1.05.00.184)
                            if (subjectName.Contains("@localhost"))
                            {
                                certificateIdentifier.SubjectName = certificateIdentifier.SubjectName.Replace("@localhost", "@" + hostName);
                            }
                        }

                        using (ICertificateStore store = SecurityProvider.CreateCertificateStore(new CertificateStoreSettings() { StorePath = certificateIdentifier.StorePath, NoPrivateKeys = false }))
                        {
                            if (!String.IsNullOrEmpty(certificateIdentifier.Thumbprint))
                            {
                                ApplicationCertificate = store.Find(certificateIdentifier.SubjectName, certificateIdentifier.Thumbprint, true);
                            }
                            else
                            {
                                ICertificate bestCertificate = null;
                                
                                foreach (ICertificate certificate in store)
                                {
                                    if (SecurityUtils.CompareDistinguishedName(certificate.SubjectName, certificateIdentifier.SubjectName))
                                    {
                                        if (!certificate.HasPrivateKey)
                                        {
                                            TraceBase<TraceStackModuleInfo>.Warning("Certificate with SubjectName {0} does not have a private key.", certificate.SubjectName);
                                            continue;
                                        }
                                        if (bestCertificate == null)
                                        {
                                            bestCertificate = certificate;
                                            continue;
                                        }
                                        if (bestCertificate.ValidTo < DateTime.UtcNow && certificate.ValidTo > DateTime.UtcNow)
                                        {
                                            bestCertificate = certificate;
                                            continue;
                                        }
                                        if (SecurityUtils.GetHashSize(bestCertificate) < SecurityUtils.GetHashSize(certificate))
                                        {
                                            bestCertificate = certificate;
                                            continue;
                                        }
                                        if (SecurityUtils.GetPublicKeySize(bestCertificate) < SecurityUtils.GetPublicKeySize(certificate))
                                        {
                                            bestCertificate = certificate;
                                            continue;
                                        }
                                    }
                                }

                                ApplicationCertificate = bestCertificate;
                            }
                        }

                        if (ApplicationCertificate != null && TraceBase<TraceStackModuleInfo>.IncludeInfo)
                        {
                            TraceBase<TraceStackModuleInfo>.Info("ApplicationCertificate loaded. SubjectName={0}, StorePath={1}, ThumbPrint={2}", ApplicationCertificate.SubjectName, ApplicationCertificate.StorePath, ApplicationCertificate.Thumbprint);
                        }
                    }
                    catch (Exception e)
                    {
                        StatusCode error = new StatusCode(e, StatusCodes.BadConfigurationError, "Could not load the application certificate.");
                        TraceBase<TraceStackModuleInfo>.Error(error);

                        // throw if not silent?
                        if (!silent)
                        {
                            throw new StatusException(error);
                        }
                    }

                    // check if required to create certificate.
                    if (ApplicationCertificate == null)
                    {
                        // check if automatic certificate creation is enabled.
                        if (AutoCreateCertificate)
                        {
                            ApplicationCertificate = CreateCertificate(null, silent);

                            if (ApplicationCertificate != null)
                            {
                                if (certificateIdentifier.Thumbprint != null)
                                {
                                    if (this.ApplicationSettings.BaseAddresses != null && this.ApplicationSettings.BaseAddresses.Count > 0)
                                    {
                                        if (this.ApplicationSettings.EndpointSettings != null)
                                        {
                                            foreach (NormeTra.UaSchema.EndpointConfiguration endpoint in this.ApplicationSettings.EndpointSettings.Endpoint)
                                            {
                                                if (endpoint.ApplicationCertificateThumbprint == certificateIdentifier.Thumbprint)
                                                {
                                                    endpoint.ApplicationCertificateThumbprint = ApplicationCertificate.Thumbprint;

                                                    if (TraceBase<TraceStackModuleInfo>.IncludeInfo)
                                                    {
                                                        TraceBase<TraceStackModuleInfo>.Info("Updated Thumbprint for Endpoint " + endpoint.EndpointUrl);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                certificateIdentifier.Thumbprint = ApplicationCertificate.Thumbprint;
                            }
                            else
                            {
                                if (TraceBase<TraceStackModuleInfo>.IncludeError)
                                {
                                    TraceBase<TraceStackModuleInfo>.Error("No applcation certificate created. SubjectName=" + subjectName + ", StorePath=" + storePath);
                                }
                            }
                        }

                        // warn user.
                        else
                        {
                            TraceBase<TraceStackModuleInfo>.Warning("No application certificate available. SubjectName={0}, StorePath={1}", subjectName, storePath);
                        }
                    }

                    if (ApplicationCertificate != null)
                    {
                        // check application instance uri.
                        if (String.IsNullOrEmpty(ApplicationCertificate.ApplicationUri))
                        {
                            StatusCode error = new StatusCode(
                                StatusCodes.BadConfigurationError,
                                "Application certificate does not have an application URI. SubjectName of used certificate is '{0}'",
                                ApplicationCertificate.SubjectName);

                            TraceBase<TraceStackModuleInfo>.Error(error);

                            // throw if not silent?
                            if (!silent)
                            {
                                throw new StatusException(error);
                            }
                        }

                        if (ApplicationCertificate.ApplicationUri != ApplicationUri)
                        {
                            TraceBase<TraceStackModuleInfo>.Error("ERROR: Overriding ApplicationUri ({0}) with URI from ApplicationCertificate ({1}).", ApplicationUri, ApplicationCertificate.ApplicationUri);

                            ApplicationSettings.ApplicationUri = ApplicationUri = ApplicationCertificate.ApplicationUri;

                            if (application != null)
                            {
                                application.ApplicationUri = ApplicationUri;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow)
                {
                    TraceBase<TraceStackModuleInfo>.ProgramFlow("<= ApplicationInstanceBase.LoadApplicationCertificate");
                }
            }
        }

        /// <summary>
        /// Loads a certificate from a store using the thumbprint specified in the configuration.
        /// </summary>
        /// <param name="endpoint">The endpoint.</param>
        /// <param name="store">The store.</param>
        /// <returns>The certificate.</returns>
        /// <exception cref="NormeTra.UaBase.StatusException">No private key available for certificate override for endpoint. Endpoint={0}, Store={1}, Subject={2}, Thumbprint={3}.</exception>
        private ICertificate LoadCertificateByThumbprint(NormeTra.UaSchema.EndpointConfiguration endpoint, ICertificateStore store)
        {
            // find the certificate by thumbprint.
            ICertificate certificate = store.Find(endpoint.ApplicationCertificateSubjectName, endpoint.ApplicationCertificateThumbprint, true);

            if (certificate == null)
            {
                // check if certificate without private key available.
                certificate = store.Find(endpoint.ApplicationCertificateSubjectName, endpoint.ApplicationCertificateThumbprint, false);

                if (certificate != null)
                {
                    throw new StatusException(
                        StatusCodes.BadCertificateInvalid,
                        "No private key available for certificate override for endpoint. Endpoint={0}, Store={1}, Subject={2}, Thumbprint={3}.",
                        endpoint.EndpointUrl,
                        endpoint.ApplicationCertificateStore,
                        endpoint.ApplicationCertificateSubjectName,
                        endpoint.ApplicationCertificateThumbprint);
                }

                return null;
            }

            if (certificate.ValidTo < DateTime.UtcNow)
            {
                TraceBase<TraceStackModuleInfo>.Warning("Application Certificate for {1} expired on {0:yyyy-MM-dd}", certificate.ValidTo, endpoint.EndpointUrl);
            }

            if (certificate.ValidFrom > DateTime.UtcNow)
            {
                TraceBase<TraceStackModuleInfo>.Warning("Application Certificate for {1} is not yet valid on {0:yyyy-MM-dd}", certificate.ValidFrom, endpoint.EndpointUrl);
            }

            if (endpoint.CertificateConfiguration != null)
            {
                if (endpoint.CertificateConfiguration.HashSize > 0 && SecurityUtils.GetHashSize(certificate) != endpoint.CertificateConfiguration.HashSize)
                {
                    TraceBase<TraceStackModuleInfo>.Warning("Application Certificate for {2} has the wrong hash size. Expected:{1} Actual:{0}", SecurityUtils.GetHashSize(certificate), endpoint.CertificateConfiguration.HashSize, endpoint.EndpointUrl);
                }

                if (endpoint.CertificateConfiguration.KeySize > 0 && SecurityUtils.GetPublicKeySize(certificate) != endpoint.CertificateConfiguration.KeySize)
                {
                    TraceBase<TraceStackModuleInfo>.Warning("Application Certificate for {2} has the wrong public key size. Expected:{1} Actual:{0}", SecurityUtils.GetPublicKeySize(certificate), endpoint.CertificateConfiguration.KeySize, endpoint.EndpointUrl);
                }
            }

            return certificate;
        }
        
        /// <summary>
        /// Loads a certificate from a store using the subjectname specified in the configuration.
        /// </summary>
        private ICertificate LoadCertificateBySubjectName(NormeTra.UaSchema.EndpointConfiguration endpoint, IEnumerable<ICertificate> store)
        { 
            // iterate through the store to match the subjectname.
            foreach (ICertificate certificate in store)
            {
                // check the subject name.
                if (SecurityUtils.CompareDistinguishedName(certificate.SubjectName, endpoint.ApplicationCertificateSubjectName))
                {
                    // check hash size.
                    if (endpoint.CertificateConfiguration == null || ((endpoint.CertificateConfiguration.HashSize <= 0 || SecurityUtils.GetHashSize(certificate) == endpoint.CertificateConfiguration.HashSize) && 
                                (endpoint.CertificateConfiguration.KeySize <= 0 || SecurityUtils.GetPublicKeySize(certificate) == endpoint.CertificateConfiguration.KeySize)))
                    {
                        if (certificate.ValidTo < DateTime.UtcNow)
                        {
                            TraceBase<TraceStackModuleInfo>.Warning("Application Certificate for {1} expired on {0:yyyy-MM-dd}", certificate.ValidTo, endpoint.EndpointUrl);
                        }

                        if (certificate.ValidFrom > DateTime.UtcNow)
                        {
                            TraceBase<TraceStackModuleInfo>.Warning("Application Certificate for {1} is not yet valid on {0:yyyy-MM-dd}", certificate.ValidFrom, endpoint.EndpointUrl);
                        }

                        return certificate;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Initializes an endpoint configuration.
        /// </summary>
        /// <param name="endpoint">The endpoint.</param>
        /// <param name="settings">The certificate check settings configuration.</param>
        /// <param name="silent">if set to <c>true</c> [silent].</param>
        private void InitializeEndpointConfiguration(NormeTra.UaSchema.EndpointConfiguration endpoint, NormeTra.UaSchema.CertificateCheckSettings settings, bool silent)
        {
            if (endpoint == null)
            {
                return;
            }

            // load the application certificate (either the one explicitly specified for the endpoint or from the main settings).
            bool hasCertificateOverride = ((!String.IsNullOrEmpty(endpoint.ApplicationCertificateStore)) && (endpoint.ApplicationCertificateStore != this.ApplicationSettings.ApplicationCertificate.StorePath));

           // load trusted certificate stores. (Endpoints without override store entry will use the global stores initailized at server start)
            if (!String.IsNullOrEmpty(endpoint.TrustedCertificateStore))
            {
                endpoint.TrustedStore = SecurityProvider.CreateCertificateStore(
                    new CertificateStoreSettings()
                    {
                        StorePath = endpoint.TrustedCertificateStore,
                        NoPrivateKeys = true
                    });
            }

            if (!String.IsNullOrEmpty(endpoint.IssuerCertificateStore))
            {
                endpoint.IssuerStore = SecurityProvider.CreateCertificateStore(
                    new CertificateStoreSettings()
                    {
                        StorePath = endpoint.IssuerCertificateStore,
                        NoPrivateKeys = true
                    });
            }

           // check if trust and issuer lists are not set, use the default ones
            if (endpoint.TrustedStore == null)
            {
                endpoint.TrustedStore = this.TrustedStore;
            }
            if (endpoint.IssuerStore == null)
            {
                endpoint.IssuerStore = this.IssuerStore;
            }
           
            // load the application certificate
            NormeTra.UaSchema.CertificateIdentifier applicationCertificateId = ApplicationSettings.ApplicationCertificate;

            if (!hasCertificateOverride)
            {
               // use the default store (possibly overriden from OpcServerConfiguration)
                endpoint.ApplicationCertificateStore = applicationCertificateId.StorePath;
            }

            if (String.IsNullOrEmpty(endpoint.ApplicationCertificateThumbprint) && String.IsNullOrEmpty(endpoint.ApplicationCertificateSubjectName))
            {
                // use the single Certificate element as default
                endpoint.ApplicationCertificateSubjectName = applicationCertificateId.SubjectName;
                endpoint.ApplicationCertificateThumbprint = ApplicationCertificate?.Thumbprint;
            }

            // find the certificate in the store.
            ICertificate serverCertificate = null;

            try
            {
                using (ICertificateStore store = SecurityProvider.CreateCertificateStore(new CertificateStoreSettings() { StorePath = endpoint.ApplicationCertificateStore }))
                {
                    if (!String.IsNullOrEmpty(endpoint.ApplicationCertificateThumbprint))
                    {
                        serverCertificate = LoadCertificateByThumbprint(endpoint, store);
                    }
                    else
                    {
                        serverCertificate = LoadCertificateBySubjectName(endpoint, store);
                    }
                }
            }
            catch (Exception e)
            {
                TraceBase<TraceStackModuleInfo>.Warning(
                    e,
                    "Could not location certificate override for endpoint. Endpoint={0}, Store={1}, Subject={2}, Thumbprint={3}.",
                    endpoint.EndpointUrl,
                    endpoint.ApplicationCertificateStore,
                    endpoint.ApplicationCertificateSubjectName,
                    endpoint.ApplicationCertificateThumbprint);
                
                // this is not cause for error, just means the endpoint can't be used.
                serverCertificate = null;
            }

            if (serverCertificate == null)
            {
                if (AutoCreateCertificate)
                {
                    serverCertificate = CreateCertificate(endpoint, silent);                        
                }
            }
            
            if (serverCertificate != null)
            {
                endpoint.Certificate = serverCertificate;
                endpoint.ApplicationCertificateThumbprint = serverCertificate.Thumbprint;
            }    

            // check if the validation stores or certificate override require a new certificate validator.
            if (!String.IsNullOrEmpty(endpoint.TrustedCertificateStore) || !String.IsNullOrEmpty(endpoint.IssuerCertificateStore) || hasCertificateOverride)
            {            
                NormeTra.UaSchema.CertificateCheckSettings checkSettings = this.ApplicationSettings.CertificateCheckSettings;
                if (checkSettings != null)
                {
                    checkSettings.BuildIndex();
                }

                endpoint.CertificateValidator = this.SecurityProvider.CreateCertificateValidator(
                    new CertificateValidatorSettings()
                    {
                        ApplicationCertificate = endpoint.Certificate,
                        TrustedStore = endpoint.TrustedStore,
                        IssuersStore = endpoint.IssuerStore,
                        RejectedStore = this.RejectedStore,
                        DefaultCheckSettings = (checkSettings != null) ? checkSettings.Default : null,
                        PerCertificateCheckSettings = (checkSettings != null) ? checkSettings.PerCertificateSettings : null,
                        CacheAfterValidation = true
                    });

                endpoint.CertificateValidator.ValidationError += this.CertificateValidator_ValidationError;
            }

            // set the default certificate validator (used for general access).
            else
            {
                endpoint.CertificateValidator = CertificateValidator;
            }

            if (endpoint.Certificate == null)
            {
                endpoint.Certificate = ApplicationCertificate;
            }
        }

        /// <summary>
        /// Creates a new certificate.
        /// </summary>
        private ICertificate CreateCertificate(NormeTra.UaSchema.EndpointConfiguration endpoint, bool silent)
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall)
            {
                TraceBase<TraceStackModuleInfo>.InterfaceCall("=> Application.CreateCertificate");
            }
            
            ICertificate certificate = null;

            NormeTra.UaSchema.CertificateIdentifier identifier = ApplicationSettings.ApplicationCertificate;

            // format the application instance certificate.
            if (endpoint != null)
            {
                identifier = new NormeTra.UaSchema.CertificateIdentifier()
                {
                    StorePath = endpoint.ApplicationCertificateStore,
                    SubjectName = endpoint.ApplicationCertificateSubjectName,
                    Thumbprint = endpoint.ApplicationCertificateThumbprint
                };
            }
            
            List<string> baseAddresses = new List<string>();

            string hostName = Dns.GetHostName();
            
            List<string> domainNames = new List<string>();

            if (endpoint == null)
            {
                if (this.ApplicationSettings.BaseAddresses != null)
                {
                    baseAddresses.AddRange(this.ApplicationSettings.BaseAddresses);
                }
                else
                {
                    domainNames.Add(hostName);
                }
            }
            else
            {
                baseAddresses.Add(endpoint.EndpointUrl);
            }

            foreach (string baseAddress in baseAddresses)
            {
                if (Uri.IsWellFormedUriString(baseAddress, UriKind.Absolute))
                {
                    UriBuilder domainUrl = new UriBuilder(baseAddress);

                    if (SecurityUtils.AreDomainsEqual(domainUrl.Host, "localhost"))
                    {
                        domainUrl.Host = hostName;
                    }

                    if (!domainNames.Contains(domainUrl.Host))
                    {
                        domainNames.Add(domainUrl.Host);
                    }
                }
            }

            CreateCertificateEventHandler handler = this.MissingApplicationCertificate;

            if (handler != null)
            {
                CreateCertificateEventArgs args = new CreateCertificateEventArgs(this, identifier, domainNames, silent);

                string subjectName = "";

                try
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall)
                    {
                        TraceBase<TraceStackModuleInfo>.InterfaceCall("CALL MissingApplicationCertificate {0}", subjectName);
                    }
                    
                    handler(this, args);
                }
                catch (Exception e)
                {
                    TraceBase<TraceStackModuleInfo>.Error(e, "Unexpected error raising MissingApplicationCertificate event.");                    
                }
                finally
                {
                    if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall)
                    {
                        TraceBase<TraceStackModuleInfo>.InterfaceCall("DONE MissingApplicationCertificate {0}", subjectName);
                    }
                }

                if (args.NewCertificate != null)
                {
                    certificate = args.NewCertificate;
                    TraceBase<TraceStackModuleInfo>.Info("Certificate Assigned: {0}", certificate.SubjectName);

                    if (args.UpdateConfiguration)
                    {
                        if (endpoint != null)
                        {
                            endpoint.ApplicationCertificateStore = certificate.StorePath;
                            endpoint.ApplicationCertificateSubjectName = certificate.SubjectName;
                            endpoint.ApplicationCertificateThumbprint = certificate.Thumbprint;
                        }
                        else
                        {
                            identifier.StorePath = certificate.StorePath;
                            identifier.SubjectName = certificate.SubjectName;
                            identifier.Thumbprint = certificate.Thumbprint;
                            this.ApplicationSettings.ApplicationUri = certificate.ApplicationUri;
                        }

                        ConfigurationDirty = true;
                    }
                }
                else
                {
                    TraceBase<TraceStackModuleInfo>.Info("Certificate NOT created by MissingApplicationCertificate EventHandler");
                }
            }

            if (certificate == null)
            { 
                // get the installation settings.
                ushort keySize = 2048;
                ushort hashSize = 256;

                InstallationSettings settings = this.ApplicationSettings.InstallationSettings;

                if (settings != null)
                {
                    if (settings.CertificateKeyLength != 0)
                    {
                        if ((settings.CertificateKeyLength % 1024 == 0) && settings.CertificateKeyLength <= 4096)
                        {
                            keySize = settings.CertificateKeyLength;
                        }
                    }

                    if (!String.IsNullOrEmpty(settings.CertificateHashAlgorithm))
                    {
                        switch (settings.CertificateHashAlgorithm)
                        {
                            case "sha1": { hashSize = 160; break; }
                            case "sha256": { hashSize = 256; break; }
                            default: { break; }
                        }
                    }
                }
                
                CreateCertificateSettings createCertificateSettings = new CreateCertificateSettings()
                {
                    CommonName = this.ApplicationSettings.ApplicationName,
                    ApplicationUri = this.ApplicationSettings.ApplicationUri,
                    SubjectName = identifier.SubjectName,
                    DomainNames = domainNames,
                    LifetimeInMonths = 120,
                    HashSizeInBits = hashSize,
                    KeySize = keySize
                };

                if (endpoint != null && endpoint.CertificateConfiguration != null)
                {
                    switch (endpoint.CertificateConfiguration.HashSize)
                    {
                        case 160: { createCertificateSettings.HashSizeInBits = 160; break; }
                        case 256: { createCertificateSettings.HashSizeInBits = 256; break; }
                        case 384: { createCertificateSettings.HashSizeInBits = 384; break; }
                        case 512: { createCertificateSettings.HashSizeInBits = 512; break; }
                        default: { createCertificateSettings.HashSizeInBits = 256; break; }
                    }

                    switch (endpoint.CertificateConfiguration.KeySize)
                    {
                        case 1024: { createCertificateSettings.KeySize = 1024; break; }
                        case 2048: { createCertificateSettings.KeySize = 2048; break; }
                        case 3072: { createCertificateSettings.KeySize = 3072; break; }
                        case 4096: { createCertificateSettings.KeySize = 4096; break; }
                        default: { createCertificateSettings.KeySize = 2048; break; }
                    }
                }
                    
                // create the certificate.
                TraceBase<TraceStackModuleInfo>.Info("Creating Certificate in Store: {0}", identifier.StorePath);

                try
                {
                    certificate = this.SecurityProvider.CreateCertificateFactory().CreateCertificate(identifier.StorePath, createCertificateSettings);

                    TraceBase<TraceStackModuleInfo>.Info("Created Certificate: SubjectName='{0}', Thumbprint='{1}'", certificate.SubjectName, certificate.Thumbprint);

                    // update the application settings with the new certificate.
                    if (endpoint == null)
                    {
                        this.ApplicationCertificate = certificate;
                        this.ApplicationSettings.ApplicationCertificate = new NormeTra.UaSchema.CertificateIdentifier()
                        {
                            StorePath = this.ApplicationCertificate.StorePath,
                            SubjectName = this.ApplicationCertificate.SubjectName
                        };
                    }
                    else
                    {
                        endpoint.Certificate = certificate;
                        endpoint.ApplicationCertificateStore = certificate.StorePath;
                        endpoint.ApplicationCertificateSubjectName = certificate.SubjectName;
                        endpoint.ApplicationCertificateThumbprint = certificate.Thumbprint;
                    }

                    ConfigurationDirty = true;
                }
                catch (Exception e)
                {
                    TraceBase<TraceStackModuleInfo>.Error(e, "Could not create a new certificate.");
                }
            }

            if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall)
            {
                TraceBase<TraceStackModuleInfo>.InterfaceCall("<= Application.CreateCertificate");
            }

            return certificate; 
        }

        /// <summary>
        /// Creates an endpoint description as a specific combination of security mode and policy.
        /// </summary>
        protected EndpointDescription GetEndpointDescription(
            string endpointUrl, 
            NormeTra.UaSchema.EndpointConfiguration configuration,
            string securityProfileUri, 
            MessageSecurityMode securityMode, 
            ApplicationDescription application)
        {
            // create the endpoint.
            EndpointDescription endpoint = new EndpointDescription();
            endpoint.SecurityPolicyUri = securityProfileUri;
            endpoint.Server = application;
            endpoint.SecurityMode = securityMode;
            endpoint.SecurityLevel = 0;

            // update the security level for the endpoint.
            SecurityProvider.SetSecurityLevel(this, endpoint);

            // remove any domain name from the endpoint.
            UriBuilder url = new UriBuilder(endpointUrl);

            if (SecurityUtils.AreDomainsEqual(url.Host, "localhost"))
            {
                url.Host = System.Net.Dns.GetHostName();
            }

            url.Query = null;
            endpoint.EndpointUrl = url.ToString();

            // set the transport profile.
            ProtocolFactory.SetTransportProfile(this, endpoint);

            // set the certificate.
            ICertificate certificate = ApplicationCertificate;

            if (configuration != null)
            {
                certificate = configuration.Certificate;
            }
            
            if (certificate != null)
            {
                if (!SecurityUtils.DoesUrlMatchCertificate(certificate.InternalCertificate, url.Uri))
                {
                    // this is no longer considered a fatal error because GDS
                    // can return a fake URLs to redirect a client and can provide
                    // reverse connections that can connect to URLs in a certifiate.
                    TraceBase<TraceStackModuleInfo>.Warning("Domain ({0}) used in URL does not match certificate ({1}).", url.Host, new Variant(certificate.DomainNames));
                }
            }

            endpoint.UserData = configuration;

            if (certificate != null)
            {
                // add the certificate data
                List<byte[]> certificateData = new List<byte[]>();
                certificateData.Add(certificate.GetRawData(false));

                if (configuration == null || !configuration.DisableIncludeChains)
                {
                    ICertificateValidator certificateValidator = CertificateValidator;

                    if (configuration != null && configuration.CertificateValidator != null)
                    {
                        certificateValidator = configuration.CertificateValidator;
                    }

                    foreach (ICertificate issuer in certificateValidator.GetIssuers(certificate))
                    {
                        certificateData.Add(issuer.GetRawData(false));
                    }
                }

                endpoint.ServerCertificate = SecurityUtils.Concat(certificateData.ToArray());
            }

            return endpoint;
        }

        /// <summary>
        /// Loads trace settings specified in application configuration.
        /// </summary>
        protected void ApplyTraceSettings()
        {
            TraceSettings traceSettings = this.ApplicationSettings.TraceSettings;

            if (traceSettings != null)
            {
                if (traceSettings.OnlineConfiguration == null)
                {
                    traceSettings.OnlineConfiguration = new OnlineTraceConfiguration();
                }

                TraceBase.ApplyGlobalSettings(traceSettings, false);
            }
        }

        /// <summary>
        /// Loads the configuration. 
        /// </summary>
        public virtual void LoadConfiguration(bool silent, bool isServer)
        {
            this.ApplicationSettings = null;

            // check if a configuration file path has been set.
            string configurationFilePath = this.ConfigurationFilePath;

            if (!String.IsNullOrEmpty(configurationFilePath))
            {
                if (LoadConfigurationFromFile(configurationFilePath, silent))
                {
                    return;
                }
            }

#if !NETFX_CORE
            if (String.IsNullOrEmpty(configurationFilePath))
            {
                // use the configuration settings in the app.config for WCF applications.
                this.ApplicationSettings = SecuredApplicationAppConfig.Load(silent);

                if (ApplicationSettings != null)
                {   
                    // load any tracing settings.
                    ApplyTraceSettings();
                    TraceBase<TraceStackModuleInfo>.Warning("Loaded application settings from app.config.");
                    return;
                }
            }
#endif

            // check for embedded configuration resource.
            if (String.IsNullOrEmpty(configurationFilePath))
            {
                if (LoadConfigurationFromResource(silent))
                {
                    return;
                }
            }

            // load hard coded default configuration.
            LoadDefaultConfiguration(isServer);
        }

        /// <summary>
        /// Loads the configuration from a file.
        /// </summary>
        /// <exception cref="NormeTra.UaBase.StatusException">Configured path for configuration file {0} does not exists;</exception>
        protected bool LoadConfigurationFromFile(string filePath, bool silent)
        {            // resolve the path.
            filePath = FilePathUtils.GetAbsoluteFilePath(
                filePath,
                new FilePathSettings() { SuppressExceptions = silent });

            // load the configuration.
            if (filePath != null)
            {
                // check if the configuration file exists.
                if (File.Exists(filePath))
                {
                    try
                    {
                        if (TraceBase<TraceStackModuleInfo>.IncludeInfo)
                        { 
                            TraceBase<TraceStackModuleInfo>.Info("Loading configuration from file {0}", filePath);
                        }

                        this.ApplicationSettings = SecuredApplicationFile.Load(filePath);
                        this.ConfigurationFilePath = filePath;

                        // load any tracing settings.
                        ApplyTraceSettings();

                        if (TraceBase<TraceStackModuleInfo>.IncludeInfo)
                        { 
                            TraceBase<TraceStackModuleInfo>.Info("Loaded configuration from file {0}", filePath);
                        }

                        return true;
                    }
                    catch (Exception e)
                    {
                        if (TraceBase<TraceStackModuleInfo>.IncludeError)
                        {
                            TraceBase<TraceStackModuleInfo>.Error(e, "Unexpected error when loading configuration from file.");
                        }

                        if (!silent)
                        {
                            throw;
                        }
                    }
                }
                else
                {
                    // raise exception if the file path was explciitly specified.
                    StatusCode error = new StatusCode(StatusCodes.BadConfigurationError, "Configured path for configuration file {0} does not exist", filePath);

                    if (TraceBase<TraceStackModuleInfo>.IncludeError)
                    { 
                        TraceBase<TraceStackModuleInfo>.Error(error);
                    }

                    if (!silent)
                    {
                        throw new StatusException(error);
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Loads the configuration from an embedded resource.
        /// </summary>
        protected bool LoadConfigurationFromResource(bool silent)
        {
            Assembly assembly = PlatformUtils.GetEntryAssembly();

            if (!String.IsNullOrEmpty(EmbeddedConfigurationAssemblyName))
            {
                assembly = System.Reflection.Assembly.Load(EmbeddedConfigurationAssemblyName);
            }

            if (assembly != null)
            {
                foreach (string resourceName in assembly.GetManifestResourceNames())
                {
                    if (resourceName.EndsWith(".ApplicationSettings.xml", StringComparison.InvariantCultureIgnoreCase))
                    {
                        Stream stream = assembly.GetManifestResourceStream(resourceName);

                        if (stream == null)
                        {
                            break;
                        }

                        try
                        {
                            if (TraceBase<TraceStackModuleInfo>.IncludeInfo)
                            {
                                TraceBase<TraceStackModuleInfo>.Info("Loading configuration from embedded resource");
                            }
                                        
                            this.ApplicationSettings = SecuredApplicationStream.Load(stream);

                            // load any tracing settings.
                            ApplyTraceSettings();

                            if (TraceBase<TraceStackModuleInfo>.IncludeInfo)
                            {
                                TraceBase<TraceStackModuleInfo>.Info("Loaded configuration from embedded resource");
                            }

                            return true;
                        }
                        catch (Exception e)
                        {
                            if (TraceBase<TraceStackModuleInfo>.IncludeError)
                            {
                                TraceBase<TraceStackModuleInfo>.Error(e, "Unexpected error while loading configuration from embedded resource");
                            }

                            if (!silent)
                            {
                                throw;
                            }

                            break;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Loads the default configuration (should only be called if no configuration from any source was found). 
        /// </summary>
        protected virtual void LoadDefaultConfiguration(bool isServer)
        {
            var configurationInMemory = new ConfigurationInMemory();
            configurationInMemory.ApplicationName = GetDefaultApplicationName();
            string organizationName = GetDefaultOrganisationName();
            configurationInMemory.ProductName = GetDefaultProductName();

            configurationInMemory.ApplicationUri = string.Format("urn:{0}:{1}:{2}", "localhost", organizationName,
                configurationInMemory.ApplicationName);

            if (!Uri.IsWellFormedUriString(configurationInMemory.ApplicationUri, UriKind.Absolute))
            {
                //Setting defaults one by one didn't work. 
                configurationInMemory.ApplicationName = "YourApplicationName";
                organizationName = "YourCompanyName";
                configurationInMemory.ProductName = "YourProductName";

                configurationInMemory.ApplicationUri = string.Format("urn:{0}:{1}:{2}", "localhost", organizationName,
                    configurationInMemory.ApplicationName);
            }

            configurationInMemory.ApplicationType = (NormeTra.UaSchema.ApplicationType)(isServer ? ApplicationType.Server : ApplicationType.Client);

            configurationInMemory.SetSecurity(PlatformUtils.CombinePath(new[]
                {
                    PlatformUtils.IsWindows() ? "%CommonApplicationData%" : "%LocalApplicationData%",
                    organizationName,
                    isServer ? "pkiserver" : "pkiclient"
                }),
                "CN=" + configurationInMemory.ApplicationName +
                "/O=" + organizationName +
                "/DC=" + Dns.GetHostName());

            if (isServer)
            {
                configurationInMemory.BaseAddresses = new ListOfBaseAddresses();
                configurationInMemory.BaseAddresses.Add("opc.tcp://localhost:4840");
            }

            var traceSettings = new TraceSettings()
            {
                MasterTraceEnabled = true,
                DefaultTraceLevel = NormeTra.UaSchema.TraceLevel.Info,
                MaxLogFileBackups = 5,
                TraceFile = PlatformUtils.CombinePath(new[]
                {
                    PlatformUtils.IsWindows() ? "%CommonApplicationData%" : "%LocalApplicationData%",
                    "normetra",
                    "logs",
                    FilePathUtils.MakeValidFileName(configurationInMemory.ApplicationName) + ".log.txt"
                }),
                ModuleSettings = new[]
                {
                    new ModuleTraceSettings()
                    {
                        ModuleName = "NormeTra.Stack"
                    }
                }
            };

            configurationInMemory.TraceSettings = traceSettings;
            
            SetApplicationSettings(configurationInMemory);

            if (TraceBase<TraceStackModuleInfo>.IncludeInfo)
            {
                TraceBase<TraceStackModuleInfo>.Info("The application is set by default configuration. Do not use this in productive environments.");
                TraceBase<TraceStackModuleInfo>.Info("Default Configuration {");
                TraceBase<TraceStackModuleInfo>.Info("   Default ApplicationName/CompanyName/ProductName = {0}/{1}/{2}", configurationInMemory.ApplicationName,
                    organizationName, configurationInMemory.ProductName);
                TraceBase<TraceStackModuleInfo>.Info("   Default ApplicationUri = {0}", configurationInMemory.ApplicationUri);
                TraceBase<TraceStackModuleInfo>.Info("   Default ApplicationType = {0}", configurationInMemory.ApplicationType);
                TraceBase<TraceStackModuleInfo>.Info("   Default CertificateSubjectName = {0}", configurationInMemory.ApplicationCertificate.SubjectName);
                TraceBase<TraceStackModuleInfo>.Info("   Default CertificateStorePath = {0}", configurationInMemory.ApplicationCertificate.StorePath);
                if (isServer)
                {
                    TraceBase<TraceStackModuleInfo>.Info("   Default BaseAddresses = {0}", configurationInMemory.BaseAddresses[0]);
                }
                TraceBase<TraceStackModuleInfo>.Info("}");
            }
        }
         
        /// <summary>
        /// Saves the configuration.
        /// </summary>
        /// <param name="silent">If silent, no error processing is done. Error message logged is sufficient.</param>
        public virtual void SaveConfiguration(bool silent)
        {
            try
            {
                this.ApplicationSettings.Save();
            }
            catch (Exception)
            {
                if (!silent)
                {
                    throw;
                }
            }
        }
    #endregion
    }
}
