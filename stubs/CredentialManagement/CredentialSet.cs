// Stand-in for the CredentialManagement package's CredentialSet: lists the credentials kept in the file store.
using System;
using System.Collections.Generic;

namespace CredentialManagement
{
	public class CredentialSet : List<Credential>, IDisposable
	{
		/// <summary>
		/// Loads every stored credential.
		/// </summary>
		public CredentialSet Load()
		{
			Clear();
			AddRange(CredentialStore.All());
			return this;
		}

		public void Dispose()
		{
			foreach (Credential credential in this)
			{
				credential.Dispose();
			}
			Clear();
		}

	}
}
