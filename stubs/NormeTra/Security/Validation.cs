// Stand-in for the missing NormeTra UA SDK: certificate validation (ICertificateValidator, CertificateValidator,
// CertificateValidatorSettings, CertificateValidationOptions) and the events 018 raises around it
// (CertificateValidationEventArgs, UntrustedCertificateEventArgs/Handler, CreateCertificateEventArgs/Handler).
using System;
using System.Collections.Generic;
using NormeTra.UaSchema;

namespace NormeTra.UaBase
{
    #region CertificateValidationOptions Enumeration
    /// <summary>
    /// Checks that may be relaxed for a certificate.
    /// </summary>
    [Flags]
    public enum CertificateValidationOptions
    {
        Default = 0,
        SuppressCertificateExpired = 1,
        SuppressHostNameInvalid = 2,
        SuppressUriMismatch = 4
    }
    #endregion

    #region CertificateValidationEventArgs Class
    /// <summary>
    /// Raised when a certificate fails validation; the handler may accept it.
    /// </summary>
    public class CertificateValidationEventArgs : EventArgs
    {
        public CertificateValidationEventArgs(
            ICertificateStore trustedStore,
            ICertificateStore issuerStore,
            string applicationUri,
            string endpointUrl,
            StatusCode error,
            ICertificate certificate,
            IList<ICertificate> issuers)
        {
            TrustedStore = trustedStore;
            IssuerStore = issuerStore;
            ApplicationUri = applicationUri;
            EndpointUrl = endpointUrl;
            Error = error;
            Certificate = certificate;
            Issuers = issuers;
        }

        public ICertificateStore TrustedStore { get; private set; }

        public ICertificateStore IssuerStore { get; private set; }

        public string ApplicationUri { get; private set; }

        public string EndpointUrl { get; private set; }

        public StatusCode Error { get; private set; }

        public ICertificate Certificate { get; private set; }

        public IList<ICertificate> Issuers { get; private set; }

        /// <summary>
        /// Accepts the certificate this time.
        /// </summary>
        public bool Accept { get; set; }

        /// <summary>
        /// Accepts every certificate with this error.
        /// </summary>
        public bool AcceptAll { get; set; }
    }
    #endregion

    #region UntrustedCertificateEventArgs Class
    /// <summary>
    /// The application's view of a certificate that failed validation.
    /// </summary>
    public class UntrustedCertificateEventArgs : EventArgs
    {
        public UntrustedCertificateEventArgs(ApplicationInstanceBase application, CertificateValidationEventArgs e)
        {
            Application = application as ApplicationInstance;
            Certificate = e.Certificate;
            Issuers = (e.Issuers != null) ? new List<ICertificate>(e.Issuers).ToArray() : null;
            ValidationError = e.Error;
        }

        public ApplicationInstance Application { get; private set; }

        public ICertificate Certificate { get; private set; }

        public ICertificate[] Issuers { get; private set; }

        public StatusCode ValidationError { get; private set; }

        public bool Accept { get; set; }

        public bool AcceptAll { get; set; }

        /// <summary>
        /// Puts an accepted certificate (and its issuers) into the trust list.
        /// </summary>
        public bool Persist { get; set; }
    }

    public delegate void UntrustedCertificateEventHandler(object sender, UntrustedCertificateEventArgs e);
    #endregion

    #region CreateCertificateEventArgs Class
    /// <summary>
    /// Raised when the application certificate is missing; the handler may supply one.
    /// </summary>
    public class CreateCertificateEventArgs : EventArgs
    {
        public CreateCertificateEventArgs(ApplicationInstanceBase application, CertificateIdentifier identifier, IList<string> domainNames, bool silent)
        {
            Application = application;
            Identifier = identifier;
            DomainNames = domainNames;
            Silent = silent;
        }

        public ApplicationInstanceBase Application { get; private set; }

        public CertificateIdentifier Identifier { get; private set; }

        public IList<string> DomainNames { get; private set; }

        public bool Silent { get; private set; }

        /// <summary>
        /// The certificate the handler made or found.
        /// </summary>
        public ICertificate NewCertificate { get; set; }

        /// <summary>
        /// Writes the new certificate's store, subject and thumbprint into the configuration.
        /// </summary>
        public bool UpdateConfiguration { get; set; }
    }

    public delegate void CreateCertificateEventHandler(object sender, CreateCertificateEventArgs e);
    #endregion

    #region ICertificateValidator Interface
    /// <summary>
    /// Validates the certificates of peers.
    /// </summary>
    public interface ICertificateValidator
    {
        /// <summary>
        /// Raised for a certificate that fails; a handler that accepts it makes the validation pass.
        /// </summary>
        event EventHandler<CertificateValidationEventArgs> ValidationError;

        void ChangeApplicationCertificate(ICertificate certificate);

        /// <summary>
        /// The issuers of a certificate found in the trusted and issuer stores, nearest first.
        /// </summary>
        IList<ICertificate> GetIssuers(ICertificate certificate);

        /// <summary>
        /// Validates a certificate; throws a StatusException if it is rejected.
        /// </summary>
        void Validate(ICertificate certificate, string applicationUri, string endpointUrl);
    }
    #endregion

    #region CertificateValidatorSettings Class
    public class CertificateValidatorSettings
    {
        public ICertificate ApplicationCertificate { get; set; }

        public ICertificateStore TrustedStore { get; set; }

        public ICertificateStore IssuersStore { get; set; }

        public ICertificateStore RejectedStore { get; set; }

        public CertificateCheck DefaultCheckSettings { get; set; }

