// Missing request context of the list exporter (ExportRequests.RequestManager) as the MHTML archiver's content
// provider calls it: the credentials of the source site and what each web request to it takes along.
using System.Net;

namespace ExportRequests
{
    public class RequestManager
    {
        private readonly ICredentials credentials;
        private readonly CookieContainer cookies;
        private readonly int timeout;

        public RequestManager(ICredentials credentials, CookieContainer cookies, int timeout)
        {
            this.credentials = credentials;
            this.cookies = cookies;
            this.timeout = timeout;
        }

        /// <summary>The credentials of the source site.</summary>
        public ICredentials GetCredentials()
        {
            return credentials;
        }

        /// <summary>Prepares a request to the source site: its sign-in cookies and time-out.</summary>
        public void AssociateCredentialConfiguration(HttpWebRequest request)
        {
            if (cookies != null) request.CookieContainer = cookies;
            if (timeout > 0) request.Timeout = timeout;
        }
    }
}

namespace MhtmlPatterns
{
    /// <summary>Saves a web page with its resources as one MHTML document.</summary>
    public interface IArchiver
    {
        byte[] GetMHTML(string url, ExportRequests.RequestManager manager);
    }
}
