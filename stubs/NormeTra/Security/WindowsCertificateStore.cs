// Stand-in for the missing NormeTra UA SDK: the system certificate stores that 020's certificate dialogs browse
// ("LocalMachine\My" style paths). They sit on System.Security.Cryptography.X509Certificates.X509Store, which
// Mono keeps in its own folders on Linux.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;

namespace NormeTra.UaBase
{
    /// <summary>
    /// The locations of system stores.
    /// </summary>
    public enum WindowsStoreType
    {
        LocalMachine,
        CurrentUser
    }

    /// <summary>
    /// A system certificate store.
    /// </summary>
    public class WindowsCertificateStore : ICertificateStore
    {
        public WindowsCertificateStore(WindowsStoreType storeType, string symbolicName, bool noPrivateKeys)
        {
            m_storeType = storeType;
            SymbolicName = symbolicName;
            m_noPrivateKeys = noPrivateKeys;
        }

        /// <summary>
        /// The name of the store within its location (e.g. "My").
        /// </summary>
        public string SymbolicName { get; private set; }

        public string StorePath
        {
            get { return m_storeType + "\\" + SymbolicName; }
        }

        public string StoreType
        {
            get { return "Windows"; }
        }

        /// <summary>
        /// The standard stores of a location.
        /// </summary>
        public static IEnumerable<WindowsCertificateStore> EnumerateStores(WindowsStoreType storeType, string computerName, string serviceName)
        {
            return Enum.GetNames(typeof(StoreName)).Select(name => new WindowsCertificateStore(storeType, name, true)).ToList();
        }

        /// <summary>
        /// Opens "LocalMachine\Name" or "CurrentUser\Name"; null if the path is no such path.
        /// </summary>
        public static WindowsCertificateStore Parse(string storePath, bool noPrivateKeys)
        {
            int index = (storePath != null) ? storePath.IndexOf('\\') : -1;
            WindowsStoreType storeType;

            if (index <= 0 || !Enum.TryParse(storePath.Substring(0, index), true, out storeType))
            {
                return null;
            }

            return new WindowsCertificateStore(storeType, storePath.Substring(index + 1), noPrivateKeys);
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
            Use(store =>
            {
                if (replaceExisting || store.Certificates.Find(X509FindType.FindByThumbprint, certificate.Thumbprint, false).Count == 0)
                {
                    store.Add(includePrivateKey ? certificate.InternalCertificate : new X509Certificate2(certificate.InternalCertificate.RawData));
                }
            });
        }

        public bool Remove(string thumbprint)
        {
            bool found = false;

            Use(store =>
            {
                foreach (X509Certificate2 certificate in store.Certificates.Find(X509FindType.FindByThumbprint, thumbprint, false))
                {
                    store.Remove(certificate);
                    found = true;
                }
            });

            return found;
        }

        public IEnumerator<ICertificate> GetEnumerator()
        {
            List<ICertificate> certificates = new List<ICertificate>();

            Use(store =>
            {
                foreach (X509Certificate2 certificate in store.Certificates)
                {
                    certificates.Add(new Certificate(m_noPrivateKeys ? new X509Certificate2(certificate.RawData) : certificate, StorePath));
                }
            });

            return certificates.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public void Dispose()
        {
        }

        private void Use(Action<X509Store> action)
        {
            X509Store store = new X509Store(SymbolicName, (m_storeType == WindowsStoreType.LocalMachine) ? StoreLocation.LocalMachine : StoreLocation.CurrentUser);

            try
            {
                store.Open(OpenFlags.ReadWrite);
                action(store);
            }
            finally
            {
                store.Close();
            }
        }

        private readonly WindowsStoreType m_storeType;
        private readonly bool m_noPrivateKeys;
    }
}
