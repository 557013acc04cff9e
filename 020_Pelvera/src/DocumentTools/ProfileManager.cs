/*
 * Keeps named profiles as generic stored credentials: the password field holds an AES-encrypted
 * secret, and the description is set to a fixed marker string. That marker is how this code tells
 * its own entries apart from other generic credentials. AddProfile and UpdateProfile encrypt the
 * secret with the shared key constants before saving, and GetNetworkCredential loads and decrypts
 * it to build a NetworkCredential. A process-wide active profile name and secret live in static
 * fields set by SetCurrentProfile; SaveCurrentProfile persists them through update or add, and
 * GetProfiles can append the active name to its listing. Failures are logged and become false, a
 * partial list or default credentials rather than exceptions.
 */
using System;
using System.Collections.Generic;
using System.Security;
using System.Net;

using Pelvera.Windows.Management;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

namespace DocumentTools
{
    /// <summary>
    /// A Class For Managing Secure Profiles
    /// </summary>
    public class ProfileManager
    {
        #region Private Members

        /// <summary>
        /// The passphrase, salt, iteration count, init vector and key size are passed together to
        /// both AesEncrypt and AesDecrypt, so changing any one of them means secrets saved earlier
        /// no longer decrypt in GetNetworkCredential.
        /// </summary>
        private const string PassPhrase = "PASSPHRASE_PLACEHOLDER";
        private const string SaltValue = "SALT_PLACEHOLDER";
        private const int PasswordIterations = 1000;
        private const string InitVector = "IV16_PLACEHOLDER";
        private const int KeySize = 256;
        /// <summary>
        /// Written as the description of every credential saved by AddProfile; IsProfileExists and
        /// GetProfiles compare against it ignoring case, so credentials with any other description
        /// are not treated as profiles.
        /// </summary>
        private const string ProfileDescription = "Pelvera Stored Profile";
        /// <summary>
        /// Static state shared across the process; both stay empty until SetCurrentProfile is
        /// called and are read by GetProfiles and SaveCurrentProfile.
        /// </summary>
        private static string _activeProfileName = string.Empty;
        private static string _activeProfileSecret = string.Empty;
        #endregion

        #region Public Properties

        /// <summary>
        /// Gets The Profile That Is Used.
        /// </summary>
        public static string CurrentProfile { get { return _activeProfileName; } }
        #endregion

        #region Public Methods

