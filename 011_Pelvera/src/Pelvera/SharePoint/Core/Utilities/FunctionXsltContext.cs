/*
 * An XsltContext for XPath queries that resolves every custom function, whatever its prefix, to a
 * StringComparisonFunction of the same name. Variables are never resolved, documents always
 * compare as equal and whitespace is always preserved.
 */
using System.Xml.XPath;
using System.Xml.Xsl;

namespace Pelvera.SharePoint.Core.Utilities
{
    public sealed class FunctionXsltContext : XsltContext
    {

        public override IXsltContextFunction ResolveFunction(string prefix, string name, XPathResultType[] ArgTypes)
        {
            string nsUri = LookupNamespace(prefix);
            return new Pelvera.SharePoint.Core.Xslt.StringComparisonFunction(name);
        }

        public override IXsltContextVariable ResolveVariable(string prefix, string name)
        {
            return null;
        }

        public override int CompareDocument(string baseUri, string nextbaseUri)
        {
            return 0;
        }

        public override bool PreserveWhitespace(XPathNavigator node)
        {
            return true;
        }

        public override bool Whitespace
        {
            get { return true; }
        }
    }
}
