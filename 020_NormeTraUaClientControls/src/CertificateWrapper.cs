/*
 * Wraps an ICertificate in a class marked for data-contract serialization, with its certificate
 * details given a member order. Each property reads through to the wrapped certificate when
 * accessed, so values always reflect its current state rather than a snapshot taken at
 * construction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace NormeTra.UaClient.Controls
{
    [DataContract]
    class CertificateWrapper
    {
        #region Private Fields
        /// <summary>
        /// Assigned only in the constructor and never null afterward, which every property relies
        /// on.
        /// </summary>
        private ICertificate m_certificate;
        #endregion

        #region Constructor
        public CertificateWrapper(ICertificate certificate)
        {
            // Rejecting null here lets every property dereference the certificate without its own
            // check.
            if (certificate == null)
            {
                throw new ArgumentNullException(nameof(certificate));
            }

            m_certificate = certificate;
        }
        #endregion

        #region Public Properties cloned from ICertificate
        [DataMember(Order = 1)]
        public string CommonName => m_certificate.CommonName;
        [DataMember(Order = 2)]
        public string SubjectName => m_certificate.SubjectName;
        [DataMember(Order = 3)]
        public string IssuerName => m_certificate.IssuerName;
        [DataMember(Order = 4)]
        public string Thumbprint => m_certificate.Thumbprint;
        [DataMember(Order = 5)]
        public string SerialNumber => m_certificate.SerialNumber;
        [DataMember(Order = 6)]
        public DateTime ValidTo => m_certificate.ValidTo;
        [DataMember(Order = 7)]
        public DateTime ValidFrom => m_certificate.ValidFrom;
        [DataMember(Order = 8)]
        public string ApplicationUri => m_certificate.ApplicationUri;
        /// <summary>
        /// Builds a fresh array on each read, so a caller changing the returned array does not
        /// alter the certificate's domain names.
        /// </summary>
        [DataMember(Order = 8)]
        public string[] DomainNames => new List<string>(m_certificate.DomainNames).ToArray();
        [DataMember(Order = 9)]
        public bool HasPrivateKey => m_certificate.HasPrivateKey;
        [DataMember(Order = 10)]
        public string StorePath => m_certificate.StorePath;
        [DataMember(Order = 11)]
        public CertificateValidationOptions ValidationOptions => default(CertificateValidationOptions);
        #endregion
    }
}
