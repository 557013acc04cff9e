/*
 * Abstract base that stores a server connection's site URL, list name, user name, credentials and
 * authentication mode, all passed in at construction, for subclasses to use.
 */
using System.Net;
using Pelvera.SharePoint.Core;
using SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode;

namespace ExportTasks
{
	public abstract partial class ServerConnectionBase
	{
		internal ServerConnectionBase(string siteUrl, string listName, string userName, ICredentials credentials, SPAuthenticationMode authenticationMode)
		{
			this.SiteUrl = siteUrl;
			this.ListName = listName;
			this.UserName = userName;
			this.Credentials = credentials;
			this.AuthenticationMode = authenticationMode;
		}

		protected internal string SiteUrl;

		protected internal string ListName;

		/// <summary>
		/// Static, so a single value is shared across all subclasses and instances.
		/// </summary>
		protected static string DefaultLibraryName;

		protected string UserName;

		protected ICredentials Credentials;

		protected SPAuthenticationMode AuthenticationMode;
	}
}
