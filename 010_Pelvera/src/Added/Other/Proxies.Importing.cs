// The importer's web service proxies under its own namespaces (Pelvera.Dockit.Importing.AuthenticationManagement,
// .WebManagement, .PeopleManagement), which BdcFields' RemoteAuthenticator and SiteContext call and the first commit
// does not hold (it holds their enums and event handlers). They are 032's proxies of the same SharePoint services;
// the calls whose types the importer declares itself (LoginResult, PrincipalInfo, SPPrincipalType) are converted by
// name. FormsAuthSoapClient is the base of a SOAP client that sends SharePoint's forms-authentication header.
using System;
using System.Web.Services.Protocols;
using SharePointRemoting = Pelvera.SharePoint.Remoting;

namespace Pelvera.Dockit.Importing.AuthenticationManagement
{
    public class Authentication : SharePointRemoting.AuthenticationManagement.Authentication
    {
    }

    /// <summary>The outcome of a forms sign-in, as the importer's LoginErrorCode.</summary>
    public class LoginResult
    {
        public string CookieName { get; set; }
        public LoginErrorCode ErrorCode { get; set; }
        public int TimeoutSeconds { get; set; }

        public static implicit operator LoginResult(SharePointRemoting.AuthenticationManagement.LoginResult result)
        {
            if (result == null)
            {
                return null;
            }
            return new LoginResult
            {
                CookieName = result.CookieName,
                ErrorCode = (LoginErrorCode)Enum.Parse(typeof(LoginErrorCode), result.ErrorCode.ToString()),
                TimeoutSeconds = result.TimeoutSeconds
            };
        }
    }
}

namespace Pelvera.Dockit.Importing.WebManagement
{
    public class Webs : SharePointRemoting.WebManagement.Webs
    {
    }
}

namespace Pelvera.Dockit.Importing.PeopleManagement
{
    public class People : SharePointRemoting.PeopleManagement.People
    {
        public PrincipalInfo[] ResolvePrincipals(string[] principalKeys, SPPrincipalType principalType, bool addToUserInfoList)
        {
            SharePointRemoting.PeopleManagement.SPPrincipalType remoteType = (SharePointRemoting.PeopleManagement.SPPrincipalType)Enum.Parse(typeof(SharePointRemoting.PeopleManagement.SPPrincipalType), principalType.ToString());
            return PrincipalInfo.From(base.ResolvePrincipals(principalKeys, remoteType, addToUserInfoList));
        }
    }

    /// <summary>A principal that the people service resolved, or the candidates it found (MoreMatches).</summary>
    public class PrincipalInfo
    {
        public string AccountName { get; set; }
        public int UserInfoID { get; set; }
        public string DisplayName { get; set; }
        public string Email { get; set; }
        public bool IsResolved { get; set; }
        public PrincipalInfo[] MoreMatches { get; set; }

        internal static PrincipalInfo[] From(SharePointRemoting.PeopleManagement.PrincipalInfo[] principals)
        {
            if (principals == null)
            {
                return null;
            }
            PrincipalInfo[] result = new PrincipalInfo[principals.Length];
            for (int i = 0; i < principals.Length; i++)
            {
                SharePointRemoting.PeopleManagement.PrincipalInfo principal = principals[i];
                result[i] = principal == null ? null : new PrincipalInfo
                {
                    AccountName = principal.AccountName,
                    UserInfoID = principal.UserInfoID,
                    DisplayName = principal.DisplayName,
                    Email = principal.Email,
                    IsResolved = principal.IsResolved,
                    MoreMatches = From(principal.MoreMatches)
                };
            }
            return result;
        }
    }
}

namespace BdcFields
{
    /// <summary>A SOAP client that tells the server whether it accepts forms authentication
    /// (X-FORMS_BASED_AUTH_ACCEPTED), as RemoteAuthenticator.ApplyAuthToSoapClient sets it.</summary>
    public class FormsAuthSoapClient : SoapHttpClientProtocol
    {
        public bool IncludeFormsAuthAcceptedHeader { get; set; }

        public bool FormsAuthAccepted { get; set; }

        protected override System.Net.WebRequest GetWebRequest(Uri uri)
        {
            System.Net.WebRequest request = base.GetWebRequest(uri);
            if (IncludeFormsAuthAcceptedHeader)
            {
                request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", FormsAuthAccepted ? "t" : "f");
            }
            return request;
        }
    }
}
