// BdcFields' site (SiteContext) and column (BdcField) under the names their callers use (SharePointItem,
// RemoteDocument, BdcField), and the members they call and the first commit does not hold.
using System.Net;

namespace BdcFields
{
    public partial class SiteContext
    {
        /// <summary>The site's url (SiteUrl).</summary>
        internal string czh
        {
            get { return webUrl; }
        }

        /// <summary>The credentials the site's services are called with (Credentials).</summary>
        internal ICredentials Kvmqi
        {
            get { return credentials; }
        }

        /// <summary>The signed-in connection that prepares the site's service proxies (Context).</summary>
        internal RemoteAuthenticator WGiE2Z
        {
            get { return authenticator; }
        }

        /// <summary>Opens the sign-in session on the site's url (Settings; Initialize opens it at once).</summary>
        private void st()
        {
            authSession = authenticator.CreateSession(webUrl);
        }

        internal bool tb(string fileUrl, string comment, Pelvera.Dockit.Importing.Remoting.CheckInType checkInType)
        {
            return CheckIn(fileUrl, comment, checkInType);
        }

        internal string sw(string name, out string userId)
        {
            return ResolveUser(name, out userId);
        }

        internal string QneZzZ(string name, out string groupId)
        {
            return ResolveGroup(name, out groupId);
        }

        internal string sy(string audienceNames, out string resolvedAudiences)
        {
            return ResolveAudiences(audienceNames, out resolvedAudiences);
        }
    }

    public partial class SourceDefinition
    {
        /// <summary>The client version the server's import service answers to, sent with each later command in place of
        /// the default one: the server's own version (major.minor.build major.build minor).</summary>
        internal string WebServiceClientSupportLevel()
        {
            return string.Format("{0}.{1}.{2}.{3}", versionMajor, versionMinor, buildMajor, buildMinor);
        }
    }

    public partial class BdcField
    {
        /// <summary>The term session the column's values are resolved in (ResolverState, SetResolverState).</summary>
        private ResolverSession x0TIkZ;
    }
}

namespace BdcFields
{
    using System.Collections.Generic;
    using System.Collections.Specialized;

    /// <summary>
    /// RemoteAuthenticator's requests under the names SiteContext, SharePointItem, RemoteDocument and BdcField call them
    /// by. The short names follow the order the requests are declared in (SendEncodedRequest … PostFormWithRefParams; the
    /// two listings share one name); the others are joined by their signatures.
    /// </summary>
    internal static class RemoteAuthenticatorNames
    {
        /// <summary>Signs a web service proxy of the site in as the connection is (ApplyAuthToSoapClient).</summary>
        internal static void ant(this RemoteAuthenticator authenticator, System.Web.Services.Protocols.SoapHttpClientProtocol service)
        {
            authenticator.ApplyAuthToSoapClient(service);
        }

        internal static bool amz(this RemoteAuthenticator authenticator, string url)
        {
            return authenticator.SendEncodedRequest(url);
        }

        internal static bool ana(this RemoteAuthenticator authenticator, SharePointItem item, out List<SharePointItem> folders)
        {
            return authenticator.ParseChildItems(item, out folders);
        }

        internal static bool ana(this RemoteAuthenticator authenticator, SharePointItem item, out List<SharePointItem> folders, out List<RemoteDocument> files)
        {
            return authenticator.ParseChildItemsWithRefs(item, out folders, out files);
        }

        internal static bool anb(this RemoteAuthenticator authenticator, string url)
        {
            return authenticator.SendDeleteRequest(url);
        }

        internal static bool anc(this RemoteAuthenticator authenticator, string firstValue, string secondValue)
        {
            return authenticator.SendTwoParamRequest(firstValue, secondValue);
        }

        internal static bool ane(this RemoteAuthenticator authenticator, string value)
        {
            return authenticator.SendOneParamRequest(value);
        }

        internal static bool anf(this RemoteAuthenticator authenticator, string firstValue, string secondValue)
        {
            return authenticator.SendCredentialsRequest(firstValue, secondValue);
        }

        internal static bool ang(this RemoteAuthenticator authenticator, string fileName, NameValueCollection metadata, System.IO.Stream content, bool overwrite, out string result, string location, bool isGetRequest)
        {
            return authenticator.PostFormWithResult(fileName, metadata, content, overwrite, out result, location, isGetRequest);
        }

        internal static bool anh(this RemoteAuthenticator authenticator, string fileName, ref NameValueCollection metadata, System.IO.Stream content, bool overwrite, out string result, string location, bool isGetRequest)
        {
            return authenticator.PostFormWithRefParams(fileName, ref metadata, content, overwrite, out result, location, isGetRequest);
        }

        internal static bool PfXV6Z(this RemoteAuthenticator authenticator, string url, NameValueCollection metadata, out string firstValue, out string secondValue)
        {
            return authenticator.SendAndReadPair(url, metadata, out firstValue, out secondValue);
        }

        internal static bool JDuol(this RemoteAuthenticator authenticator, string url)
        {
            return authenticator.SendUrlCommand(url);
        }

        internal static bool pJdFkZ(this RemoteAuthenticator authenticator, string url, out NameValueCollection properties)
        {
            return authenticator.RequestParameters(url, out properties);
        }
    }
}
