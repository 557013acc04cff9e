// Stand-in for a SharePoint server: the SOAP 1.1 plumbing of the /_vti_bin/*.asmx web services.
// Reads the operation (first element of soap:Body) and its parameters, hands them to the service
// class named by the .asmx file, and wraps the answer as <OpResponse><OpResult>… in the request's
// namespace, the document/literal wrapped form that the program's SoapHttpClientProtocol proxies read.
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace SharePointServer
{
    public sealed class SoapFaultException : Exception
    {
        public SoapFaultException(string message, string detail = null) : base(message) { Detail = detail ?? message; }
        public string Detail { get; }
    }

    /// <summary>One SOAP call: the operation name, its namespace and its parameter elements.</summary>
    public sealed class SoapCall
    {
        public string Operation;
        public string Namespace;
        public XmlElement Element;
        public StandInRequest Request;

        public XmlElement Param(string name)
        {
            foreach (XmlNode n in Element.ChildNodes)
                if (n is XmlElement e && string.Equals(e.LocalName, name, StringComparison.OrdinalIgnoreCase)) return e;
            return null;
        }

        /// <summary>Text of a string parameter ("" when absent).</summary>
        public string Text(string name) => Param(name)?.InnerText ?? "";

        /// <summary>Parameter that carries an XML fragment (e.g. query, viewFields, updates).</summary>
        public XmlElement Xml(string name)
        {
            var p = Param(name);
            if (p == null) return null;
            foreach (XmlNode n in p.ChildNodes)
                if (n is XmlElement e) return e;
            // Some callers send the fragment as escaped text.
            string t = p.InnerText.Trim();
            if (t.StartsWith("<"))
            {
                var doc = new XmlDocument();
                try { doc.LoadXml(t); return doc.DocumentElement; } catch { }
            }
            return null;
        }

        public int Int(string name, int fallback = 0)
        {
            int v;
            return int.TryParse(Text(name), out v) ? v : fallback;
        }

        public bool Bool(string name) => string.Equals(Text(name), "true", StringComparison.OrdinalIgnoreCase);
    }

    /// <summary>Builds the body of a response: the result element and any out-parameters.</summary>
    public sealed class SoapReply
    {
        public readonly StringBuilder Inner = new StringBuilder();

        /// <summary>Result as XML markup inside &lt;OpResult&gt;.</summary>
        public static SoapReply Markup(string resultName, string xml)
        {
            var r = new SoapReply();
            r.Inner.Append('<').Append(resultName).Append('>').Append(xml).Append("</").Append(resultName).Append('>');
            return r;
        }

        /// <summary>Result as a text value (escaped).</summary>
        public static SoapReply Value(string resultName, string text)
        {
            var r = new SoapReply();
            r.Add(resultName, text);
            return r;
        }

        public SoapReply Add(string name, string text)
        {
            Inner.Append('<').Append(name).Append('>').Append(Soap.Escape(text ?? "")).Append("</").Append(name).Append('>');
            return this;
        }

        public SoapReply AddMarkup(string name, string xml)
        {
            Inner.Append('<').Append(name).Append('>').Append(xml).Append("</").Append(name).Append('>');
            return this;
        }
    }

    public static class Soap
    {
        private const string EnvelopeNs = "http://schemas.xmlsoap.org/soap/envelope/";

        /// <summary>The services that answer SOAP; each maps an operation to a handler.</summary>
        private static readonly Dictionary<string, Func<SoapCall, SoapReply>> Services = BuildServices();

        private static Dictionary<string, Func<SoapCall, SoapReply>> BuildServices()
        {
            var d = new Dictionary<string, Func<SoapCall, SoapReply>>(StringComparer.OrdinalIgnoreCase);
            d["authentication.asmx"] = AuthenticationService.Invoke;
            d["webs.asmx"] = WebsService.Invoke;
            d["sitedata.asmx"] = SiteDataService.Invoke;
            d["lists.asmx"] = ListsService.Invoke;
            d["views.asmx"] = ViewsService.Invoke;
            d["versions.asmx"] = VersionsService.Invoke;
            d["copy.asmx"] = CopyService.Invoke;
            d["usergroup.asmx"] = UserGroupService.Invoke;
            d["people.asmx"] = PeopleService.Invoke;
            d["permissions.asmx"] = PermissionsService.Invoke;
            d["search.asmx"] = SearchService.Invoke;
            d["spsearch.asmx"] = SearchService.Invoke;
            d["taxonomyclientservice.asmx"] = TaxonomyClientService.Invoke;
            d["forms.asmx"] = FormsService.Invoke;
            return d;
        }

        public static void Dispatch(StandInRequest req, string service)
        {
            req.IsSoap = true;
            Func<SoapCall, SoapReply> handler;
            if (!Services.TryGetValue(service, out handler))
            {
                req.WriteText(404, "text/plain", "No such service: " + service);
                return;
            }
            if (req.Method == "GET")
            {
                req.WriteText(200, "text/html", "<html><body>" + Escape(service) + "</body></html>");
                return;
            }
            var doc = new XmlDocument { PreserveWhitespace = false, XmlResolver = null };
            doc.LoadXml(req.BodyText);
            var ns = new XmlNamespaceManager(doc.NameTable);
            ns.AddNamespace("s", EnvelopeNs);
            XmlElement body = doc.SelectSingleNode("/s:Envelope/s:Body", ns) as XmlElement;
            if (body == null)
            {
                ns.AddNamespace("s12", "http://www.w3.org/2003/05/soap-envelope");
                body = doc.SelectSingleNode("/s12:Envelope/s12:Body", ns) as XmlElement;
            }
            XmlElement op = null;
            if (body != null)
                foreach (XmlNode n in body.ChildNodes)
                    if (n is XmlElement e) { op = e; break; }
            if (op == null) throw new SoapFaultException("The request has no SOAP body.");
            var call = new SoapCall { Operation = op.LocalName, Namespace = op.NamespaceURI, Element = op, Request = req };
            SoapReply reply = handler(call);
            if (reply == null) throw new SoapFaultException("Operation " + call.Operation + " is not served by this stand-in.");
            var sb = new StringBuilder();
            sb.Append("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
            sb.Append("<soap:Envelope xmlns:soap=\"").Append(EnvelopeNs).Append("\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"><soap:Body>");
            sb.Append('<').Append(call.Operation).Append("Response xmlns=\"").Append(call.Namespace).Append("\">");
            sb.Append(reply.Inner);
            sb.Append("</").Append(call.Operation).Append("Response></soap:Body></soap:Envelope>");
            req.WriteText(200, "text/xml; charset=utf-8", sb.ToString());
        }

        /// <summary>A SOAP fault with SharePoint's errorstring detail, which the callers log from Detail.InnerText.</summary>
        public static void WriteFault(StandInRequest req, string message, string detail)
        {
            var sb = new StringBuilder();
            sb.Append("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
            sb.Append("<soap:Envelope xmlns:soap=\"").Append(EnvelopeNs).Append("\"><soap:Body><soap:Fault>");
            sb.Append("<faultcode>soap:Server</faultcode><faultstring>").Append(Escape(message)).Append("</faultstring>");
            sb.Append("<detail><errorstring xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">").Append(Escape(detail)).Append("</errorstring></detail>");
            sb.Append("</soap:Fault></soap:Body></soap:Envelope>");
            req.WriteText(500, "text/xml; charset=utf-8", sb.ToString());
        }

        public static string Escape(string s)
        {
            if (string.IsNullOrEmpty(s)) return "";
            var sb = new StringBuilder(s.Length + 8);
            foreach (char c in s)
            {
                switch (c)
                {
                    case '<': sb.Append("&lt;"); break;
                    case '>': sb.Append("&gt;"); break;
                    case '&': sb.Append("&amp;"); break;
                    case '"': sb.Append("&quot;"); break;
                    case '\'': sb.Append("&apos;"); break;
                    default:
                        if (c < 0x20 && c != '\t' && c != '\n' && c != '\r') sb.Append("&#x").Append(((int)c).ToString("X")).Append(';');
                        else sb.Append(c);
                        break;
                }
            }
            return sb.ToString();
        }

        /// <summary>name="value" with the value escaped, preceded by a blank.</summary>
        public static string Attr(string name, object value)
        {
            return " " + name + "=\"" + Escape(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)) + "\"";
        }

        public static string Bool(bool b) => b ? "True" : "False";

        /// <summary>SharePoint's list-item date form: "2024-05-01 13:45:00".</summary>
        public static string ItemDate(DateTime d) => d.ToUniversalTime().ToString("yyyy-MM-dd HH:mm:ss");

        /// <summary>ISO form with Z, as in list and version metadata.</summary>
        public static string IsoDate(DateTime d) => d.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ");

        public static string Braced(Guid g) => "{" + g.ToString().ToUpperInvariant() + "}";
    }
}
