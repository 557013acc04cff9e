// Stand-in for a SharePoint server: its sign-in (IIS Windows authentication and the ASP.NET forms
// membership provider behind /_vti_bin/authentication.asmx).
// Accounts live in the store, one file per host:  <root>/<host>/_accounts.json
//   [ { "LoginName": "TEST\\alice", "Password": "...", "Provider": "windows" },
//     { "LoginName": "bob",         "Password": "...", "Provider": "forms" } ]
// "windows" accounts sign in with HTTP Basic credentials (the stand-in for NTLM/Negotiate under Mono);
// "forms" accounts sign in through Authentication.Login and then send the FedAuth cookie it sets.
// A wrong or unknown password is refused with 401 (or PasswordNotMatch from Login).
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    /// <summary>The account a request was signed in with.</summary>
    public sealed class StoreUser
    {
        public string LoginName;
        public string Provider;

        /// <summary>The site user entry of this account (added to the site's users on first use, as SharePoint does).</summary>
        public JObject In(StoreWeb web)
        {
            var site = web.Site;
            string login = Provider == "forms" ? "i:0#.f|membership|" + LoginName : LoginName;
            return site.UserByLogin(login) ?? site.UserByLogin(LoginName) ?? site.EnsureUser(login, null, null);
        }
    }

    public sealed class Authenticator
    {
        public const string CookieName = "FedAuth";
        public const string AccountsFile = "_accounts.json";
        private readonly StoreAccess _store;
        private readonly ConcurrentDictionary<string, StoreUser> _sessions = new ConcurrentDictionary<string, StoreUser>();

        public Authenticator(StoreAccess store) { _store = store; }

        private static JArray Accounts(string host)
        {
            string file = Path.Combine(SiteStore.HostFolder(host), AccountsFile);
            if (!File.Exists(file)) return new JArray();
            return JArray.Parse(File.ReadAllText(file, Encoding.UTF8));
        }

        /// <summary>Finds the account with that login and provider whose password matches; null when refused.</summary>
        public static StoreUser Check(string host, string login, string password, string provider)
        {
            if (string.IsNullOrEmpty(login)) return null;
            foreach (var a in Accounts(host).OfType<JObject>())
            {
                string name = (string)a["LoginName"] ?? "";
                string kind = ((string)a["Provider"] ?? "windows").ToLowerInvariant();
                if (kind != provider) continue;
                bool same = string.Equals(name, login, StringComparison.OrdinalIgnoreCase)
                    || (!login.Contains("\\") && name.Contains("\\") && string.Equals(name.Substring(name.IndexOf('\\') + 1), login, StringComparison.OrdinalIgnoreCase));
                if (same && string.Equals((string)a["Password"], password, StringComparison.Ordinal))
                    return new StoreUser { LoginName = name, Provider = kind };
            }
            return null;
        }

        /// <summary>Signs in a forms account and returns the cookie value, or null when refused.</summary>
        public string Login(string host, string login, string password)
        {
            var user = Check(host, login, password, "forms");
            if (user == null) return null;
            string token = Convert.ToBase64String(Guid.NewGuid().ToByteArray()).TrimEnd('=').Replace('+', '-').Replace('/', '_');
            _sessions[token] = user;
            return token;
        }

        /// <summary>True when the request carries a valid forms cookie or valid Basic credentials; sets req.User.</summary>
        public bool Authorize(StandInRequest req)
        {
            var cookie = req.Request.Cookies[CookieName];
            StoreUser user;
            if (cookie != null && _sessions.TryGetValue(cookie.Value, out user))
            {
                req.User = user;
                return true;
            }
            string header = req.Request.Headers["Authorization"];
            if (!string.IsNullOrEmpty(header) && header.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase))
            {
                string pair;
                try { pair = Encoding.UTF8.GetString(Convert.FromBase64String(header.Substring(6).Trim())); }
                catch { return false; }
                int colon = pair.IndexOf(':');
                if (colon < 0) return false;
                user = Check(req.Host, pair.Substring(0, colon), pair.Substring(colon + 1), "windows");
                if (user != null)
                {
                    req.User = user;
                    return true;
                }
            }
            return false;
        }

        public void Challenge(StandInRequest req)
        {
            req.Response.AddHeader("WWW-Authenticate", "Basic realm=\"" + req.Host + "\"");
            req.Response.Headers["X-MSDAVEXT_Error"] = "917656; Access denied.";
            req.WriteText(401, "text/html", "<html><body>401 UNAUTHORIZED</body></html>");
        }
    }
}
