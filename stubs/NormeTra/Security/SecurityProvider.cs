// Stand-in for the missing NormeTra UA SDK: the security provider that 018's ApplicationInstanceBase uses
// (ISecurityProvider, DefaultSecurityProvider, crypto provider check, CertificateFactory creating self-signed
// application certificates with BouncyCastle into a directory store), SecurityUtils, certificate groups and the
// GDS handler interface.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using NormeTra.UaSchema;
using Org.BouncyCastle.Asn1;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using Org.BouncyCastle.X509.Extension;

namespace NormeTra.UaBase
{
    #region Security Policies
    /// <summary>
    /// The security policies the provider supports, with their rank (higher is stronger).
    /// </summary>
    internal static class SecurityPolicies
    {
        public const string BaseUri = "http://opcfoundation.org/UA/SecurityPolicy#";
        public const string None = BaseUri + "None";
        public const string Basic256Sha256 = BaseUri + "Basic256Sha256";
        public const string Aes128_Sha256_RsaOaep = BaseUri + "Aes128_Sha256_RsaOaep";

        public static readonly Dictionary<string, byte> Ranks = new Dictionary<string, byte>()
        {
            { None, 0 },
            { Basic256Sha256, 2 },
            { Aes128_Sha256_RsaOaep, 3 }
        };
    }
    #endregion

    #region ISecurityProvider Interface
    /// <summary>
    /// Makes the stores, validators, crypto providers and certificate factory of an application.
    /// </summary>
    public interface ISecurityProvider
    {
        ICertificateStore CreateCertificateStore(CertificateStoreSettings settings);

        ICertificateValidator CreateCertificateValidator(CertificateValidatorSettings settings);

        /// <summary>
        /// Returns the crypto provider of a security policy; throws if the policy is not supported.
        /// </summary>
        IDisposable CreateCryptoProvider(CryptoProviderSettings settings);

        CertificateFactory CreateCertificateFactory();

        /// <summary>
        /// Sets the security level of an endpoint from its policy and mode.
        /// </summary>
        void SetSecurityLevel(ApplicationInstanceBase application, EndpointDescription endpoint);
    }

    public class CryptoProviderSettings
    {
        public string SecurityProfileUri { get; set; }
    }
    #endregion

    #region DefaultSecurityProvider Class
    /// <summary>
    /// Directory stores, the CertificateValidator, and the policies None, Basic256Sha256 and Aes128_Sha256_RsaOaep.
    /// </summary>
    public class DefaultSecurityProvider : ISecurityProvider
    {
        public ICertificateStore CreateCertificateStore(CertificateStoreSettings settings)
        {
            return new DirectoryCertificateStore(settings);
        }

        public ICertificateValidator CreateCertificateValidator(CertificateValidatorSettings settings)
        {
            return new CertificateValidator(settings);
        }

        public IDisposable CreateCryptoProvider(CryptoProviderSettings settings)
        {
            if (settings == null || settings.SecurityProfileUri == null || !SecurityPolicies.Ranks.ContainsKey(settings.SecurityProfileUri))
            {
                throw new StatusException(StatusCodes.BadSecurityChecksFailed, "Security policy not supported: {0}", (settings != null) ? settings.SecurityProfileUri : null);
            }

            return new CryptoProvider(settings.SecurityProfileUri);
        }

        public CertificateFactory CreateCertificateFactory()
        {
            return new CertificateFactory(this);
        }

        public void SetSecurityLevel(ApplicationInstanceBase application, EndpointDescription endpoint)
        {
            byte rank;

            if (endpoint.SecurityMode == MessageSecurityMode.None || !SecurityPolicies.Ranks.TryGetValue(endpoint.SecurityPolicyUri ?? String.Empty, out rank))
            {
                endpoint.SecurityLevel = 0;
                return;
            }

            endpoint.SecurityLevel = (byte)(rank * 2 + ((endpoint.SecurityMode == MessageSecurityMode.SignAndEncrypt) ? 1 : 0));
        }

        /// <summary>
        /// The crypto provider of a supported policy (the transport stand-in does not encrypt).
        /// </summary>
        private sealed class CryptoProvider : IDisposable
        {
            public CryptoProvider(string securityProfileUri)
            {
                SecurityProfileUri = securityProfileUri;
            }

