// Stand-in for the missing NormeTra UA SDK: the settings sections of the configuration (kept as extensions of
// SecuredApplication) with the members that 018's ApplicationInstanceBase and 019's SecuredApplicationEx use.
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using NormeTra.UaBase;

namespace NormeTra.UaSchema
{
    #region Client and Server Settings
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class ClientSettings
    {
        [DataMember(Order = 1, EmitDefaultValue = false)]
        public string ProductUri { get; set; }

        /// <summary>
        /// Sends the application certificate without its issuer chain.
        /// </summary>
        [DataMember(Order = 2)]
        public bool DisableIncludeChains { get; set; }
    }

    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class ServerSettings
    {
        [DataMember(Order = 1, EmitDefaultValue = false)]
        public string ProductUri { get; set; }

        /// <summary>
        /// Allows the security policies Basic128Rsa15 and Basic256.
        /// </summary>
        [DataMember(Order = 2)]
        public bool AllowDepreciatedPolicies { get; set; }

        [DataMember(Order = 3, EmitDefaultValue = false)]
        public UserIdentitySettings UserIdentity { get; set; }
    }

    /// <summary>
    /// The user identities a server accepts.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class UserIdentitySettings
    {
        [DataMember(Order = 1)]
        public bool EnableAnonymous { get; set; }

        [DataMember(Order = 2)]
        public bool EnableUserName { get; set; }

        [DataMember(Order = 3)]
        public bool EnableCertificate { get; set; }

        [DataMember(Order = 4, EmitDefaultValue = false)]
        public IssuedTokenSettings[] IssuedToken { get; set; }
    }

    /// <summary>
    /// An issued token type a server accepts.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class IssuedTokenSettings
    {
        [DataMember(Order = 1)]
        public string PolicyId { get; set; }

        [DataMember(Order = 2)]
        public string TokenType { get; set; }

        [DataMember(Order = 3)]
        public string EndpointUrl { get; set; }
    }

    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class SessionSettings
    {
    }

    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class SubscriptionSettings
    {
    }

    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class ThreadPoolSettings
    {
    }

    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class GdsSettings
    {
    }
    #endregion

    #region Endpoint Settings
    /// <summary>
    /// Per-endpoint settings of a server.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class EndpointSettings
    {
        [DataMember(Order = 1)]
        public EndpointConfiguration[] Endpoint { get; set; }
    }

    /// <summary>
    /// The size of a certificate's key and hash.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class CertificateConfiguration
    {
        [DataMember(Order = 1)]
        public int KeySize { get; set; }

        [DataMember(Order = 2)]
        public int HashSize { get; set; }
    }

    /// <summary>
    /// The settings of one endpoint (base address): its own certificate and stores, and which modes it offers.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class EndpointConfiguration
    {
        [DataMember(Order = 1)]
        public string EndpointUrl { get; set; }

        [DataMember(Order = 2, EmitDefaultValue = false)]
        public string ApplicationCertificateStore { get; set; }

        [DataMember(Order = 3, EmitDefaultValue = false)]
        public string ApplicationCertificateSubjectName { get; set; }

        [DataMember(Order = 4, EmitDefaultValue = false)]
        public string ApplicationCertificateThumbprint { get; set; }

        [DataMember(Order = 5, EmitDefaultValue = false)]
        public string TrustedCertificateStore { get; set; }

        [DataMember(Order = 6, EmitDefaultValue = false)]
        public string IssuerCertificateStore { get; set; }

        [DataMember(Order = 7, EmitDefaultValue = false)]
        public CertificateConfiguration CertificateConfiguration { get; set; }

        [DataMember(Order = 8)]
        public bool DisableIncludeChains { get; set; }

        [DataMember(Order = 9)]
        public bool DisableNoSecurity { get; set; }

        [DataMember(Order = 10)]
        public bool DisableSignAndEncrypt { get; set; }

        [DataMember(Order = 11)]
        public bool EnableSignOnly { get; set; }

        [DataMember(Order = 12, EmitDefaultValue = false)]
        public string NoSecurityUserSecurityPolicy { get; set; }

        /// <summary>
        /// The certificate the endpoint uses (set at start).
        /// </summary>
        public ICertificate Certificate { get; set; }

        /// <summary>
        /// The validator of the endpoint (set at start).
        /// </summary>
        public ICertificateValidator CertificateValidator { get; set; }

        /// <summary>
        /// The trusted store of the endpoint (set at start).
        /// </summary>
        public ICertificateStore TrustedStore { get; set; }

        /// <summary>
        /// The issuer store of the endpoint (set at start).
        /// </summary>
        public ICertificateStore IssuerStore { get; set; }
    }
    #endregion

