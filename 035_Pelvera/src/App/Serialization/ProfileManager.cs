/*
 * Keeps named profiles as generic entries in the Windows credential store. Each entry is marked by
 * a fixed description and holds a password encrypted by CredentialCipher with the class's constant
 * key parameters. ProfileExists decides what counts as a profile, AddProfile and UpdateProfile
 * encrypt and write, GetNetworkCredential reads and decrypts, and ListProfiles enumerates. A
 * process-wide dictionary keeps plaintext passwords from CacheProfile until SaveProfile writes
 * them through AddProfile or UpdateProfile. Failures are logged and become false, an empty result
 * or default credentials instead of exceptions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Pelvera.Windows.Management;
using System.Security;
using System.Runtime.InteropServices;
using CryptoHelpers;
using Diagnostics;

namespace App.Serialization
{
    public class ProfileManager
    {
        /// <summary>
        /// Every Encrypt and Decrypt call here uses these values, so entries already stored can
        /// only be read back while they stay the same.
        /// </summary>
        private const string PassPhrase = "CHANGE_ME_PASSPHRASE";
        private const string SaltValue = "CHANGE_ME_SALT";
        private const int Iterations = 1000;
        private const string InitVector = "CHANGE_ME_IV_16B";
        private const int KeySize = 256;
        /// <summary>
        /// Written as the description on save and compared case-insensitively, which separates
        /// these entries from other generic credentials.
        /// </summary>
        private const string ProfileDescription = "Pelvera Stored Profile";

        /// <summary>
        /// Static and shared by all callers; it holds plaintext passwords keyed by profile name,
        /// and nothing here ever removes an entry.
        /// </summary>
        private static Dictionary<string, string> cachedProfiles = new Dictionary<string, string>();

        public static ICredentials GetNetworkCredential(string profileName)
        {
            // Returned unchanged when the name is not a profile or when any step below fails.
            ICredentials credentials = CredentialCache.DefaultCredentials;
            StoredCredential stored = null;

            if (ProfileExists(profileName))
            {
                try
                {
                    stored = new StoredCredential(profileName, StoredCredentialType.Generic);
                    stored.Load();
                    string pwd;
                    // The SecureString is copied to an unmanaged BSTR to get a managed string, and
                    // the finally frees that BSTR even if decryption throws.
                    IntPtr unmanagedString = Marshal.SecureStringToBSTR(stored.Password);
                    try
                    {
                        pwd = Marshal.PtrToStringBSTR(unmanagedString);
                        pwd = CredentialCipher.Decrypt(pwd, PassPhrase, SaltValue, Iterations, InitVector, KeySize);
                    }
                    finally
                    {
                        Marshal.FreeBSTR(unmanagedString);
                    }
                    string unm = stored.UserName;
                    string userName = string.Empty;
                    string domain = string.Empty;
                    // SplitUserName fills userName and domain from the stored user name; an empty
                    // domain selects the two-argument constructor.
                    AppPaths.SplitUserName(unm, ref userName, ref domain);
                    if (string.IsNullOrEmpty(domain))
                    {
                        credentials = new NetworkCredential(userName, pwd);
                    }
                    else
                    {
                        credentials = new NetworkCredential(userName, pwd, domain);
                    }
                }
                catch (Exception ex)
                {
                    LogManager.GetInstance().WriteToLog("ProfileManagerBase", "GetNetworkCredential", new object[] { profileName, ex.Message });
                }
                finally
                {
                    if (stored != null)
                    {
                        stored.Dispose();
                        stored = null;
                    }
                }
            }
            return credentials;
        }

        public static bool ProfileExists(string profileName)
        {
            bool flag = false;
            // Existence alone is not enough: the entry must also carry ProfileDescription, so a
            // generic credential of the same name created elsewhere gives false.
            if (StoredCredential.Exists(profileName, StoredCredentialType.Generic))
            {
                StoredCredential stored = null;
                try
                {
                    stored = new StoredCredential(profileName, StoredCredentialType.Generic);
                    stored.Load();
                    flag = string.Equals(stored.Description, ProfileDescription, StringComparison.InvariantCultureIgnoreCase);
                }
                catch (Exception ex)
                {
                    LogManager.GetInstance().WriteToLog("ProfileManagerBase", "IsProfileExists", new object[] { profileName, ex.Message });
                }
                finally
                {
                    if (stored != null)
                    {
                        stored.Dispose();
                        stored = null;
                    }
                }
            }
            return flag;
        }

        public static bool AddProfile(string profileName, string password)
        {
            SecureString sec = null;
            StoredCredential stored = null;
            bool return_value = false;
            try
            {
                // Checks plain existence, not ProfileExists, so any generic credential with this
                // name, whether a profile or not, makes the method return false without writing.
                if (!StoredCredential.Exists(profileName, StoredCredentialType.Generic))
                {
                    sec = new SecureString();
                    // The stored password is the cipher text, copied char by char into the
                    // SecureString, and the profile name is also used as the user name.
                    password = CredentialCipher.Encrypt(password, PassPhrase, SaltValue, Iterations, InitVector, KeySize);
                    foreach (char c in password)
                        sec.AppendChar(c);
                    stored = new StoredCredential(profileName,
                    StoredCredentialType.Generic,
                    profileName,
                    sec,
                    StoredCredentialPersistence.Enterprise, ProfileDescription);
                    stored.Save();
                    return_value = true;
                }
            }
            catch (Exception ex)
            {
                // A failure is logged and gives false, and the finally disposes both the
                // credential and the SecureString either way.
                return_value = false;
                LogManager.GetInstance().WriteToLog("ProfileManagerBase", "AddProfile", new object[] { profileName, ex.Message });
            }
            finally
            {
                if (stored != null)
                {
                    stored.Dispose();
                    stored = null;
                }
                if (sec != null)
                {
                    sec.Dispose();
                    sec = null;
                }
            }
            return return_value;
        }

        public static bool UpdateProfile(string profileName, string password)
        {
            SecureString sec = null;
            StoredCredential stored = null;
            bool return_value = false;
            // Only entries that pass ProfileExists are updated. The loaded entry keeps its user
            // name and description, and only its password is replaced.
            if (ProfileExists(profileName))
            {
                try
                {
                    stored = new StoredCredential(profileName, StoredCredentialType.Generic);
                    stored.Load();
                    sec = new SecureString();
                    password = CredentialCipher.Encrypt(password, PassPhrase, SaltValue, Iterations, InitVector, KeySize);
                    foreach (char c in password)
                        sec.AppendChar(c);
                    stored.Password = sec;
                    stored.Save();
                    return_value = true;
                }
                catch (Exception ex)
                {
                    return_value = false;
                    LogManager.GetInstance().WriteToLog("ProfileManagerBase", "UpdateProfile", new object[] { profileName, ex.Message });
                }
                finally
                {
                    if (stored != null)
                    {
                        stored.Dispose();
                        stored = null;
                    }
                    if (sec != null)
                    {
                        sec.Dispose();
                        sec = null;
                    }
                }
            }
            return return_value;
        }

        public static string EncryptValue(string value)
        {
            try
            {
                value = CredentialCipher.Encrypt(value, PassPhrase, SaltValue, Iterations, InitVector, KeySize);
                return value;
            }
            catch (Exception er0)
            {
                // On any cipher failure the error is logged and an empty string is returned
                // instead of throwing.
                LogManager.GetInstance().WriteToLog("ProfileManagerBase", "UpdateProfile", er0.Message);
                return string.Empty;
            }
        }

        #region ProfileManager Members

        public static void CacheProfile(string profileName, string password)
        {
            // The first password wins: CacheProfile("a","x") followed by CacheProfile("a","y")
            // keeps "x". A null name throws from ContainsKey.
            if (!cachedProfiles.ContainsKey(profileName))
            {
                cachedProfiles.Add(profileName, password);
            }
        }

        public static bool SaveProfile(string profileName)
        {
            // Names that are not cached give false, and the cache entry stays after saving. If the
            // store holds a non-profile credential with this name, ProfileExists is false and
            // AddProfile finds the name taken, so the result is false.
            if (cachedProfiles.ContainsKey(profileName))
            {
                if (ProfileExists(profileName))
                {
                    return UpdateProfile(profileName, cachedProfiles[profileName]);
                }
                else
                {
                    return AddProfile(profileName, cachedProfiles[profileName]);
                }
            }
            return false;
        }

        public static bool HasCachedProfile(string profileName)
        {
            return cachedProfiles.ContainsKey(profileName);
        }

        public static string[] ListProfiles(bool includeCached = false)
        {
            List<string> lst = new List<string>();
            try
            {
                // Enumerates the store with the filter "*" and keeps only generic entries whose
                // description matches ProfileDescription, using each target name as the profile
                // name.
                using (StoredCredentialCache cache = new StoredCredentialCache("*"))
                {
                    foreach (StoredCredential credential in cache)
                    {
                        if (credential.Type == StoredCredentialType.Generic)
                        {
                            if (string.Equals(credential.Description, ProfileDescription, StringComparison.InvariantCultureIgnoreCase))
                            {
                                lst.Add(credential.TargetName);
                            }
                        }
                    }
                }
                // Cached names come after the stored ones, skipping blank names and any already
                // listed.
                if (includeCached)
                {
                    foreach (string con in cachedProfiles.Keys)
                    {
                        if (!string.IsNullOrWhiteSpace(con))
                        {
                            if (!lst.Contains(con))
                            {
                                lst.Add(con);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // After a logged failure, the names gathered up to that point are still returned.
                LogManager.GetInstance().WriteToLog("ProfileManagerBase", "GetProfiles", ex.Message);
            }
            lst.TrimExcess();
            return lst.ToArray();
        }

        #endregion
    }
}