            public string SecurityProfileUri { get; private set; }

            public void Dispose()
            {
            }
        }
    }
    #endregion

    #region CertificateFactory Class
    /// <summary>
    /// The settings of a new application certificate.
    /// </summary>
    public class CreateCertificateSettings
    {
        public string CommonName { get; set; }

        public string SubjectName { get; set; }

        public string ApplicationUri { get; set; }

        public IList<string> DomainNames { get; set; }

        public ushort KeySize { get; set; }

        public ushort HashSizeInBits { get; set; }

        public ushort LifetimeInMonths { get; set; }
    }

    /// <summary>
    /// Creates self-signed application certificates into directory stores.
    /// </summary>
    public class CertificateFactory
    {
        public CertificateFactory(ISecurityProvider provider)
        {
            m_provider = provider;
        }

        /// <summary>
        /// The folder of an external certificate generator program. Certificates are made in process here, so it is
        /// only kept.
        /// </summary>
        public static string CertificateGeneratorPath { get; set; }

        /// <summary>
        /// Creates a self-signed certificate with the application URI and domain names in its subject alternative
        /// name, and stores it with its private key.
        /// </summary>
        public ICertificate CreateCertificate(string storePath, CreateCertificateSettings settings)
        {
            SecureRandom random = new SecureRandom();
            RsaKeyPairGenerator keyGenerator = new RsaKeyPairGenerator();
            keyGenerator.Init(new KeyGenerationParameters(random, (settings.KeySize != 0) ? settings.KeySize : 2048));
            AsymmetricCipherKeyPair keys = keyGenerator.GenerateKeyPair();

            string subjectName = settings.SubjectName;

            if (String.IsNullOrEmpty(subjectName))
            {
                subjectName = "CN=" + settings.CommonName + "/DC=" + Dns.GetHostName();
            }

            X509Name subject = new X509Name(String.Join(",", SecurityUtils.ParseDistinguishedName(subjectName).ToArray()));
            DateTime notBefore = DateTime.UtcNow.Date.AddDays(-1);

            X509V3CertificateGenerator generator = new X509V3CertificateGenerator();
            generator.SetSerialNumber(BigInteger.ProbablePrime(120, random));
            generator.SetIssuerDN(subject);
            generator.SetSubjectDN(subject);
            generator.SetNotBefore(notBefore);
            generator.SetNotAfter(notBefore.AddMonths((settings.LifetimeInMonths != 0) ? settings.LifetimeInMonths : 120));
            generator.SetPublicKey(keys.Public);
            generator.AddExtension(X509Extensions.BasicConstraints, true, new BasicConstraints(false));
            generator.AddExtension(X509Extensions.SubjectKeyIdentifier, false, X509ExtensionUtilities.CreateSubjectKeyIdentifier(keys.Public));
            generator.AddExtension(X509Extensions.KeyUsage, true, new KeyUsage(KeyUsage.DigitalSignature | KeyUsage.NonRepudiation | KeyUsage.KeyEncipherment | KeyUsage.DataEncipherment | KeyUsage.KeyCertSign));
            generator.AddExtension(X509Extensions.ExtendedKeyUsage, false, new ExtendedKeyUsage(KeyPurposeID.id_kp_serverAuth, KeyPurposeID.id_kp_clientAuth));

            List<GeneralName> names = new List<GeneralName>();

            if (!String.IsNullOrEmpty(settings.ApplicationUri))
            {
                names.Add(new GeneralName(GeneralName.UniformResourceIdentifier, settings.ApplicationUri));
            }

            foreach (string domainName in settings.DomainNames ?? new List<string>())
            {
                IPAddress address;
                names.Add(IPAddress.TryParse(domainName, out address) ? new GeneralName(GeneralName.IPAddress, domainName) : new GeneralName(GeneralName.DnsName, domainName));
            }

            generator.AddExtension(X509Extensions.SubjectAlternativeName, false, new GeneralNames(names.ToArray()));

            string signatureAlgorithm;

            switch (settings.HashSizeInBits)
            {
                case 160: signatureAlgorithm = "SHA1WITHRSA"; break;
                case 384: signatureAlgorithm = "SHA384WITHRSA"; break;
                case 512: signatureAlgorithm = "SHA512WITHRSA"; break;
                default: signatureAlgorithm = "SHA256WITHRSA"; break;
            }

            Org.BouncyCastle.X509.X509Certificate certificate = generator.Generate(new Asn1SignatureFactory(signatureAlgorithm, keys.Private, random));

            // the private key goes into a PKCS#12 file with an empty password.
            Pkcs12Store pkcs12 = new Pkcs12StoreBuilder().Build();
            X509CertificateEntry entry = new X509CertificateEntry(certificate);
            pkcs12.SetKeyEntry(settings.CommonName ?? "certificate", new AsymmetricKeyEntry(keys.Private), new[] { entry });

            byte[] pfx;

            using (MemoryStream stream = new MemoryStream())
            {
                pkcs12.Save(stream, new char[0], random);
                pfx = stream.ToArray();
            }

            using (DirectoryCertificateStore store = (DirectoryCertificateStore)m_provider.CreateCertificateStore(new CertificateStoreSettings() { StorePath = storePath }))
            {
                ICertificate added = store.Add(certificate.GetEncoded(), pfx, true);
                return store.Find(added.Thumbprint, true);
            }
        }

