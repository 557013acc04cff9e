// Stand-in for SharePoint's /_vti_bin/People.asmx.
// Called operations: SearchPrincipals (PeoplePickerDialog via SoapRequestManager.CollectPrincipals) and
// ResolvePrincipals (SPWeb). Searches the site's users and groups and the accounts of the store
// (accounts not yet in the site come back with UserInfoID -1, as directory entries do).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class PeopleService
    {
        private sealed class Principal
        {
            public string Account, Display, Email, Type;
            public int Id;
        }

        public static SoapReply Invoke(SoapCall call)
        {
            var req = call.Request;
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + req.Path + ".");
            var types = Types(call.Text("principalType"));
            switch (call.Operation)
            {
                case "SearchPrincipals":
                {
                    string text = call.Text("searchText");
                    int max = call.Int("maxResults", 100);
                    var found = All(req, web, types).Where(p => Contains(p.Account, text) || Contains(p.Display, text) || Contains(p.Email, text)).Take(max <= 0 ? int.MaxValue : max);
                    return SoapReply.Markup("SearchPrincipalsResult", string.Concat(found.Select(p => Info(p, true))));
                }
                case "ResolvePrincipals":
                {
                    bool add = call.Bool("addToUserInfoList");
                    var all = All(req, web, types).ToList();
                    var sb = new StringBuilder();
                    foreach (var key in Caml.Children(call.Param("principalKeys")).Select(e => e.InnerText))
                    {
                        var p = all.FirstOrDefault(x => Same(x.Account, key) || Same(x.Email, key) || Same(x.Display, key));
                        if (p != null && p.Id < 0 && add)
                        {
                            var u = web.Site.EnsureUser(p.Account, p.Display, p.Email);
                            p.Id = (int)u["Id"];
                        }
                        sb.Append(p != null ? Info(p, true) : Info(new Principal { Account = key, Display = key, Email = "", Type = "None", Id = -1 }, false));
                    }
                    return SoapReply.Markup("ResolvePrincipalsResult", sb.ToString());
                }
            }
            return null;
        }

        private static bool Contains(string s, string part) => !string.IsNullOrEmpty(s) && (string.IsNullOrEmpty(part) || s.IndexOf(part, StringComparison.OrdinalIgnoreCase) >= 0);

        private static bool Same(string a, string b)
        {
            if (string.IsNullOrEmpty(a) || string.IsNullOrEmpty(b)) return false;
            if (string.Equals(a, b, StringComparison.OrdinalIgnoreCase)) return true;
            int bar = a.LastIndexOf('|');
            return bar >= 0 && string.Equals(a.Substring(bar + 1), b, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>principalType flags as the proxy's XmlSerializer writes them ("User SharePointGroup", "All", or a number).</summary>
        private static HashSet<string> Types(string text)
        {
            var set = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            int n;
            if (int.TryParse(text, out n))
            {
                if ((n & 1) != 0) set.Add("User");
                if ((n & 2) != 0) set.Add("DistributionList");
                if ((n & 4) != 0) set.Add("SecurityGroup");
                if ((n & 8) != 0) set.Add("SharePointGroup");
            }
            else foreach (var t in text.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    // The proxy's enum also names the directory kinds by their AD aliases.
                    switch (t)
                    {
                        case "ADUser": set.Add("User"); break;
                        case "DistributionGroup": set.Add("DistributionList"); break;
                        case "ADGroup": set.Add("SecurityGroup"); break;
                        case "FromActiveDirectory": set.UnionWith(new[] { "User", "DistributionList", "SecurityGroup" }); break;
                        default: set.Add(t); break;
                    }
                }
            if (set.Count == 0 || set.Contains("All")) set.UnionWith(new[] { "User", "DistributionList", "SecurityGroup", "SharePointGroup" });
            return set;
        }

        private static IEnumerable<Principal> All(StandInRequest req, StoreWeb web, HashSet<string> types)
        {
            var site = web.Site;
            var seen = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (var u in site.Users.OfType<JObject>())
            {
                bool domainGroup = (bool)(u["IsDomainGroup"] ?? false);
                string type = domainGroup ? "SecurityGroup" : "User";
                seen.Add((string)u["LoginName"]);
                if (types.Contains(type))
                    yield return new Principal { Account = (string)u["LoginName"], Display = (string)u["Title"], Email = (string)u["Email"] ?? "", Type = type, Id = (int)u["Id"] };
            }
            if (types.Contains("SharePointGroup"))
                foreach (var g in site.Groups.OfType<JObject>())
                    yield return new Principal { Account = (string)g["Title"], Display = (string)g["Title"], Email = "", Type = "SharePointGroup", Id = (int)g["Id"] };
            if (!types.Contains("User")) yield break;
            string file = Path.Combine(SiteStore.HostFolder(req.Host), Authenticator.AccountsFile);
            if (!File.Exists(file)) yield break;
            foreach (var a in JArray.Parse(File.ReadAllText(file)).OfType<JObject>())
            {
                string login = (string)a["LoginName"];
                string account = string.Equals((string)a["Provider"], "forms", StringComparison.OrdinalIgnoreCase) ? "i:0#.f|membership|" + login : login;
                if (seen.Contains(account) || seen.Contains(login)) continue;
                string name = login.Contains("\\") ? login.Substring(login.IndexOf('\\') + 1) : login;
                yield return new Principal { Account = account, Display = (string)a["Title"] ?? name, Email = (string)a["Email"] ?? "", Type = "User", Id = -1 };
            }
        }

        private static string Info(Principal p, bool resolved)
        {
            var r = new SoapReply();
            r.Add("AccountName", p.Account).Add("UserInfoID", p.Id.ToString()).Add("DisplayName", p.Display).Add("Email", p.Email)
             .Add("Department", "").Add("Title", "").Add("IsResolved", resolved ? "true" : "false").Add("PrincipalType", p.Type);
            return "<PrincipalInfo>" + r.Inner + "</PrincipalInfo>";
        }
    }
}
