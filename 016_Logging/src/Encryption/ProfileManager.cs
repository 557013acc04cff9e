/*
 * Keeps named profiles as generic credentials in the Windows credential store, each tagged with a
 * fixed description and holding an AES-encrypted password. Most operations first call
 * IsProfileExists, which loads the credential and accepts it only if that description matches.
 * Reads load the credential, copy its secret out through a BSTR and decrypt it with AesEncryption,
 * then return it as a string, SecureString or NetworkCredential; writes encrypt before saving.
 * LazyAddProfile holds a profile in static fields until CommitLazyAdd writes it. Most failures are
 * logged through LogManager.Current and turned into a default return value.
 */
using CredentialManagement;
using Logging;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Runtime.InteropServices;
using System.Security;
using Encryption;

namespace Pelvera.DMS
{
	/// <summary>
	/// Every member is static, so the lazy-add fields are shared across the whole process.
	/// </summary>
	public class ProfileManagerBase
	{
		/// <summary>
		/// These five values go unchanged to every Encrypt and Decrypt call; changing any of them
		/// leaves passwords already saved unreadable.
		/// </summary>
		private const string PassPhrase = "<passphrase>";

		private const string SaltValue = "<salt-placeholder>";

		private const int PasswordIterations = 1000;

		/// <summary>
		/// Must encode to 16 ASCII bytes to serve as the AES IV.
		/// </summary>
		private const string InitVector = "<iv-placeholder>";

		/// <summary>
		/// In bits; the key derived from it is KeySize / 8 = 32 bytes.
		/// </summary>
		private const int KeySize = 256;

		private const string ProfileDescription = "Pelvera Stored Profile";

		/// <summary>
		/// Filled by LazyAddProfile and saved by CommitLazyAdd; GetProfiles and
		/// GetCurrentNetworkCredential read it before that happens.
		/// </summary>
		private static string currentProfileName = string.Empty;

		/// <summary>
		/// Plain password kept until CommitLazyAdd encrypts it on save.
		/// </summary>
		private static string currentPassword = string.Empty;