        private readonly ISecurityProvider m_provider;
    }
    #endregion

    #region Certificate Groups
    public enum HashAlgorithm
    {
        SHA1,
        SHA256,
        SHA384,
        SHA512
    }

    public enum PublicKeyAlgorithm
    {
        RSA1024,
        RSA2048,
        RSA3072,
        RSA4096
    }

    /// <summary>
    /// A set of application certificates that share trust lists.
    /// </summary>
    public class CertificateGroup
    {
        public string Name { get; set; }

        public string TrustedStoreLocation { get; set; }

        public string IssuersStoreLocation { get; set; }

        public CertificateType[] CertificateTypes { get; set; }

        /// <summary>
        /// A kind of certificate in the group and the certificate that fills it.
        /// </summary>
        public class CertificateType
        {
            public NodeId Id { get; set; }

            public PublicKeyAlgorithm PublicKeyAlgorithm { get; set; }

            public HashAlgorithm HashAlgorithm { get; set; }

            public string StorePath { get; set; }

            public string SubjectName { get; set; }

            public string Thumbprint { get; set; }
        }
    }

    /// <summary>
    /// A handler that connects the application to a global discovery server.
    /// </summary>
    public interface IGlobalDiscoveryService
    {
        void Start(GdsSettings settings);
    }
    #endregion

