using System.IO;
using System.Security.Cryptography;
using Microsoft.Identity.Client;
using Mileria.IndustrialCloud.Environments;

namespace Mileria.IndustrialCloud.Library.Entities
{
    /// <summary>
    /// Keeps the token cache of the sign-in in a file beside the settings, so that a later run
    /// signs in silently. The file is protected for the current Windows user.
    /// </summary>
    internal static class TokenCacheHelper
    {
        private static readonly object FileLock = new object();

        /// <summary>
        /// The cache file; LoginService deletes it when another user signed in.
        /// </summary>
        internal static string CacheFilePath => Path.Combine(FilePathCollection.GetInstance().DataStorePath, "msalcache.bin3");

        internal static void EnableSerialization(ITokenCache tokenCache)
        {
            tokenCache.SetBeforeAccess(BeforeAccessNotification);
            tokenCache.SetAfterAccess(AfterAccessNotification);
        }

        private static void BeforeAccessNotification(TokenCacheNotificationArgs args)
        {
            lock (FileLock)
            {
                args.TokenCache.DeserializeMsalV3(File.Exists(CacheFilePath)
                    ? ProtectedData.Unprotect(File.ReadAllBytes(CacheFilePath), null, DataProtectionScope.CurrentUser)
                    : null);
            }
        }

        private static void AfterAccessNotification(TokenCacheNotificationArgs args)
        {
            if (args.HasStateChanged)
            {
                lock (FileLock)
                {
                    File.WriteAllBytes(CacheFilePath, ProtectedData.Protect(args.TokenCache.SerializeMsalV3(), null, DataProtectionScope.CurrentUser));
                }
            }
        }
    }
}