    #region Installation, Transport and Store Settings
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class InstallationSettings
    {
        /// <summary>
        /// The key length of a created certificate (0: default).
        /// </summary>
        [DataMember(Order = 1)]
        public ushort CertificateKeyLength { get; set; }

        /// <summary>
        /// "sha1" or "sha256" for a created certificate (empty: default).
        /// </summary>
        [DataMember(Order = 2, EmitDefaultValue = false)]
        public string CertificateHashAlgorithm { get; set; }
    }

    /// <summary>
    /// Limits of the transport; copied onto the endpoint configuration of the stack.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class TransportSettings
    {
        [DataMember(Order = 1)]
        public int OperationTimeout { get; set; }

        [DataMember(Order = 2)]
        public int MaxMessageSize { get; set; }
    }

    /// <summary>
    /// Settings of the certificate stores.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class CertificateStoreSettings
    {
        /// <summary>
        /// How many certificates the rejected store keeps.
        /// </summary>
        [DataMember(Order = 1)]
        public uint MaxRejectedCertificatesCount { get; set; }
    }

    /// <summary>
    /// Which certificate checks are relaxed, in general and per certificate.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class CertificateCheckSettings
    {
        /// <summary>
        /// The checks of every certificate without its own entry.
        /// </summary>
        [DataMember(Order = 1, EmitDefaultValue = false)]
        public CertificateCheck Default { get; set; }

        [DataMember(Order = 2, EmitDefaultValue = false)]
        public CertificateCheck[] PerCertificateSettings { get; set; }

        /// <summary>
        /// Indexes the per-certificate settings by thumbprint (call after changing them).
        /// </summary>
        public void BuildIndex()
        {
            Dictionary<string, CertificateValidationOptions> index = new Dictionary<string, CertificateValidationOptions>(StringComparer.OrdinalIgnoreCase);

            if (PerCertificateSettings != null)
            {
                foreach (CertificateCheck check in PerCertificateSettings)
                {
                    if (check != null && !String.IsNullOrEmpty(check.Thumbprint))
                    {
                        index[check.Thumbprint] = check.Options;
                    }
                }
            }

            m_index = index;
        }

        /// <summary>
        /// The options of a certificate: its own, or the default.
        /// </summary>
        public CertificateValidationOptions GetOptions(string thumbprint)
        {
            CertificateValidationOptions options;

            if (m_index != null && thumbprint != null && m_index.TryGetValue(thumbprint, out options))
            {
                return options;
            }

            return (Default != null) ? Default.Options : CertificateValidationOptions.Default;
        }

        private Dictionary<string, CertificateValidationOptions> m_index;
    }

    /// <summary>
    /// The relaxed checks of one certificate (or of all, as the default).
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class CertificateCheck
    {
        [DataMember(Order = 1)]
        public string Thumbprint { get; set; }

        [DataMember(Order = 2)]
        public CertificateValidationOptions Options { get; set; }
    }
    #endregion

    #region Trace Settings
    /// <summary>
    /// The trace levels, from least to most output.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public enum TraceLevel
    {
        [EnumMember] None = 0,
        [EnumMember] Error = 1,
        [EnumMember] Warning = 2,
        [EnumMember] Info = 3,
        [EnumMember] InterfaceCall = 4,
        [EnumMember] ProgramFlow = 5,
        [EnumMember] Data = 6
    }

    /// <summary>
    /// Settings of the trace.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class TraceSettings
    {
        [DataMember(Order = 1)]
        public bool MasterTraceEnabled { get; set; }

        [DataMember(Order = 2)]
        public TraceLevel DefaultTraceLevel { get; set; }

        [DataMember(Order = 3, EmitDefaultValue = false)]
        public string TraceFile { get; set; }

        [DataMember(Order = 4)]
        public int MaxLogFileBackups { get; set; }

        /// <summary>
        /// The modules that trace (none listed: all).
        /// </summary>
        [DataMember(Order = 5, EmitDefaultValue = false)]
        public ModuleTraceSettings[] ModuleSettings { get; set; }

        [DataMember(Order = 6, EmitDefaultValue = false)]
        public OnlineTraceConfiguration OnlineConfiguration { get; set; }
    }

    /// <summary>
    /// A module that traces.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class ModuleTraceSettings
    {
        [DataMember(Order = 1)]
        public string ModuleName { get; set; }
    }

    /// <summary>
    /// Settings of the trace that may change while the application runs.
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public class OnlineTraceConfiguration
    {
    }
    #endregion
}
