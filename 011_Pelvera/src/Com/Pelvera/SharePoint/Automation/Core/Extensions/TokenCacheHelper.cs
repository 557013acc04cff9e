/*
 * Keeps an MSAL token cache in a file next to the executing assembly, encrypted with Windows DPAPI
 * for the current user. EnableSerialization attaches the two callbacks to a cache. Before each
 * access, the file, if it exists, is decrypted and merged in. After an access that changed the
 * cache, the cache is serialized, encrypted and written back.
 */
using Microsoft.Identity.Client;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;

namespace Com.Pelvera.SharePoint.Automation.Core.Extensions
{
    internal static class TokenCacheHelper
    {
        /// <summary>
        /// Path to the token cache
        /// </summary>
        public static readonly string CacheFilePath = System.Reflection.Assembly.GetExecutingAssembly().Location + ".msalcache.bin3";

        /// <summary>
        /// Shared by both callbacks so that a read and a write of the cache file in this process
        /// never overlap.
        /// </summary>
        private static readonly object FileLock = new object();

        public static void BeforeAccessNotification(TokenCacheNotificationArgs args)
        {
            lock (FileLock)
            {
                // A missing file gives null, and existing entries are kept because the cache is
                // not cleared first.
                args.TokenCache.DeserializeMsalV3(File.Exists(CacheFilePath)
                        ? ProtectedData.Unprotect(File.ReadAllBytes(CacheFilePath),
                                                  null,
                                                  DataProtectionScope.CurrentUser)
                        : null, shouldClearExistingCache: false);
            }
        }

        public static void AfterAccessNotification(TokenCacheNotificationArgs args)
        {
            // if the access operation resulted in a cache update
            if (args.HasStateChanged)
            {
                // Unchanged accesses skip the write, so reads alone never rewrite the file.
                lock (FileLock)
                {
                    // reflect changes in the persistent store
                    File.WriteAllBytes(CacheFilePath,
                                       ProtectedData.Protect(args.TokenCache.SerializeMsalV3(),
                                                             null,
                                                             DataProtectionScope.CurrentUser)
                                      );
                }
            }
        }

        internal static void EnableSerialization(ITokenCache tokenCache)
        {
            tokenCache.SetBeforeAccess(BeforeAccessNotification);
            tokenCache.SetAfterAccess(AfterAccessNotification);
        }
    }
}