        public CertificateCheck[] PerCertificateCheckSettings { get; set; }

        /// <summary>
        /// Remembers certificates that passed so they are not checked again.
        /// </summary>
        public bool CacheAfterValidation { get; set; }
    }
    #endregion

    #region CertificateValidator Class
    /// <summary>
    /// Validates certificates against the trusted and issuer stores: validity period, application URI, host name
    /// and trust (the certificate or one of its issuers is trusted). A rejected certificate goes to the rejected store.
    /// </summary>
    public class CertificateValidator : ICertificateValidator
    {
        public CertificateValidator(CertificateValidatorSettings settings)
        {
            m_settings = settings;
            m_checks = new CertificateCheckSettings() { Default = settings.DefaultCheckSettings, PerCertificateSettings = settings.PerCertificateCheckSettings };
            m_checks.BuildIndex();
        }

        public event EventHandler<CertificateValidationEventArgs> ValidationError;

        public void ChangeApplicationCertificate(ICertificate certificate)
        {
            m_settings.ApplicationCertificate = certificate;
        }

        public IList<ICertificate> GetIssuers(ICertificate certificate)
        {
            List<ICertificate> issuers = new List<ICertificate>();
            Certificate current = certificate as Certificate;

            while (current != null && !SecurityUtils.CompareDistinguishedName(current.SubjectName, current.IssuerName))
            {
                Certificate issuer = FindIssuer(current, m_settings.TrustedStore) ?? FindIssuer(current, m_settings.IssuersStore);

                if (issuer == null || issuers.Exists(item => item.Thumbprint == issuer.Thumbprint))
                {
                    break;
                }

                issuers.Add(issuer);
                current = issuer;
            }

            return issuers;
        }

        public void Validate(ICertificate certificate, string applicationUri, string endpointUrl)
        {
            if (certificate == null)
            {
                throw new StatusException(StatusCodes.BadCertificateInvalid, "No certificate given.");
            }

            lock (m_validated)
            {
                if (m_validated.Contains(certificate.Thumbprint))
                {
                    return;
                }
            }

            IList<ICertificate> issuers = GetIssuers(certificate);
            StatusCode error = Check(certificate, issuers, applicationUri, endpointUrl);

            if (error.IsBad())
            {
                CertificateValidationEventArgs e = new CertificateValidationEventArgs(m_settings.TrustedStore, m_settings.IssuersStore, applicationUri, endpointUrl, error, certificate, issuers);
                EventHandler<CertificateValidationEventArgs> handler = ValidationError;

                if (handler != null)
                {
                    handler(this, e);
                }

                if (!e.Accept && !e.AcceptAll)
                {
                    if (m_settings.RejectedStore != null)
                    {
                        m_settings.RejectedStore.Add(certificate, true, false, null);
                    }

                    throw new StatusException(error);
                }
            }

            if (m_settings.CacheAfterValidation)
            {
                lock (m_validated)
                {
                    m_validated.Add(certificate.Thumbprint);
                }
            }
        }

        private StatusCode Check(ICertificate certificate, IList<ICertificate> issuers, string applicationUri, string endpointUrl)
        {
            CertificateValidationOptions options = m_checks.GetOptions(certificate.Thumbprint);
            DateTime now = DateTime.UtcNow;

            if ((certificate.ValidFrom > now || certificate.ValidTo < now) && (options & CertificateValidationOptions.SuppressCertificateExpired) == 0)
            {
                return new StatusCode(StatusCodes.BadCertificateTimeInvalid, "Certificate {0} is not valid at this time.", certificate.SubjectName);
            }

            if (!String.IsNullOrEmpty(applicationUri) && certificate.ApplicationUri != applicationUri && (options & CertificateValidationOptions.SuppressUriMismatch) == 0)
            {
                return new StatusCode(StatusCodes.BadCertificateUriInvalid, "Certificate URI {0} does not match {1}.", certificate.ApplicationUri, applicationUri);
            }

            if (!String.IsNullOrEmpty(endpointUrl) && (options & CertificateValidationOptions.SuppressHostNameInvalid) == 0
                && !SecurityUtils.DoesUrlMatchCertificate(certificate.InternalCertificate, new Uri(endpointUrl)))
            {
                return new StatusCode(StatusCodes.BadCertificateInvalid, "Certificate does not name the host of {0}.", endpointUrl);
            }

            if (IsInStore(certificate, m_settings.TrustedStore))
            {
                return StatusCodes.Good;
            }

            foreach (ICertificate issuer in issuers)
            {
                if (IsInStore(issuer, m_settings.TrustedStore))
                {
                    return StatusCodes.Good;
                }
            }

            return new StatusCode(StatusCodes.BadCertificateUntrusted, "Certificate {0} is not trusted.", certificate.SubjectName);
        }

        private static bool IsInStore(ICertificate certificate, ICertificateStore store)
        {
            return store != null && store.Find(certificate.Thumbprint, false) != null;
        }

        private static Certificate FindIssuer(Certificate certificate, ICertificateStore store)
        {
            if (store == null)
            {
                return null;
            }

            foreach (ICertificate candidate in store)
            {
                Certificate issuer = candidate as Certificate;

                if (issuer != null && SecurityUtils.CompareDistinguishedName(issuer.SubjectName, certificate.IssuerName) && certificate.IsSignedBy(issuer))
                {
                    return issuer;
                }
            }

            return null;
        }

        private readonly CertificateValidatorSettings m_settings;
        private readonly CertificateCheckSettings m_checks;
        private readonly HashSet<string> m_validated = new HashSet<string>();
    }
    #endregion
}