        /// <summary>
        /// Returns The Network Credential For The Specified Profile Name.
        /// </summary>
        /// <param name="profileName">Profile Name For Which Credential Should Return.</param>
        /// <returns>ICredentails</returns>
        public static ICredentials GetNetworkCredential(string profileName)
        {
            StoredCredential storedCredential = null;
            // Default result: if the profile is not found, or any step below throws, the caller
            // gets the process's default credentials.
            ICredentials credentials = CredentialCache.DefaultCredentials;

            // IsProfileExists loads the credential once to check its description, and it is loaded
            // a second time below to read the password and user name.
            if (IsProfileExists(profileName))
            {
                try
                {
                    storedCredential = new StoredCredential(profileName, StoredCredentialType.Generic);
                    storedCredential.Load();

                    // The stored password is a SecureString holding the encrypted text; it is
                    // copied to an unmanaged BSTR so it can be read as a string, and the finally
                    // block frees that BSTR even when decryption throws.
                    IntPtr pa = System.Runtime.InteropServices.Marshal.SecureStringToBSTR(storedCredential.Password);
                    string decyptedPwd;
                    try
                    {
                        decyptedPwd = System.Runtime.InteropServices.Marshal.PtrToStringBSTR(pa);
                        decyptedPwd = Cryptographer.AesDecrypt(decyptedPwd, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
                    }
                    finally
                    {
                        System.Runtime.InteropServices.Marshal.FreeBSTR(pa);
                    }

                    string userName = storedCredential.UserName;

                    string password = string.Empty;
                    string domainName = string.Empty;

                    // SplitUserName fills the two ref strings from the stored user name; the first
                    // becomes the user name and the second the domain of the NetworkCredential.
                    // When it returns false, the default credentials are kept.
                    if (AppStorage.SplitUserName(userName, ref password, ref domainName))
                    {
                        credentials = new NetworkCredential(password, decyptedPwd, domainName);
                    }
                    else
                    {
                        credentials = CredentialCache.DefaultCredentials;
                    }
                }
                catch (Exception ex)
                {
                    // The exception is logged with the profile name and its message, and the
                    // default credentials assigned at the start are returned.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "GetNetworkCredential", new object[] { profileName, ex.Message });
                }
                finally
                {
                    if (storedCredential != null)
                    {
                        storedCredential.Dispose();
                        storedCredential = null;
                    }
                }
            }
            return credentials;
        }

        /// <summary>
        /// Returns True If The Specified Profile Name Has Been Used By Pelvera or Not.
        /// </summary>
        /// <param name="profileName">Profile Name.</param>
        /// <returns>Boolean</returns>
        public static bool IsProfileExists(string profileName)
        {
            bool exists = false;

            // Exists only confirms that a generic credential with this target name is present; the
            // description check below decides whether it counts as a profile.
            if (StoredCredential.Exists(profileName, StoredCredentialType.Generic))
            {
                StoredCredential storedCredential = null;

                try
                {
                    storedCredential = new StoredCredential(profileName, StoredCredentialType.Generic);
                    storedCredential.Load();
                    // A credential with the same name but a different description, for example one
                    // created by another program, yields false.
                    exists = string.Equals(storedCredential.Description, ProfileDescription, StringComparison.InvariantCultureIgnoreCase);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "IsProfileExists", new object[] { profileName, ex.Message });
                }
                finally
                {
                    if (storedCredential != null)
                    {
                        storedCredential.Dispose();
                        storedCredential = null;
                    }
                }
            }
            return exists;
        }

        /// <summary>
        /// Returns List Of Profiles (Exists In ConfigMgr and Used by this tool).
        /// </summary>
        /// <returns>List Of Profile Names.</returns>
        public static string[] GetProfiles(bool considerActiveProfile = false)
        {
            List<string> profiles = new List<string>();

            try
            {
                // The "*" filter enumerates stored credentials, and only generic ones carrying
                // ProfileDescription are kept, by target name.
                using (StoredCredentialCache storedCredentialCache = new StoredCredentialCache("*"))
                {
                    foreach (StoredCredential storedCredential in storedCredentialCache)
                    {
                        if ((storedCredential.Type == StoredCredentialType.Generic) &&
                            string.Equals(storedCredential.Description, ProfileDescription, StringComparison.InvariantCultureIgnoreCase))
                        {
                            profiles.Add(storedCredential.TargetName);
                        }
                    }
                }

                // The active name is added only when the caller asks for it, when it is non-blank,
                // and when the store did not already list it. This way, an unsaved active profile
                // still appears exactly once.
                if ((!string.IsNullOrWhiteSpace(_activeProfileName)) && considerActiveProfile && (!profiles.Contains(_activeProfileName)))
                {
                    profiles.Add(_activeProfileName);
                }
            }
            catch (Exception ex)
            {
                // On failure, names collected before the exception are still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "GetProfiles", ex.Message);
            }

            profiles.TrimExcess();

            return profiles.ToArray();
        }

