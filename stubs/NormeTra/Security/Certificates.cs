// Stand-in for the missing NormeTra UA SDK: certificates and directory certificate stores (ICertificate,
// Certificate, ICertificateStore, DirectoryCertificateStore, CertificateStoreSettings). A directory store keeps
// public certificates as certs/*.der and certificates with private key as private/*.pfx.
// Certificate fields are read with BouncyCastle (Mono's X509 classes lack the extension decoders).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto.Parameters;

namespace NormeTra.UaBase
{
    #region ICertificate Interface
    /// <summary>
    /// An X.509 certificate of a UA application.
    /// </summary>
    public interface ICertificate
    {
        X509Certificate2 InternalCertificate { get; }

        string SubjectName { get; }

        string IssuerName { get; }

        string CommonName { get; }

        string Thumbprint { get; }

        string SerialNumber { get; }

        DateTime ValidFrom { get; }

        DateTime ValidTo { get; }

        bool HasPrivateKey { get; }

        bool IsCertificateAuthority { get; }

        /// <summary>
        /// The application URI (the URI in the subject alternative name).
        /// </summary>
        string ApplicationUri { get; }

        /// <summary>
        /// The DNS names and IP addresses in the subject alternative name.
        /// </summary>
        IList<string> DomainNames { get; }

        /// <summary>
        /// The store the certificate was loaded from (null if none).
        /// </summary>
        string StorePath { get; }

        /// <summary>
        /// The DER encoding of the certificate (the private key is never included).
        /// </summary>
        byte[] GetRawData(bool includePrivateKey);
    }
    #endregion

    #region Certificate Class
    /// <summary>
    /// An X.509 certificate.
    /// </summary>
    public class Certificate : ICertificate
    {
        public Certificate(X509Certificate2 certificate) : this(certificate, null)
        {
        }

        public Certificate(X509Certificate2 certificate, string storePath)
        {
            if (certificate == null)
            {
                throw new ArgumentNullException("certificate");
            }

            m_certificate = certificate;
            m_parsed = new Org.BouncyCastle.X509.X509Certificate(certificate.RawData);
            StorePath = storePath;
        }

        public X509Certificate2 InternalCertificate
        {
            get { return m_certificate; }
        }

        public string SubjectName
        {
            get { return m_parsed.SubjectDN.ToString(); }
        }

        public string IssuerName
        {
            get { return m_parsed.IssuerDN.ToString(); }
        }

        public string CommonName
        {
            get
            {
                IList<string> values = m_parsed.SubjectDN.GetValueList(X509Name.CN);
                return (values.Count > 0) ? values[0] : null;
            }
        }

        public string Thumbprint
        {
            get { return m_certificate.Thumbprint; }
        }

        public string SerialNumber
        {
            get { return m_parsed.SerialNumber.ToString(16).ToUpperInvariant(); }
        }

        public DateTime ValidFrom
        {
            get { return m_parsed.NotBefore.ToUniversalTime(); }
        }

        public DateTime ValidTo
        {
            get { return m_parsed.NotAfter.ToUniversalTime(); }
        }

        public bool HasPrivateKey
        {
            get { return m_certificate.HasPrivateKey; }
        }

        public bool IsCertificateAuthority
        {
            get { return m_parsed.GetBasicConstraints() >= 0; }
        }

        public string ApplicationUri
        {
            get { return GetAlternativeNames(GeneralName.UniformResourceIdentifier).FirstOrDefault(); }
        }

        public IList<string> DomainNames
        {
            get { return GetAlternativeNames(GeneralName.DnsName).Concat(GetAlternativeNames(GeneralName.IPAddress)).ToList(); }
        }

        public string StorePath { get; private set; }

        public byte[] GetRawData(bool includePrivateKey)
        {
            return m_certificate.RawData;
        }

        /// <summary>
        /// The size of the RSA key in bits (0 for other keys).
        /// </summary>
        internal int PublicKeySize
        {
            get
            {
                RsaKeyParameters key = m_parsed.GetPublicKey() as RsaKeyParameters;
                return (key != null) ? key.Modulus.BitLength : 0;
            }
        }

