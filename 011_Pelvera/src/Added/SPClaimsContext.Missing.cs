// Members of SPClaimsContext that the files call and that its own file does not hold: the API its
// readers use, the login-name trim and the shared term-set cache of TaxonomyService.
using System;
using System.Collections.Concurrent;
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core
{
    public partial class SPClaimsContext
    {
        private readonly ConcurrentDictionary<Guid, string> _termSetCache = new ConcurrentDictionary<Guid, string>();
        private WebApiHandlerType? _apiHandlerType;

        /// <summary>
        /// The API the readers of this context use: REST from SharePoint 2013 on, SOAP before,
        /// unless set.
        /// </summary>
        public WebApiHandlerType ApiHandlerType
        {
            get { return _apiHandlerType ?? (_versionFamily >= SPVersionFamily.SharePoint2013 ? WebApiHandlerType.Rest : WebApiHandlerType.Soap); }
            set { _apiHandlerType = value; }
        }

        /// <summary>
        /// The account part of a claims login name ("i:0#.w|domain\user" gives "domain\user").
        /// </summary>
        public static string GetTrimmedLoginName(string loginName)
        {
            if (string.IsNullOrEmpty(loginName))
                return loginName;
            int bar = loginName.LastIndexOf('|');
            return bar >= 0 ? loginName.Substring(bar + 1) : loginName;
        }

        public bool TryGetTermSetCache(Guid termSetId, out string termSetXml)
        {
            return _termSetCache.TryGetValue(termSetId, out termSetXml);
        }

        public void UpdateTermSetCache(Guid termSetId, string termSetXml)
        {
            _termSetCache[termSetId] = termSetXml;
        }

        public bool TryRemoveTermSetCache(Guid termSetId)
        {
            return _termSetCache.TryRemove(termSetId, out string removed);
        }
    }

    /// <summary>REST addresses of a web's lists (format arguments: web URL, list id[, item id]).</summary>
    internal static class SPServices
    {
        public const string List = "{0}/_api/web/lists(guid'{1}')";
        public const string Lists = "{0}/_api/web/lists(guid'{1}')";
        public const string ListRootFolder = "{0}/_api/web/lists(guid'{1}')/RootFolder";
        public const string ListContentTypes = "{0}/_api/web/lists(guid'{1}')/ContentTypes";
        public const string ListViews = "{0}/_api/web/lists(guid'{1}')/Views";
        public const string ListFields = "{0}/_api/web/lists(guid'{1}')/Fields";
        public const string Items = "{0}/_api/web/lists(guid'{1}')/items";
        public const string Item = "{0}/_api/web/lists(guid'{1}')/items({2})";
    }
}

namespace Pelvera.SharePoint.Core.Extensions
{
    public static partial class XPathNavigatorExtension
    {
        // Other names under which the files read a node's value, empty when the node is missing.
        internal static string ValueOrEmpty(this System.Xml.XPath.XPathNavigator navigator) => navigator.GetNodeValueOrEmpty();
        internal static string GetStringValue(this System.Xml.XPath.XPathNavigator navigator) => navigator.GetNodeValueOrEmpty();

        /// <summary>The node's value; a missing node throws with the name of what was read.</summary>
        internal static System.Xml.XPath.XPathNavigator GetValue(this System.Xml.XPath.XPathNavigator navigator, string name) => navigator.EnsureAvailability(name);

        internal static string AsString(this System.Xml.XPath.XPathNavigator navigator) => navigator.GetNodeValueOrEmpty();
    }
}

namespace Pelvera.SharePoint.Core
{
    /// <summary>XPaths into SharePoint's REST answers, with the prefixes of SPClaimsContext.DefaultNamespaces.</summary>
    internal static class XPaths
    {
        public const string Web_ServerRelativeUrl = "//m:properties/d:ServerRelativeUrl";
        public const string LibraryVersion = "//d:LibraryVersion";
        public const string FormDigestValue = "//d:FormDigestValue";
    }
}
