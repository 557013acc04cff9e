// Stand-in for the CredentialManagement package's Credential class: the Windows Credential Manager is an
// OS service that is not here. Credentials are kept in a file (see CredentialStore); called members only.
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace CredentialManagement
{
	public enum CredentialType
	{
		Generic = 1
	}

	public enum PersistanceType
	{
		LocalComputer = 2
	}

	/// <summary>
	/// One stored credential, addressed by its Target.
	/// </summary>
	public class Credential : IDisposable
	{
		private string password;

		public Credential(string username)
		{
			Type = CredentialType.Generic;
			PersistanceType = PersistanceType.LocalComputer;
			Username = username;
		}

		public Credential(string username, string password, string target, CredentialType type) : this(username)
		{
			this.password = password;
			Target = target;
			Type = type;
		}

		public string Username { get; set; }

		public string Target { get; set; }

		public string Description { get; set; }

		public CredentialType Type { get; set; }

		public PersistanceType PersistanceType { get; set; }

		internal string Password => password;

		public SecureString SecurePassword
		{
			get
			{
				SecureString secure = new SecureString();
				foreach (char c in password ?? string.Empty)
				{
					secure.AppendChar(c);
				}
				return secure;
			}
			set
			{
				if (value == null)
				{
					password = null;
					return;
				}
				IntPtr bstr = Marshal.SecureStringToBSTR(value);
				try
				{
					password = Marshal.PtrToStringBSTR(bstr);
				}
				finally
				{
					Marshal.ZeroFreeBSTR(bstr);
				}
			}
		}

		/// <summary>
		/// Tells whether a credential with this Target and Type is stored.
		/// </summary>
		public bool Exists()
		{
			RequireTarget();
			return CredentialStore.Find(Target, Type) != null;
		}

		/// <summary>
		/// Fills this object from the stored credential with this Target and Type; false when none is stored.
		/// </summary>
		public bool Load()
		{
			RequireTarget();
			Credential stored = CredentialStore.Find(Target, Type);
			if (stored == null)
			{
				return false;
			}
			Username = stored.Username;
			password = stored.password;
			Description = stored.Description;
			PersistanceType = stored.PersistanceType;
			return true;
		}

		/// <summary>
		/// Writes this credential to the store, replacing one with the same Target and Type.
		/// </summary>
		public bool Save()
		{
			RequireTarget();
			CredentialStore.Save(this);
			return true;
		}

		/// <summary>
		/// Removes the credential with this Target and Type from the store.
		/// </summary>
		public bool Delete()
		{
			RequireTarget();
			return CredentialStore.Delete(Target, Type);
		}

		public void Dispose()
		{
			password = null;
		}

		internal static Credential FromStore(string target, CredentialType type, string username, string password, string description, PersistanceType persistance)
		{
			return new Credential(username, password, target, type)
			{
				Description = description,
				PersistanceType = persistance
			};
		}

		private void RequireTarget()
		{
			if (string.IsNullOrEmpty(Target))
			{
				throw new InvalidOperationException("Target must be specified.");
			}
		}
	}
}
