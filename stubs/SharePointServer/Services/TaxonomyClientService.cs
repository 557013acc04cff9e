// Stand-in for SharePoint's /_vti_bin/TaxonomyClientService.asmx, over the term stores that the
// client-library stand-in keeps in the site collection's _site.json (TermStores > Groups > TermSets >
// Terms, terms nested under their parent's Terms).
// Called operations (011 TaxonomyService): GetTermSets (the whole term set, read as
// /Container/TermStore/T) and GetTermsByLabel (terms carrying a label, read as /TermStore/T).
// Each term is <T a9="term id"><LS><TL a32="label"/>…</LS><TMS><TM a24="term set id" a40="parent labels, ';'-joined"/></TMS></T>;
// both results are XML text inside the string result, as the proxies return a string.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class TaxonomyClientService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            switch (call.Operation)
            {
                case "GetTermSets": return GetTermSets(call);
                case "GetTermsByLabel": return GetTermsByLabel(call);
                default: return null;
            }
        }

        /// <summary>sharedServiceIds and termSetIds are pairwise lists: &lt;termStoreId&gt;…&lt;/termStoreId&gt; and &lt;termSetId&gt;…&lt;/termSetId&gt;.</summary>
        private static SoapReply GetTermSets(SoapCall call)
        {
            var stores = Stores(call);
            var storeIds = Ids(call.Text("sharedServiceIds"));
            var setIds = Ids(call.Text("termSetIds"));
            var sb = new StringBuilder("<Container>");
            for (int i = 0; i < setIds.Count; i++)
            {
                Guid storeId = i < storeIds.Count ? storeIds[i] : Guid.Empty;
                var store = stores.FirstOrDefault(s => Guid.Parse((string)s["Id"]) == storeId)
                    ?? throw new SoapFaultException("The term store does not exist.", "Term store " + storeId + " was not found.");
                var set = TermSets(store).FirstOrDefault(t => Guid.Parse((string)t["Id"]) == setIds[i])
                    ?? throw new SoapFaultException("The term set does not exist.", "Term set " + setIds[i] + " was not found.");
                sb.Append("<TermStore>");
                foreach (var term in Walk(set, new List<string>()))
                    AppendTerm(sb, term.Item1, set, term.Item2);
                sb.Append("</TermStore>");
            }
            sb.Append("</Container>");
            return SoapReply.Value("GetTermSetsResult", sb.ToString())
                .Add("serverTermSetTimeStampXml", "<timeStamp>" + DateTime.UtcNow.Ticks + "</timeStamp>");
        }

        /// <summary>The terms of all term sets whose labels match, at most resultCollectionSize of them.</summary>
        private static SoapReply GetTermsByLabel(SoapCall call)
        {
            string label = call.Text("label");
            bool exact = !string.Equals(call.Text("matchOption"), "StartsWith", StringComparison.OrdinalIgnoreCase);
            int max = call.Int("resultCollectionSize", 100);
            var sb = new StringBuilder("<TermStore>");
            int count = 0;
            foreach (var store in Stores(call))
                foreach (var set in TermSets(store))
                    foreach (var term in Walk(set, new List<string>()))
                    {
                        if (count >= max) break;
                        bool match = Labels(term.Item1).Any(l => exact
                            ? string.Equals(l, label, StringComparison.InvariantCultureIgnoreCase)
                            : l.StartsWith(label, StringComparison.InvariantCultureIgnoreCase));
                        if (!match) continue;
                        AppendTerm(sb, term.Item1, set, term.Item2);
                        count++;
                    }
            sb.Append("</TermStore>");
            return SoapReply.Value("GetTermsByLabelResult", sb.ToString());
        }

        private static IEnumerable<JObject> Stores(SoapCall call)
        {
            var web = call.Request.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + call.Request.Path + ".");
            return ((JArray)web.Site.Json["TermStores"] ?? new JArray()).OfType<JObject>();
        }

        private static IEnumerable<JObject> TermSets(JObject store)
        {
            return ((JArray)store["Groups"] ?? new JArray()).OfType<JObject>()
                .SelectMany(g => ((JArray)g["TermSets"] ?? new JArray()).OfType<JObject>());
        }

        /// <summary>Every term below a term set or term, with the labels of its parents.</summary>
        private static IEnumerable<Tuple<JObject, string>> Walk(JObject owner, List<string> parents)
        {
            foreach (var term in ((JArray)owner["Terms"] ?? new JArray()).OfType<JObject>())
            {
                yield return Tuple.Create(term, string.Join(";", parents));
                parents.Add((string)term["Name"]);
                foreach (var child in Walk(term, parents)) yield return child;
                parents.RemoveAt(parents.Count - 1);
            }
        }

        /// <summary>The default label (the name) first, then the others.</summary>
        private static IEnumerable<string> Labels(JObject term)
        {
            string name = (string)term["Name"];
            return new[] { name }.Concat(((JArray)term["Labels"] ?? new JArray()).Select(l => (string)l).Where(l => l != name));
        }

        private static void AppendTerm(StringBuilder sb, JObject term, JObject set, string parentPath)
        {
            sb.Append("<T").Append(Soap.Attr("a9", Guid.Parse((string)term["Id"]).ToString())).Append("><LS>");
            foreach (var label in Labels(term))
                sb.Append("<TL").Append(Soap.Attr("a32", label)).Append("/>");
            sb.Append("</LS><TMS><TM")
              .Append(Soap.Attr("a24", Guid.Parse((string)set["Id"]).ToString()))
              .Append(Soap.Attr("a40", parentPath))
              .Append("/></TMS></T>");
        }

        private static List<Guid> Ids(string fragment)
        {
            var ids = new List<Guid>();
            if (string.IsNullOrWhiteSpace(fragment)) return ids;
            var doc = new XmlDocument { XmlResolver = null };
            doc.LoadXml("<ids>" + fragment + "</ids>");
            foreach (XmlNode n in doc.DocumentElement.ChildNodes)
            {
                Guid id;
                if (n is XmlElement && Guid.TryParse(n.InnerText.Trim(), out id)) ids.Add(id);
            }
            return ids;
        }
    }
}