        /// <summary>
        /// Adds A Profile With Specified Name And Secret (Encrypt) In Secure Place.
        /// </summary>
        /// <param name="profileName">Unique Name For The Profile.</param>
        /// <param name="profileSecret">Secreat For The Profile.</param>
        /// <returns>Boolean.</returns>
        public static bool AddProfile(string profileName, string profileSecret)
        {
            SecureString ss = null;
            StoredCredential storedCredential = null;
            bool added = false;

            try
            {
                // Any generic credential with this name, even one without the profile description,
                // blocks the add and false is returned; existing profiles go through UpdateProfile
                // instead.
                if (!StoredCredential.Exists(profileName, StoredCredentialType.Generic))
                {
                    ss = new SecureString();
                    // The encrypted text, not the plain secret, is copied character by character
                    // into the SecureString saved as the password. The profile name is used as
                    // both target name and user name.
                    profileSecret = Cryptographer.AesEncrypt(profileSecret, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
                    for (int i = 0; i < profileSecret.Length; i++)
                    {
                        ss.AppendChar(profileSecret[i]);
                    }
                    storedCredential = new StoredCredential(profileName, StoredCredentialType.Generic, profileName, ss, StoredCredentialPersistence.Enterprise, ProfileDescription);
                    storedCredential.Save();
                    added = true;
                }
            }
            catch (Exception ex)
            {
                added = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "AddProfile", new object[] { profileName, ex.Message });
            }
            finally
            {
                // Both the credential and the SecureString are disposed whether the save succeeded
                // or threw.
                if (storedCredential != null)
                {
                    storedCredential.Dispose();
                    storedCredential = null;
                }
                if (ss != null)
                {
                    ss.Dispose();
                    ss = null;
                }
            }
            return added;
        }

        /// <summary>
        /// Updates A Existing Profile In Secure Place.
        /// </summary>
        /// <param name="profileName">A Unique Profile Name.</param>
        /// <param name="profileSecret">A Profile Secret For The Specified Profile.</param>
        /// <returns>Boolean.</returns>
        public static bool UpdateProfile(string profileName, string profileSecret)
        {
            SecureString ss = null;
            StoredCredential storedCredential = null;
            bool updated = false;

            // Only credentials that pass the description check are updated; otherwise the store is
            // not touched and false is returned.
            if (IsProfileExists(profileName))
            {
                try
                {
                    storedCredential = new StoredCredential(profileName, StoredCredentialType.Generic);
                    storedCredential.Load();
                    ss = new SecureString();
                    profileSecret = Cryptographer.AesEncrypt(profileSecret, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
                    for (int i = 0; i < profileSecret.Length; i++)
                    {
                        ss.AppendChar(profileSecret[i]);
                    }
                    // Only the password is replaced; the user name, description and other fields
                    // are saved back as they were loaded.
                    storedCredential.Password = ss;
                    storedCredential.Save();
                    updated = true;
                }
                catch (Exception ex)
                {
                    updated = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerBase", "UpdateProfile", new object[] { profileName, ex.Message });
                }
                finally
                {
                    if (storedCredential != null)
                    {
                        storedCredential.Dispose();
                        storedCredential = null;
                    }
                    if (ss != null)
                    {
                        ss.Dispose();
                        ss = null;
                    }
                }
            }
            return updated;
        }

        /// <summary>
        /// Sets The Specified Profile To Use For Authentication.
        /// </summary>
        /// <param name="profileName">A Unique Profile Name.</param>
        /// <param name="profileSecret">Secret For The Profile.</param>
        public static void SetCurrentProfile(string profileName, string profileSecret)
        {
            // Only keeps the values in memory; nothing reaches the store until SaveCurrentProfile
            // is called.
            _activeProfileName = profileName;
            _activeProfileSecret = profileSecret;
        }


        /// <summary>
        /// Saves The Specifies Profile In Secure Place For Futher Use.
        /// </summary>
        /// <returns>Boolean.</returns>
        public static bool SaveCurrentProfile()
        {
            // Chooses update for an existing profile and add otherwise; if no active profile was
            // set, the empty name is passed to AddProfile.
            if (IsProfileExists(_activeProfileName))
            {
                return UpdateProfile(_activeProfileName, _activeProfileSecret);
            }
            else
            {
                return AddProfile(_activeProfileName, _activeProfileSecret);
            }
        }
        #endregion
    }
}