        /// <summary>
        /// The size of the signature hash in bits.
        /// </summary>
        internal int HashSize
        {
            get
            {
                string algorithm = m_parsed.SigAlgName.ToUpperInvariant().Replace("-", String.Empty);

                if (algorithm.Contains("SHA512")) return 512;
                if (algorithm.Contains("SHA384")) return 384;
                if (algorithm.Contains("SHA256")) return 256;
                if (algorithm.Contains("SHA1")) return 160;
                return 0;
            }
        }

        /// <summary>
        /// True if the certificate is signed by the issuer's key.
        /// </summary>
        internal bool IsSignedBy(Certificate issuer)
        {
            try
            {
                m_parsed.Verify(issuer.m_parsed.GetPublicKey());
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public override string ToString()
        {
            return SubjectName + " [" + Thumbprint + "]";
        }

        private IEnumerable<string> GetAlternativeNames(int tag)
        {
            var names = m_parsed.GetSubjectAlternativeNames();

            if (names == null)
            {
                yield break;
            }

            foreach (var entry in names)
            {
                if (entry.Count >= 2 && Convert.ToInt32(entry[0]) == tag)
                {
                    yield return Convert.ToString(entry[1]);
                }
            }
        }

        private readonly X509Certificate2 m_certificate;
        private readonly Org.BouncyCastle.X509.X509Certificate m_parsed;
    }
    #endregion

    #region CertificateStoreSettings Class
    /// <summary>
    /// How to open a certificate store.
    /// </summary>
    public class CertificateStoreSettings
    {
        /// <summary>
        /// The store directory (may hold %SpecialFolder% tokens).
        /// </summary>
        public string StorePath { get; set; }

        /// <summary>
        /// Loads the certificates without their private keys.
        /// </summary>
        public bool NoPrivateKeys { get; set; }

        /// <summary>
        /// The most certificates the store keeps; the oldest files go first (0: no limit).
        /// </summary>
        public uint MaxCertificates { get; set; }
    }
    #endregion

    #region ICertificateStore Interface
    /// <summary>
    /// A store of certificates.
    /// </summary>
    public interface ICertificateStore : IEnumerable<ICertificate>, IDisposable
    {
        string StorePath { get; }

        string StoreType { get; }

        /// <summary>
        /// Finds a certificate by thumbprint.
        /// </summary>
        ICertificate Find(string thumbprint, bool needPrivateKey);

        /// <summary>
        /// Finds a certificate by thumbprint, or by subject name if no thumbprint is given.
        /// </summary>
        ICertificate Find(string subjectName, string thumbprint, bool needPrivateKey);

        /// <summary>
        /// Adds a certificate.
        /// </summary>
        /// <param name="certificate">The certificate.</param>
        /// <param name="replaceExisting">Replaces a certificate with the same thumbprint (else it is kept).</param>
        /// <param name="includePrivateKey">Stores the private key too (as a PKCS#12 file).</param>
        /// <param name="password">The password of the PKCS#12 file.</param>
        void Add(ICertificate certificate, bool replaceExisting, bool includePrivateKey, string password);

        /// <summary>
        /// Removes a certificate; false if it is not in the store.
        /// </summary>
        bool Remove(string thumbprint);
    }
    #endregion

    #region DirectoryCertificateStore Class
    /// <summary>
    /// A certificate store in a directory: certs/*.der and private/*.pfx.
    /// </summary>
    public class DirectoryCertificateStore : ICertificateStore
    {
        public DirectoryCertificateStore(CertificateStoreSettings settings)
        {
            m_settings = settings;
            StorePath = settings.StorePath;
            m_directory = FilePathUtils.GetAbsoluteDirectoryPath(settings.StorePath, new FilePathSettings() { ReturnValidButMissing = true });
            Directory.CreateDirectory(CertsDirectory);
        }

        public string StorePath { get; private set; }

        public string StoreType
        {
            get { return NormeTra.UaSchema.CertificateStoreType.Directory; }
        }

        public ICertificate Find(string thumbprint, bool needPrivateKey)
        {
            return Find(null, thumbprint, needPrivateKey);
        }

        public ICertificate Find(string subjectName, string thumbprint, bool needPrivateKey)
        {
            return SecurityUtils.FindCertificate(this, subjectName, thumbprint, needPrivateKey);
        }

        public void Add(ICertificate certificate, bool replaceExisting, bool includePrivateKey, string password)
        {
            byte[] pfx = null;

            if (includePrivateKey && certificate.HasPrivateKey)
            {
                pfx = certificate.InternalCertificate.Export(X509ContentType.Pkcs12, password);
            }

            Add(certificate.InternalCertificate.RawData, pfx, replaceExisting);
        }

        /// <summary>
        /// Writes a certificate (DER) and, if given, its PKCS#12 file with the private key.
        /// </summary>
        internal ICertificate Add(byte[] rawData, byte[] pfx, bool replaceExisting)
        {
            Certificate certificate = new Certificate(new X509Certificate2(rawData), StorePath);
            string fileName = FilePathUtils.MakeValidFileName((certificate.CommonName ?? "certificate") + " [" + certificate.Thumbprint + "]");
            string derFile = Path.Combine(CertsDirectory, fileName + ".der");

            if (File.Exists(derFile) && !replaceExisting)
            {
                return certificate;
            }

            Remove(certificate.Thumbprint);
            File.WriteAllBytes(derFile, rawData);

            if (pfx != null)
            {
                Directory.CreateDirectory(PrivateDirectory);
                File.WriteAllBytes(Path.Combine(PrivateDirectory, fileName + ".pfx"), pfx);
            }

            TrimToMaximum();
            return certificate;
        }

        public bool Remove(string thumbprint)
        {
            bool found = false;

            foreach (string file in Directory.GetFiles(CertsDirectory, "*.der").Concat(Directory.Exists(PrivateDirectory) ? Directory.GetFiles(PrivateDirectory, "*.pfx") : new string[0]))
            {
                if (Path.GetFileNameWithoutExtension(file).EndsWith("[" + thumbprint + "]", StringComparison.OrdinalIgnoreCase))
                {
                    File.Delete(file);
                    found = true;
                }
            }

            return found;
        }

        public IEnumerator<ICertificate> GetEnumerator()
        {
            List<ICertificate> certificates = new List<ICertificate>();

            foreach (string file in Directory.GetFiles(CertsDirectory, "*.der"))
            {
                string pfxFile = Path.Combine(PrivateDirectory, Path.GetFileNameWithoutExtension(file) + ".pfx");
                X509Certificate2 certificate = null;

                try
                {
                    if (!m_settings.NoPrivateKeys && File.Exists(pfxFile))
                    {
                        certificate = new X509Certificate2(File.ReadAllBytes(pfxFile), String.Empty, X509KeyStorageFlags.Exportable);
                    }
                    else
                    {
                        certificate = new X509Certificate2(File.ReadAllBytes(file));
                    }
                }
                catch (Exception e)
                {
                    TraceBase<TraceStackModuleInfo>.Warning(e, "Could not load certificate file {0}.", file);
                    continue;
                }

                certificates.Add(new Certificate(certificate, StorePath));
            }

            return certificates.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public void Dispose()
        {
        }

        private string CertsDirectory
        {
            get { return Path.Combine(m_directory, "certs"); }
        }

        private string PrivateDirectory
        {
            get { return Path.Combine(m_directory, "private"); }
        }

        private void TrimToMaximum()
        {
            if (m_settings.MaxCertificates == 0)
            {
                return;
            }

            FileInfo[] files = new DirectoryInfo(CertsDirectory).GetFiles("*.der").OrderBy(file => file.LastWriteTimeUtc).ToArray();

            for (int ii = 0; ii < files.Length - (int)m_settings.MaxCertificates; ii++)
            {
                files[ii].Delete();
            }
        }

        private readonly CertificateStoreSettings m_settings;
        private readonly string m_directory;
    }
    #endregion
}
