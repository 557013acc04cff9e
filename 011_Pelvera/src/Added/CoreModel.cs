// Missing classes of the SharePoint reading model (Pelvera.SharePoint.Core) that its own files call and
// do not hold, written from their callers.
using System;
using System.Collections.Generic;
using System.Net;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    /// <summary>XML namespaces of SharePoint's REST (OData Atom) answers, with the prefixes the readers use.</summary>
    public static class XMLNamespaces
    {
        public sealed class XmlNamespace
        {
            public XmlNamespace(string prefix, string uri)
            {
                Prefix = prefix;
                Uri = uri;
            }

            public string Prefix { get; private set; }
            public string Uri { get; private set; }
        }

        public static readonly XmlNamespace Atom = new XmlNamespace("a", "http://www.w3.org/2005/Atom");
        public static readonly XmlNamespace AtomScheme = new XmlNamespace("atom", "http://www.w3.org/2005/Atom");
        public static readonly XmlNamespace ODataMetadata = new XmlNamespace("m", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
        public static readonly XmlNamespace ODataData = new XmlNamespace("d", "http://schemas.microsoft.com/ado/2007/08/dataservices");
        public static readonly XmlNamespace ODataData12 = new XmlNamespace("georss", "http://www.georss.org/georss");
        public static readonly XmlNamespace ODataData11 = new XmlNamespace("gml", "http://www.opengis.net/gml");
    }

    /// <summary>
    /// A SharePoint web (site) of a connected context, read through REST (/_api/web).
    /// </summary>
    public class SPWebCache
    {
        private readonly SPClaimsContext _context;
        private readonly AsyncLazy<SiteUserInformationCache> _siteUserInfoList;
        private int _localeId;

        public SPWebCache(SPClaimsContext context, Uri url)
        {
            _context = context;
            Url = url.AbsoluteUri.TrimEnd('/');
            ServerRelativeUrl = url.AbsolutePath.TrimEnd('/');
            _siteUserInfoList = new AsyncLazy<SiteUserInformationCache>(LoadSiteUserInfoListAsync, LazyThreadSafetyMode.PublicationOnly);
        }

        public SPWebCache(SPClaimsContext context, Uri url, XPathDocument document) : this(context, url)
        {
            LoadProperties(document);
        }

        public SPClaimsContext Context => _context;
        public Guid ID { get; private set; }
        public string Title { get; private set; }
        public string Url { get; private set; }
        public string ServerRelativeUrl { get; private set; }
        public string WebTemplate { get; private set; } = string.Empty;

        /// <summary>The web's locale id (LCID).</summary>
        public Task<int> LocaleId => Task.FromResult(_localeId);

        /// <summary>The users and groups of the site, read once.</summary>
        public Task<SiteUserInformationCache> SiteUserInfoList => _siteUserInfoList.Value;

        /// <summary>Reads the web's properties from /_api/web under its own address.</summary>
        public async Task MountAsync()
        {
            XPathDocument document = await _context.GetDocumentAsyncWithRetry(ServerRelativeUrl + "/_api/web").ConfigureAwait(false);
            if (document == null)
                throw new InvalidOperationException("The web at " + Url + " did not answer.");
            LoadProperties(document);
        }

        private void LoadProperties(XPathDocument document)
        {
            XPathNavigator properties = document.CreateNavigator().SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
            if (properties == null)
                return;
            string Read(string name) => properties.SelectSingleNode("d:" + name, SPClaimsContext.DefaultNamespaces)?.Value;
            if (Guid.TryParse(Read("Id"), out Guid id))
                ID = id;
            Title = Read("Title") ?? Title;
            ServerRelativeUrl = (Read("ServerRelativeUrl") ?? ServerRelativeUrl).TrimEnd('/');
            Url = (Read("Url") ?? Url).TrimEnd('/');
            WebTemplate = Read("WebTemplate") ?? WebTemplate;
            if (int.TryParse(Read("Language"), out int language))
                _localeId = language;
        }

        private async Task<SiteUserInformationCache> LoadSiteUserInfoListAsync()
        {
            var cache = new SiteUserInformationCache(_context);
            await cache.MountAsync().ConfigureAwait(false);
            return cache;
        }
    }

    /// <summary>Settings of a list that the readers share.</summary>
    public interface IListSettings
    {
    }

    /// <summary>Where a metadata value is picked from.</summary>
    internal enum MetadataSourceType
    {
        Property,
        Default,
    }

    /// <summary>The outcome of a document download.</summary>
    public class Response
    {
        public string error;
        public HttpStatusCode statusCode;
        public int httpCode;
        public System.IO.Stream stream;
        public string JSON;
    }

    /// <summary>A content type of a list, read from the REST answer.</summary>
    public class SPContentTypeCache
    {
        private readonly SPListCache _parentList;

        public SPContentTypeCache(SPListCache list, XPathNavigator properties)
        {
            _parentList = list;
            string Read(string name) => properties.SelectSingleNode("d:" + name, SPClaimsContext.DefaultNamespaces)?.Value;
            Name = Read("Name");
            Id = properties.SelectSingleNode("d:StringId", SPClaimsContext.DefaultNamespaces)?.Value
                ?? properties.SelectSingleNode("d:Id/d:StringValue", SPClaimsContext.DefaultNamespaces)?.Value;
            Description = Read("Description");
        }

        public SPListCache ParentList => _parentList;
        public string Id { get; private set; }
        public string Name { get; private set; }
        public string Description { get; private set; }
    }

    public sealed partial class SPRoleCache
    {
        /// <summary>Rights of a role (SharePoint's SPRights flags).</summary>
        [Flags]
        public enum SPRights
        {
            FullMask = -1,
            EmptyMask = 0,
            ViewListItems = 1,
            AddListItems = 2,
            EditListItems = 4,
            DeleteListItems = 8,
            CancelCheckOut = 256,
            ManagePersonalViews = 512,
            ManageListPermissions = 1024,
            ManageLists = 2048,
            OpenWeb = 65536,
            ViewPages = 131072,
            AddAndCustomizePages = 262144,
            ApplyThemeAndBorder = 524288,
            ApplyStyleSheets = 1048576,
            ViewUsageData = 2097152,
            CreateSSCSite = 4194304,
            ManageSubWebs = 8388608,
            CreatePersonalGroups = 16777216,
            ManageRoles = 33554432,
            BrowseDirectories = 67108864,
            BrowseUserInfo = 134217728,
            AddDelPrivateWebParts = 268435456,
            UpdatePersonalWebParts = 536870912,
            ManageWeb = 1073741824,
        }

        /// <summary>Base permissions of a role (SharePoint's SPBasePermissions flags).</summary>
        [Flags]
        public enum SPBasePermission : ulong
        {
            EmptyMask = 0UL,
            ViewListItems = 1UL,
            AddListItems = 2UL,
            EditListItems = 4UL,
            DeleteListItems = 8UL,
            ApproveItems = 16UL,
            OpenItems = 32UL,
            ViewVersions = 64UL,
            DeleteVersions = 128UL,
            CancelCheckOut = 256UL,
            ManagePersonalViews = 512UL,
            ManageLists = 2048UL,
            ViewFormPages = 4096UL,
            Open = 65536UL,
            ViewPages = 131072UL,
            AddAndCustomizePages = 262144UL,
            ApplyThemeAndBorder = 524288UL,
            ApplyStyleSheets = 1048576UL,
            ViewUsageData = 2097152UL,
            CreateSSCSite = 4194304UL,
            ManageSubWebs = 8388608UL,
            CreateGroups = 16777216UL,
            ManagePermissions = 33554432UL,
            BrowseDirectories = 67108864UL,
            BrowseUserInfo = 134217728UL,
            AddDelPrivateWebParts = 268435456UL,
            UpdatePersonalWebParts = 536870912UL,
            ManageWeb = 1073741824UL,
            UseClientIntegration = 68719476736UL,
            UseRemoteAPIs = 137438953472UL,
            ManageAlerts = 274877906944UL,
            CreateAlerts = 549755813888UL,
            EditMyUserInfo = 1099511627776UL,
            EnumeratePermissions = 4611686018427387904UL,
            FullMask = 9223372036854775807UL,
        }
    }
}

namespace Pelvera.SharePoint.Core.OneDrive
{
    /// <summary>The admin and personal (OneDrive) site addresses of a tenant user.</summary>
    internal sealed class URLInfo
    {
        public string AdminUrl { get; set; }
        public string PersonalUrl { get; set; }
    }

    /// <summary>A directory role of the signed-in user (Graph memberOf).</summary>
    internal sealed class OneDriveInfo
    {
        public string Name { get; set; }
        public string Type { get; set; }
    }
}

