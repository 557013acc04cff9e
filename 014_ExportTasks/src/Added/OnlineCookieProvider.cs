// The Office 365 sign-in of the export engine (ExportApi.OnlineCookieProvider, missing from the first commit): the
// claims cookies for a user name and password. SharePoint Online's sign-in service is not rebuilt; this stand-in
// signs in through the site's own forms authentication service (which the stand-in server answers) and hands back
// its cookie.
using System.Net;
using Pelvera.SharePoint.Core;
using SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode;

namespace ExportApi
{
    public class OnlineCookieProvider
    {
        private readonly string siteUrl;
        private readonly string userName;
        private readonly string password;

        public OnlineCookieProvider(string siteUrl, string userName, string password)
        {
            this.siteUrl = siteUrl;
            this.userName = userName;
            this.password = password;
        }

        /// <summary>The sign-in cookies; empty when the sign-in is refused.</summary>
        public CookieContainer GetCookies()
        {
            var cookies = new CookieContainer();
            Cookie cookie = SPClaimsContext.GetCookie(siteUrl, SPAuthenticationMode.Forms, new NetworkCredential(userName, password));
            if (cookie != null)
            {
                cookies.Add(cookie);
            }
            return cookies;
        }
    }
}
