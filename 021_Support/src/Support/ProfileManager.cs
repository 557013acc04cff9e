/*
 * Keeps named login profiles in the Windows credential store as generic credentials marked by
 * ProfileDescription. The password is AES-encrypted by Cryptographer before saving and decrypted
 * when a NetworkCredential is built. ProfileExists gates reading and updating, while AddProfile
 * writes only when no generic credential of that name exists at all. A process-wide current
 * profile and password live in static fields, set by SetCurrentProfile and written by
 * SaveCurrentProfile. Failures are logged and become false, a partial list, or the default
 * credentials.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Security;
using System.Runtime.InteropServices;

namespace Support
{
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Text;
    using Pelvera.Windows.Management;

    public class ProfileManager
    {
        /// <summary>
        /// Shared by every caller in the process. It stays empty until SetCurrentProfile, and it is
        /// read by SaveCurrentProfile, GetProfiles and CurrentProfile.
        /// </summary>
        private static string mCurrentProfile = string.Empty;

        /// <summary>
        /// Holds the password exactly as given to SetCurrentProfile; it is encrypted only when
        /// SaveCurrentProfile passes it on.
        /// </summary>
        private static string mPassword = string.Empty;

        /// <summary>
        /// These values and KeySize are passed unchanged to both AesEncrypt and AesDecrypt.
        /// Changing any of them means profiles saved earlier no longer decrypt to the same
        /// password.
        /// </summary>
        private const string PassPhrase = "<pass-phrase>";

        private const string SaltValue = "<salt-value>";

        private const int PasswordIterations = 1000;

        private const string InitVector = "<init-vector>";

        private const int KeySize = 256;

        /// <summary>
        /// Marks credentials as profiles. AddProfile writes it, and ProfileExists and GetProfiles
        /// compare it case-insensitively.
        /// </summary>
        private const string ProfileDescription
            = "Pelvera Stored Profile";


        /// <summary>
        /// Returns CredentialCache.DefaultCredentials when the profile is absent or any step fails,
        /// so a failure looks like a missing profile. Otherwise the stored secret is copied out of
        /// its SecureString through a BSTR, which is freed in finally. It is then decrypted and
        /// paired with the stored user name, split into name and domain.
        /// </summary>
        public static ICredentials GetNetworkCredential(string profileName)
        {
            StoredCredential lScProfile = null;
            ICredentials lCcProfile = CredentialCache.DefaultCredentials;
            string lzName = string.Empty;
            string lsDomain = string.Empty;
            if (ProfileExists(profileName))
            {
                try
                {
                    lScProfile = new StoredCredential(profileName, StoredCredentialType.Generic);
                    lScProfile.Load();
                    string passWord;
                    IntPtr lPassword = Marshal.SecureStringToBSTR(lScProfile.Password);
                    try
                    {
                        passWord = Marshal.PtrToStringBSTR(lPassword);
                        passWord = Cryptographer.AesDecrypt(passWord, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
                    }
                    finally
                    {
                        Marshal.FreeBSTR(lPassword);
                    }
                    string userName = lScProfile.UserName;
                    AppPaths.SplitUserName(userName, ref lzName, ref lsDomain);
                    // An empty domain selects the two-argument constructor, so no empty domain is
                    // set.
                    if (string.IsNullOrEmpty(lsDomain))
                    {
                        lCcProfile = new NetworkCredential(lzName, passWord);
                    }
                    else
                    {
                        lCcProfile = new NetworkCredential(lzName, passWord, lsDomain);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "GetNetworkCredential", profileName, ex.Message);
                }
                finally
                {
                    if (lScProfile != null)
                    {
                        lScProfile.Dispose();
                        lScProfile = null;
                    }
                }
            }
            return lCcProfile;
        }

        /// <summary>
        /// True only when a generic credential with this name exists, loads, and carries
        /// ProfileDescription. A same-named credential without that description, or a load failure,
        /// gives false.
        /// </summary>
        public static bool ProfileExists(string profileName)
        {
            bool isPresent = false;

            if (StoredCredential.Exists(profileName, StoredCredentialType.Generic))
            {
                StoredCredential lScProfile = null;
                try
                {
                    lScProfile = new StoredCredential(profileName, StoredCredentialType.Generic);
                    lScProfile.Load();
                    isPresent = String.Equals(lScProfile.Description, ProfileDescription, StringComparison.InvariantCultureIgnoreCase);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "IsProfileExists", profileName, ex.Message);
                }
                finally
                {
                    if (lScProfile != null)
                    {
                        lScProfile.Dispose();
                        lScProfile = null;
                    }
                }
            }
            return isPresent;
        }

        /// <summary>
        /// Lists target names of generic credentials that carry ProfileDescription, from a cache
        /// over all targets ("*"). If an exception occurs partway, the names gathered so far are
        /// still returned, and the result is never null.
        /// </summary>
        public static string[] GetProfiles(bool includeCurrentProfile = false)
        {
            List<string> listProfile = new List<string>();
            try
            {
                using (StoredCredentialCache loginCredentialLists = new StoredCredentialCache("*"))
                {
                    foreach (StoredCredential myItem in loginCredentialLists)
                    {
                        if (myItem.Type == StoredCredentialType.Generic && (string.Equals(myItem.Description, ProfileDescription, StringComparison.InvariantCultureIgnoreCase)))
                        {
                            listProfile.Add(myItem.TargetName);
                        }
                    }
                }
                // The current profile is added only when asked for, non-blank and not already
                // listed. Contains is case-sensitive, so "Work" and "work" would both appear.
                if (includeCurrentProfile && !string.IsNullOrWhiteSpace(mCurrentProfile))
                {
                    if (!listProfile.Contains(mCurrentProfile))
                        listProfile.Add(mCurrentProfile);
                }
            }
            catch (Exception mException)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "GetProfiles", mException.Message);
            }
            listProfile.TrimExcess();
            return listProfile.ToArray();
        }

        /// <summary>
        /// Returns false without writing when any generic credential of this name exists, even one
        /// lacking ProfileDescription. It checks StoredCredential.Exists, not ProfileExists.
        /// </summary>
        public static bool AddProfile(string profileName, string password)
        {
            SecureString passWord = null;
            StoredCredential storedCredential = null;

            bool result = false;
            try
            {
                if (!StoredCredential.Exists(profileName, StoredCredentialType.Generic))
                {
                    passWord = new SecureString();
                    // The encrypted text, not the plain password, is copied into the SecureString
                    // character by character and saved.
                    password = Cryptographer.AesEncrypt(password, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
                    foreach (char c in password)
                        passWord.AppendChar(c);
                    storedCredential = new StoredCredential(profileName, StoredCredentialType.Generic, profileName, passWord, StoredCredentialPersistence.Enterprise, ProfileDescription);
                    storedCredential.Save();
                    result = true;
                }
            }
            catch (Exception ex)
            {
                result = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "AddProfile", profileName, ex.Message);
            }
            finally
            {
                if (storedCredential != null)
                {
                    storedCredential.Dispose();
                    storedCredential = null;
                }
                if (passWord != null)
                {
                    passWord.Dispose();
                    passWord = null;
                }
            }
            return result;
        }

        /// <summary>
        /// Works only on credentials that ProfileExists accepts. The credential is loaded, only
        /// Password is replaced with the newly encrypted value, and it is saved. Returns false when
        /// the profile is absent or any step throws.
        /// </summary>
        public static bool UpdateProfile(string profileName, string password)
        {
            SecureString passWord = null;
            StoredCredential storedCredential = null;

            bool result = false;
            if (ProfileExists(profileName))
            {
                try
                {
                    storedCredential = new StoredCredential(profileName, StoredCredentialType.Generic);
                    storedCredential.Load();

                    passWord = new SecureString();
                    password = Cryptographer.AesEncrypt(password, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
                    foreach (char c in password)
                        passWord.AppendChar(c);
                    storedCredential.Password = passWord;
                    storedCredential.Save();
                    result = true;
                }
                catch (Exception ex)
                {
                    result = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "UpdateProfile", profileName, ex.Message);
                }
                finally
                {
                    if (storedCredential != null)
                    {
                        storedCredential.Dispose();
                        storedCredential = null;
                    }
                    if (passWord != null)
                    {
                        passWord.Dispose();
                        passWord = null;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Only records the values in memory; nothing reaches the credential store until
        /// SaveCurrentProfile.
        /// </summary>
        public static void SetCurrentProfile(string profileName, string password)
        {
            mCurrentProfile = profileName;
            mPassword = password;
        }

        /// <summary>
        /// Picks UpdateProfile for an existing profile and AddProfile otherwise. For example, a
        /// credential with the current name but no ProfileDescription makes ProfileExists false.
        /// AddProfile then finds the name taken, and false is returned with nothing saved.
        /// </summary>
        public static bool SaveCurrentProfile()
        {
            bool isSaved;
            if (ProfileExists(mCurrentProfile))
            {
                isSaved = UpdateProfile(mCurrentProfile, mPassword);
            }
            else
            {
                isSaved = AddProfile(mCurrentProfile, mPassword);
            }
            return isSaved;
        }

        public static string CurrentProfile
        {
            get { return mCurrentProfile; }
        }
    }
}
