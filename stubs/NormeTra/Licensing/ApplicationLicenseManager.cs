// Stand-in for the licence server of the missing NormeTra UA SDK (ApplicationLicenseManager, LicenceManager,
// ApplicationLicense, ApplicationLicenseException). It always refuses: no licence is ever found or accepted, so
// applications run in the demo mode that 018's ApplicationInstanceBase handles. There is no key and no licence file.
using System;
using System.Reflection;

namespace NormeTra.UaBase
{
    #region ApplicationLicense Class
    /// <summary>
    /// A licence and what it allows.
    /// </summary>
    public class ApplicationLicense
    {
        /// <summary>
        /// The licence allows the client SDK.
        /// </summary>
        public bool ClientSDK { get; set; }

        /// <summary>
        /// The product URI a client licence is restricted to (empty: any).
        /// </summary>
        public string ProductUriClient { get; set; }
    }
    #endregion

    #region ApplicationLicenseException Class
    /// <summary>
    /// A licence does not allow what the application does.
    /// </summary>
    [Serializable]
    public class ApplicationLicenseException : Exception
    {
        public ApplicationLicenseException(string message) : base(message)
        {
        }
    }
    #endregion

    #region ApplicationLicenseManager Class
    /// <summary>
    /// The licences of the process. The stand-in registers none.
    /// </summary>
    public static class ApplicationLicenseManager
    {
        /// <summary>
        /// How long an application without licence runs in demo mode; then its sessions report LicenseExpired.
        /// </summary>
        public static readonly TimeSpan DemoPeriod = TimeSpan.FromHours(1);

        /// <summary>
        /// True when the demo period of the process is over (the stand-in never has a licence).
        /// </summary>
        public static bool IsDemoPeriodExpired
        {
            get { return DateTime.UtcNow - s_demoStarted > DemoPeriod; }
        }

        /// <summary>
        /// Prepares the licence manager (once per process).
        /// </summary>
        public static void Initialize()
        {
            // the stand-in keeps no licence state.
        }

        /// <summary>
        /// Offers the licence embedded in an assembly. The stand-in refuses it (or notes that there is none), so the
        /// process stays without licence.
        /// </summary>
        public static void AddProcessLicenses(Assembly assembly, string resourceName)
        {
            Initialize();

            bool embedded = assembly != null && Array.IndexOf(assembly.GetManifestResourceNames(), resourceName) >= 0;

            TraceBase<TraceStackModuleInfo>.Warning(
                embedded ? "Licence {0} refused: the licence server stand-in accepts no licence." : "No licence resource {0}: running in demo mode.",
                resourceName);
        }

        /// <summary>
        /// Finds the licence for a product; the stand-in has none (null).
        /// </summary>
        public static ApplicationLicense FindLicense(string licenseCertificate)
        {
            Initialize();
            return null;
        }

        /// <summary>
        /// Takes a free licence for a connection; the stand-in has none (null).
        /// </summary>
        public static ApplicationLicense GetAvailableLicense()
        {
            Initialize();
            return null;
        }

        private static readonly DateTime s_demoStarted = DateTime.UtcNow;
    }
    #endregion

    #region LicenceManager Class
    /// <summary>
    /// Checks the licence of an application at start.
    /// </summary>
    public static class LicenceManager
    {
        /// <summary>
        /// Checks the licence for a product. The stand-in always answers BadLicenseNotAvailable with no licence.
        /// </summary>
        public static StatusCode CheckLicense(string licenseCertificate, bool isServer, string productUri, out ApplicationLicense license)
        {
            license = ApplicationLicenseManager.FindLicense(licenseCertificate);
            return new StatusCode(StatusCodes.BadLicenseNotAvailable, "No licence for {0} ({1}).", productUri, isServer ? "server" : "client");
        }
    }
    #endregion
}