    #region SecurityUtils Class
    /// <summary>
    /// Helpers for certificates and names.
    /// </summary>
    public static class SecurityUtils
    {
        /// <summary>
        /// True if the two host names name the same host ("localhost" and the loopback addresses are one).
        /// </summary>
        public static bool AreDomainsEqual(string domain1, string domain2)
        {
            return String.Equals(Normalize(domain1), Normalize(domain2), StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// The first certificate with the thumbprint (without one, with the subject name) that has a private key if
        /// one is needed; null if none.
        /// </summary>
        internal static ICertificate FindCertificate(IEnumerable<ICertificate> certificates, string subjectName, string thumbprint, bool needPrivateKey)
        {
            return certificates.FirstOrDefault(certificate =>
                (!String.IsNullOrEmpty(thumbprint) ? String.Equals(certificate.Thumbprint, thumbprint, StringComparison.OrdinalIgnoreCase) : CompareDistinguishedName(certificate.SubjectName, subjectName))
                && (!needPrivateKey || certificate.HasPrivateKey));
        }

        /// <summary>
        /// True if the two distinguished names hold the same fields, whatever their order and separator ("," or "/").
        /// </summary>
        public static bool CompareDistinguishedName(string name1, string name2)
        {
            if (name1 == null || name2 == null)
            {
                return name1 == name2;
            }

            List<string> fields1 = ParseDistinguishedName(name1);
            List<string> fields2 = ParseDistinguishedName(name2);
            fields1.Sort(StringComparer.Ordinal);
            fields2.Sort(StringComparer.Ordinal);
            return fields1.SequenceEqual(fields2);
        }

        /// <summary>
        /// Splits a distinguished name into "KEY=value" fields (keys in upper case).
        /// </summary>
        public static List<string> ParseDistinguishedName(string name)
        {
            char separator = (name.Contains("/") && !name.Contains(",")) ? '/' : ',';
            List<string> fields = new List<string>();

            foreach (string part in name.Split(separator))
            {
                int index = part.IndexOf('=');

                if (index > 0)
                {
                    fields.Add(part.Substring(0, index).Trim().ToUpperInvariant() + "=" + part.Substring(index + 1).Trim());
                }
            }

            return fields;
        }

        /// <summary>
        /// Joins byte arrays (a certificate and its chain).
        /// </summary>
        public static byte[] Concat(params byte[][] arrays)
        {
            return arrays.Where(array => array != null).SelectMany(array => array).ToArray();
        }

        /// <summary>
        /// True if the certificate's key and hash are strong enough for the policy.
        /// </summary>
        public static bool DoesCertificateSupportSecurityPolicy(ICertificate certificate, string securityPolicyUri)
        {
            if (securityPolicyUri == SecurityPolicies.None)
            {
                return true;
            }

            if (certificate == null || !SecurityPolicies.Ranks.ContainsKey(securityPolicyUri ?? String.Empty))
            {
                return false;
            }

            int keySize = GetPublicKeySize(certificate);
            return keySize >= 2048 && keySize <= 4096 && GetHashSize(certificate) >= 256;
        }

        /// <summary>
        /// True if the host of the URL is one of the certificate's domain names.
        /// </summary>
        public static bool DoesUrlMatchCertificate(X509Certificate2 certificate, Uri url)
        {
            if (certificate == null || url == null)
            {
                return false;
            }

            return new Certificate(certificate).DomainNames.Any(name => AreDomainsEqual(name, url.DnsSafeHost));
        }

        /// <summary>
        /// True for a system store path ("LocalMachine\Name" or "CurrentUser\Name").
        /// </summary>
        public static bool IsWindowStorePath(string storePath)
        {
            return WindowsCertificateStore.Parse(storePath, true) != null;
        }

        /// <summary>
        /// Opens a system store or, for any other path, a store of the security provider.
        /// </summary>
        /// <param name="provider">The security provider.</param>
        /// <param name="storePath">The store path.</param>
        /// <param name="noPrivateKeys">Loads the certificates without their private keys.</param>
        /// <param name="mustExist">Throws if a directory store does not exist yet (else it is made).</param>
        public static ICertificateStore CreateStore(ISecurityProvider provider, string storePath, bool noPrivateKeys, bool mustExist)
        {
            WindowsCertificateStore windowsStore = WindowsCertificateStore.Parse(storePath, noPrivateKeys);

            if (windowsStore != null)
            {
                return windowsStore;
            }

            if (mustExist)
            {
                FilePathUtils.GetAbsoluteDirectoryPath(storePath, new FilePathSettings());
            }

            return provider.CreateCertificateStore(new CertificateStoreSettings() { StorePath = storePath, NoPrivateKeys = noPrivateKeys });
        }

        /// <summary>
        /// Reads a certificate from its DER encoding (or a PKCS#12 file if it holds the private key).
        /// </summary>
        public static ICertificate LoadCertificate(byte[] data, bool withPrivateKey)
        {
            X509Certificate2 certificate = withPrivateKey ? new X509Certificate2(data, String.Empty, X509KeyStorageFlags.Exportable) : new X509Certificate2(data);
            return new Certificate(certificate);
        }

        public static int GetHashSize(ICertificate certificate)
        {
            return new Certificate(certificate.InternalCertificate).HashSize;
        }

        public static int GetPublicKeySize(ICertificate certificate)
        {
            return new Certificate(certificate.InternalCertificate).PublicKeySize;
        }

        private static string Normalize(string domain)
        {
            if (domain == null)
            {
                return null;
            }

            if (domain == "127.0.0.1" || domain == "::1" || domain == "[::1]")
            {
                return "localhost";
            }

            return domain;
        }
    }
    #endregion
}
