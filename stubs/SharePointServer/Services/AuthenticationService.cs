// Stand-in for SharePoint's /_vti_bin/Authentication.asmx (forms sign-in web service).
// Called by HttpRequestManager.GetCookie: Mode() then Login(username, password); the cookie named in
// LoginResult.CookieName is read from the proxy's cookie container.
namespace SharePointServer
{
    public static class AuthenticationService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            switch (call.Operation)
            {
                case "Mode":
                    return SoapReply.Value("ModeResult", "Forms");
                case "Login":
                    var req = call.Request;
                    string token = req.Server.Auth.Login(req.Host, call.Text("username"), call.Text("password"));
                    var r = new SoapReply();
                    r.Inner.Append("<LoginResult>");
                    if (token == null)
                    {
                        r.Add("ErrorCode", "PasswordNotMatch");
                    }
                    else
                    {
                        req.Response.Headers.Add("Set-Cookie", Authenticator.CookieName + "=" + token + "; path=/; HttpOnly");
                        r.Add("CookieName", Authenticator.CookieName).Add("ErrorCode", "NoError").Add("TimeoutSeconds", "1800");
                    }
                    r.Inner.Append("</LoginResult>");
                    return r;
            }
            return null;
        }
    }
}