		/// <summary>
		/// Gets the network credential for the Profile.
		/// </summary>
		/// <param name="profileName"></param>
		/// <returns></returns>
		public static ICredentials GetNetworkCredential(string profileName)
		{
			Credential credential = null;
			// Stays the process's default credentials when the profile is missing or loading
			// fails, so this method never returns null.
			ICredentials result = CredentialCache.DefaultCredentials;
			string username = string.Empty;
			string password = string.Empty;

			if (IsProfileExists(profileName))
			{
				try
				{
					credential = new Credential(profileName);
					credential.Target = profileName;
					credential.Description = "Pelvera Stored Profile";
					credential.Type = CredentialType.Generic;
					credential.Load();

					string text2;
					// The stored secret is Base64 cipher text. It is copied out of the
					// SecureString into an unmanaged BSTR and read as a string, and the BSTR is
					// freed in finally even if Decrypt throws.
					IntPtr intPtr = Marshal.SecureStringToBSTR(credential.SecurePassword);
					try
					{
						text2 = Marshal.PtrToStringBSTR(intPtr);
						text2 = AesEncryption.Decrypt(text2, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
					}
					finally
					{
						Marshal.FreeBSTR(intPtr);
					}
					SplitUserAndDomain(credential.Username, ref username, ref password);
					SecureString securePassword = new SecureString();
					string text3 = text2;
					for (int i = 0; i < text3.Length; i++)
					{
						char c = text3[i];
						securePassword.AppendChar(c);
					}

					// An empty domain selects the constructor that sets no domain.
					if (string.IsNullOrEmpty(password))
					{
						result = new NetworkCredential(username, securePassword);
					}
					else
					{
						result = new NetworkCredential(username, securePassword, password);
					}
					// Returning inside try still runs the finally, so the credential is disposed
					// on success as well.
					return result;
				}
				catch (Exception ex)
				{
					// Any failure, including a wrong key or corrupt cipher text, is logged, and
					// the default credentials are returned.
					LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "GetNetworkCredential", new string[] { profileName, ex.Message });
				}
				finally
				{
					if (credential != null)
					{
						credential.Dispose();
						credential = null;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Gets the secured password.
		/// </summary>
		/// <param name="profileName"></param>
		/// <returns></returns>
		public static SecureString GetProfilePassword(string profileName)
		{
			Credential credential = null;
			string username = string.Empty;
			string item = string.Empty;

			// Same load-and-decrypt path as GetNetworkCredential, but it returns only the password
			// as a SecureString, or null when the profile is missing or loading fails.
			if (IsProfileExists(profileName))
			{
				try
				{
					credential = new Credential(profileName);
					credential.Target = profileName;
					credential.Description = "Pelvera Stored Profile";
					credential.Type = CredentialType.Generic;
					credential.Load();

					string text2;
					IntPtr intPtr = Marshal.SecureStringToBSTR(credential.SecurePassword);
					try
					{
						text2 = Marshal.PtrToStringBSTR(intPtr);
						text2 = AesEncryption.Decrypt(text2, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
					}
					finally
					{
						Marshal.FreeBSTR(intPtr);
					}
					SplitUserAndDomain(credential.Username, ref username, ref item);
					SecureString securePassword = new SecureString();
					string text3 = text2;
					for (int i = 0; i < text3.Length; i++)
					{
						char c = text3[i];
						securePassword.AppendChar(c);
					}
					return securePassword;
				}
				catch (Exception ex)
				{
					LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "GetNetworkCredential", new string[] { profileName, ex.Message });
				}
				finally
				{
					if (credential != null)
					{
						credential.Dispose();
						credential = null;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Gets the profile password string.
		/// </summary>
		/// <param name="profileName"></param>
		/// <returns></returns>
		public static string GetProfilePasswordString(string profileName)
		{
			// The decrypted password comes back as a plain string, or null when the profile is
			// missing or on failure; the using block disposes the credential on both paths.
			if (IsProfileExists(profileName))
			{
				try
				{
					using (Credential credential = new Credential(profileName))
					{
						credential.Target = profileName;
						credential.Description = "Pelvera Stored Profile";
						credential.Type = CredentialType.Generic;
						credential.Load();
						string text;
						IntPtr intPtr = Marshal.SecureStringToBSTR(credential.SecurePassword);
						try
						{
							text = Marshal.PtrToStringBSTR(intPtr);
							text = AesEncryption.Decrypt(text, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
						}
						finally
						{
							Marshal.FreeBSTR(intPtr);
						}
						return text;
					}
				}
				catch (Exception ex)
				{
					LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "GetProfilePasswordString", new string[] { profileName, ex.Message });
				}
			}
			return null;
		}

		/// <summary>
		/// Checks whether profile is already exists or not.
		/// </summary>
		/// <param name="profileName"></param>
		/// <returns></returns>
		public static bool IsProfileExists(string profileName)
		{
			bool result = false;
			// Exists is checked first, so a target that is not stored is never loaded; Load then
			// reads the stored description for comparison.
			Credential credential = new Credential(profileName)
			{
				Description = "Pelvera Stored Profile",
				Target = profileName,
				Type = CredentialType.Generic
			};
			if (credential.Exists())
			{
				Credential credential2 = null;
				try
				{
					credential2 = new Credential(profileName);
					credential2.Description = "Pelvera Stored Profile";
					credential2.Type = CredentialType.Generic;
					credential2.Target = profileName;
					credential2.Load();
					// Only credentials carrying the stored-profile description count, compared
					// case-insensitively. A credential with this target but another description
					// gives false, and so does a failed load.
					result = string.Equals(credential2.Description, "Pelvera Stored Profile", StringComparison.InvariantCultureIgnoreCase);
				}
				catch (Exception ex)
				{
					LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "IsProfileExists", new string[] { profileName, ex.Message });
				}
				finally
				{
					if (credential2 != null)
					{
						credential2.Dispose();
						credential2 = null;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Returns the targets of all generic credentials carrying the stored-profile description,
		/// in the order CredentialSet.Load yields them.
		/// </summary>
		public static string[] GetProfiles(bool sortAsListed = false)
		{
			List<string> list = new List<string>();
			try
			{
				using (CredentialSet credentialSet = new CredentialSet())
				{
					foreach (Credential item in from x in credentialSet.Load()
					where string.Equals(x.Description, "Pelvera Stored Profile", StringComparison.InvariantCultureIgnoreCase) && x.Type == CredentialType.Generic
					select x)
					{
						list.Add(item.Target);
					}
				}
				// With sortAsListed, a pending lazy profile that is not saved yet is appended
				// last. For example, a store holding A and B plus LazyAddProfile("C") gives [A, B,
				// C].
				if (sortAsListed && !string.IsNullOrWhiteSpace(currentProfileName) && !list.Contains(currentProfileName))
				{
					list.Add(currentProfileName);
				}
			}
			catch (Exception ex)
			{
				// The list lives outside the try, so targets collected before a failure are still
				// returned.
				LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "GetProfiles", new string[] { ex.Message });
			}
			list.TrimExcess();
			return list.ToArray();
		}

		/// <summary>
		/// Adds the given profile into windows credential store under current user.
		/// </summary>
		/// <param name="profileName"></param>
		/// <param name="password"></param>
		/// <returns></returns>
		public static bool AddProfile(string profileName, string password)
		{
			SecureString secureString = null;
			Credential credential = null;
			bool result = false;
			try
			{
				Credential credential2 = new Credential(profileName)
				{
					Type = CredentialType.Generic,
					Description = "Pelvera Stored Profile",
					Target = profileName
				};
				// A target that already exists is not overwritten and the method returns false;
				// CommitLazyAdd sends existing profiles to UpdateProfile instead.
				if (!credential2.Exists())
				{
					secureString = new SecureString();
					// The password is replaced by its Base64 cipher text, so the saved secret is
					// the encrypted form every reader decrypts.
					password = AesEncryption.Encrypt(password, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
					string text = password;
					for (int i = 0; i < text.Length; i++)
					{
						char c = text[i];
						secureString.AppendChar(c);
					}
					// Target and user name are both the profile name, which is the user name the
					// readers later split with SplitUserAndDomain.
					credential = new Credential(profileName, password, profileName, CredentialType.Generic);
					credential.Description = "Pelvera Stored Profile";
					// LocalComputer persistence keeps the credential on this machine across logon
					// sessions.
					credential.PersistanceType = PersistanceType.LocalComputer;
					credential.Save();
					result = true;
				}
			}
			catch (Exception ex)
			{
				result = false;
				LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "AddProfile", new string[] { profileName, ex.Message });
			}
			finally
			{
				if (credential != null)
				{
					credential.Dispose();
					credential = null;
				}
				if (secureString != null)
				{
					secureString.Dispose();
					secureString = null;
				}
			}
			return result;
		}

		/// <summary>
		/// Updates an existing profile within windows credential store under current user.
		/// </summary>
		/// <param name="profileName"></param>
		/// <param name="password"></param>
		/// <returns></returns>
		internal static bool UpdateProfile(string profileName, string password)
		{
			SecureString secureString = null;
			Credential credential = null;
			bool result = false;
			if (IsProfileExists(profileName))
			{
				try
				{
					credential = new Credential(profileName);
					credential.Target = profileName;
					credential.Type = CredentialType.Generic;
					// The credential is loaded before its password is replaced, so its other
					// stored fields are present when Save writes it back.
					credential.Load();
					secureString = new SecureString();
					password = AesEncryption.Encrypt(password, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
					string text = password;
					for (int i = 0; i < text.Length; i++)
					{
						char c = text[i];
						secureString.AppendChar(c);
					}
					// Receives the cipher text, matching what AddProfile saves.
					credential.SecurePassword = secureString;
					credential.Save();
					result = true;
				}
				catch (Exception ex)
				{
					result = false;
					LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "UpdateProfile", new string[] { profileName, ex.Message });
				}
				finally
				{
					if (credential != null)
					{
						credential.Dispose();
						credential = null;
					}
					if (secureString != null)
					{
						secureString.Dispose();
						secureString = null;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Removes the given Profile from windows credential store.
		/// </summary>
		/// <param name="profileName"></param>
		/// <returns></returns>
		public static bool RemoveProfile(string profileName)
		{
			bool result = false;
			try
			{
				// Only credentials that pass the description check are deleted; anything else
				// returns false.
				if (IsProfileExists(profileName))
				{
					Credential credential = new Credential(profileName)
					{
						Type = CredentialType.Generic,
						Target = profileName
					};
					credential.Load();
					credential.Delete();
					result = true;
				}
			}
			catch (Exception ex)
			{
				result = false;
				LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "AddProfile", new string[] { profileName, ex.Message });
			}
			return result;
		}

		/// <summary>
		/// Returns the decrypted password, or an empty string rather than null when the profile is
		/// missing or loading fails.
		/// </summary>
		internal static string GetPassword(string profileName)
		{
			Credential credential = null;
			string result = string.Empty;
			string username = string.Empty;
			string password = string.Empty;
			if (IsProfileExists(profileName))
			{
				try
				{
					credential = new Credential(profileName);
					credential.Target = profileName;
					credential.Type = CredentialType.Generic;
					credential.Load();
					string text2;
					IntPtr intPtr = Marshal.SecureStringToBSTR(credential.SecurePassword);
					try
					{
						text2 = Marshal.PtrToStringBSTR(intPtr);
						text2 = AesEncryption.Decrypt(text2, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize);
					}
					finally
					{
						Marshal.FreeBSTR(intPtr);
					}
					SplitUserAndDomain(credential.Username, ref username, ref password);
					result = text2;
				}
				catch (Exception ex)
				{
					LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "GetNetworkCredential", new string[] { profileName, ex.Message });
				}
				finally
				{
					if (credential != null)
					{
						credential.Dispose();
						credential = null;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Gets the user and domain name for the given credential.
		/// </summary>
		/// <param name="user"></param>
		/// <param name="userName"></param>
		/// <param name="domainName"></param>
		/// <returns></returns>
		public static bool SplitUserAndDomain(string user, ref string userName, ref string domainName)
		{
			bool result = true;
			try
			{
				// A null user makes Trim throw; the exception is caught and logged, false is
				// returned and both ref values keep their incoming content.
				user = user.Trim();
				domainName = Environment.UserDomainName;
				userName = Environment.UserName;
				if (user.Contains("\\") && !user.EndsWith("\\") && !user.StartsWith("\\"))
				{
					domainName = user.Substring(0, user.IndexOf("\\"));
					userName = user.Substring(user.IndexOf("\\") + 1);
					return result;
				}
				domainName = string.Empty;
				userName = user;
				return result;
			}
			catch (Exception ex)
			{
				result = false;
				LogManager.Current.WriteError(Guid.Empty, "ProfileManagerBase", "GetUserAndDomainName", new string[] { ex.Message });
				return result;
			}
		}

		/// <summary>
		/// Records the name and password in memory only; nothing reaches the store until
		/// CommitLazyAdd.
		/// </summary>
		internal static void LazyAddProfile(string profileName, string password)
		{
			currentProfileName = profileName;
			currentPassword = password;
		}

		internal static bool CommitLazyAdd()
		{
			// Updates when a matching profile exists and adds otherwise. If the target is stored
			// under another description, AddProfile finds it exists and returns false.
			return IsProfileExists(currentProfileName) ? UpdateProfile(currentProfileName, currentPassword) : AddProfile(currentProfileName, currentPassword);
		}

		internal static string LazyUserName => currentProfileName;

		/// <summary>
		/// Builds credentials from the pending in-memory profile without reading the store; a name
		/// with no usable backslash becomes the user name with no domain.
		/// </summary>
		internal static ICredentials GetCurrentNetworkCredential()
		{
			string username = string.Empty;
			string empty = string.Empty;
			SplitUserAndDomain(currentProfileName, ref username, ref empty);
			if (string.IsNullOrEmpty(empty))
			{
				return new NetworkCredential(currentProfileName, currentPassword);
			}
			return new NetworkCredential(username, currentPassword, empty);
		}
	}
}
