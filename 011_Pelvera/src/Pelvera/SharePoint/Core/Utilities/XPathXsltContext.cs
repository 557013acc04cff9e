/*
 * An XPath context whose function lookups always return a StringComparisonFunction built from the
 * requested name, for any prefix or argument types. It resolves no variables, treats every pair of
 * documents as equal in order, and keeps all whitespace.
 */
using System.Xml.XPath;
using System.Xml.Xsl;

namespace Pelvera.SharePoint.Core.Utilities
{
    public sealed class XPathXsltContext : XsltContext
    {

        public override IXsltContextFunction ResolveFunction(string prefix, string name, XPathResultType[] ArgTypes)
        {

            // The namespace lookup's result is not used; the prefix has no effect on which
            // function is returned.
            LookupNamespace(prefix);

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
            get
            {
                return true;
            }
            
        }
    }
}
