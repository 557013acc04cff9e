/*
 * Keeps an in-memory table of a site's users and groups, keyed by principal ID, and answers
 * lookups against it. The constructor picks one of two handlers by the context's API type. One
 * handler reads the site user info list page by page; the SOAP handler reads users and groups from
 * the usergroup web service in parallel. Until MountAsync has filled the table, each
 * QueryUserIDAsync falls through to ResolvePrincipalAsync, which asks the server through
 * EnsureUser and adds the answer to the same table. Errors are logged through UriCache.Instance
 * and turned into NotFound results rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Linq;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;

using Microsoft.SharePoint.Client;

using Pelvera.SharePoint.Core.Extensions;
using Pelvera.SharePoint.Core.UserGroupManagement;

using UriCache = Pelvera.Common.Logging.ExceptionLogger;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Represents a cached version of a site's information about users and groups.
    /// </summary>
    public class SiteUserInformationCache
    {
        #region " Class variables "

        private readonly SPClaimsContext m_Context;
        private readonly SPWebCache m_WebCache;
        /// <summary>
        /// Tracks the values being resolved against the server, keyed by the query string. The int
        /// stored is always 0; only whether a key is present matters.
        /// </summary>
        private readonly ConcurrentDictionary<string, int> m_ResolvePrincipalTasks;

        /// <summary>
        /// Owns the principal table, the list ID and the URL. It is chosen once in the constructor
        /// and never replaced.
        /// </summary>
        private readonly BaseCacheHandler m_CacheHandler;

        /// <summary>
        /// Represents the ID of this cache instance.
        /// </summary>
        public string ID => m_CacheHandler.ID;

        /// <summary>
        /// Represents the server relative URL of this cache's site.
        /// </summary>
        public string ServerRelativeURL => m_CacheHandler.ServerRelativeUrl;

        #endregion

        #region " Constructors "

        internal SiteUserInformationCache(SPClaimsContext context)
        {
            this.m_Context = context;
            this.m_WebCache = context.Web;
            this.m_ResolvePrincipalTasks = new ConcurrentDictionary<string, int>();

            // Rest gets the handler that reads the _api endpoints; every other API type gets the
            // SOAP handler.
            if (this.m_Context.ApiHandlerType == WebApiHandlerType.Rest)
            {
                this.m_CacheHandler = new CSOMHandler(this);
            }
            else
            {
                this.m_CacheHandler = new SoapHandler(this);
            }
        }

        #endregion

        #region " Internal Methods "

        /// <summary>
        /// Looks the value up among the cached principals and, when nothing matches, resolves it on
        /// the server. Null or whitespace returns null without any server call. A Multiple result
        /// is returned as it is and does not trigger a server resolve.
        /// </summary>
        internal async Task<SPUserQueryResult> QueryUserIDAsync(string value, SPUserQueryType queryType = SPUserQueryType.Auto)
        {
            if (string.IsNullOrWhiteSpace(value))
                return null;

            SPUserQueryResult result = null;

            try
            {
                // Values is a snapshot of the concurrent dictionary, so principals added meanwhile
                // by mounting or resolving do not change the set this query filters.
                IEnumerable<SPPrincipalCache> userCollection = m_CacheHandler.PrincipalsInformationList.Values;

                switch (queryType)
                {
                    case SPUserQueryType.Auto:
                        // Auto matches any of five fields, ignoring case. A value equal to one
                        // principal's Email and to another principal's Title yields Multiple, not
                        // a pick between the two.
                        result = GetResult(userCollection.Where(
                            b =>
                             ((!string.IsNullOrEmpty(b.LoginName)) && (b.LoginName.Equals(value, StringComparison.InvariantCultureIgnoreCase))) ||
                             ((!string.IsNullOrEmpty(b.TrimmedLoginName)) && (b.TrimmedLoginName.Equals(value, StringComparison.InvariantCultureIgnoreCase))) ||
                             ((!string.IsNullOrEmpty(b.Name)) && (b.Name.Equals(value, StringComparison.InvariantCultureIgnoreCase))) ||
                             ((!string.IsNullOrEmpty(b.Email)) && (b.Email.Equals(value, StringComparison.InvariantCultureIgnoreCase))) ||
                             ((!string.IsNullOrEmpty(b.Title)) && (b.Title.Equals(value, StringComparison.InvariantCultureIgnoreCase)))
                            )
                        );
                        break;
                    // The single-field modes use string.Equals, so a principal whose field is null
                    // never matches, because the value here is always non-blank.
                    case SPUserQueryType.LoginName:
                        result = GetResult(userCollection.Where(b => string.Equals(b.LoginName, value, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.TrimmedLoginName:
                        result = GetResult(userCollection.Where(b => string.Equals(b.TrimmedLoginName, value, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.DisplayName:
                        result = GetResult(userCollection.Where(b => string.Equals(b.Title, value, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.EmailAddress:
                        result = GetResult(userCollection.Where(b => string.Equals(b.Email, value, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                }

            }
            catch (Exception ex)
            {
                UriCache.Instance.WriteError(Guid.Empty, "SitesUserInformationcache", "QueryUserID", ex.Message, ex.StackTrace);
            }

            // A null result (the query threw, or the query type is outside the switch) and
            // NotFound both fall back to the server. Found and Multiple return directly.
            if (result != null && result.Status != SPUserQueryResultStatus.NotFound)
            {
                return result;
            }
            return (await ResolvePrincipalAsync(value));
        }

        /// <summary>
        /// Turns the matches into a result. No match gives NotFound, exactly one gives Found with
        /// that principal's details, and more than one gives Multiple with UserId -1. The Where
        /// sequence is enumerated up to three times, but always over the same snapshot, so the
        /// counts agree.
        /// </summary>
        private SPUserQueryResult GetResult(IEnumerable<SPPrincipalCache> userCollection)
        {
            try
            {
                if ((userCollection != null) && (userCollection.Count() > 0))
                {
                    SPPrincipalCache userInformation = userCollection.FirstOrDefault();

                    if (userInformation == null)
                    {
                        return new SPUserQueryResult()
                        {
                            Status = SPUserQueryResultStatus.NotFound,
                            UserId = -1,
                            PrincipalType = SPPrincipalType.None
                        };
                    }

                    if (userCollection.Count() == 1)
                    {
                        return new SPUserQueryResult()
                        {
                            Status = SPUserQueryResultStatus.Found,
                            Name = userInformation.Name,
                            UserName = userInformation.LoginName,
                            UserId = userInformation.ID,
                            Email = userInformation.Email,
                            PrincipalType = userInformation.Type
                        };
                    }
                    return new SPUserQueryResult()
                    {
                        Status = SPUserQueryResultStatus.Multiple,
                        UserId = -1,
                        PrincipalType = SPPrincipalType.None
                    };
                }
                return new SPUserQueryResult()
                {
                    Status = SPUserQueryResultStatus.NotFound,
                    UserId = -1,
                    PrincipalType = SPPrincipalType.None
                };
            }
            catch (Exception ex)
            {
                // After logging, control falls to the NotFound result below, so callers never see
                // the exception.
                UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationcache", "GetResult", ex.Message);
            }
            return new SPUserQueryResult()
            {
                Status = SPUserQueryResultStatus.NotFound,
                UserId = -1,
                PrincipalType = SPPrincipalType.None
            };
        }

        /// <summary>
        /// Asks the server to ensure the value as a site user, caches the principal it returns and
        /// reports it as Found. Any failure, including the SharePoint 2007 check, is logged and
        /// reported as NotFound with UserId -1.
        /// </summary>
        private async Task<SPUserQueryResult> ResolvePrincipalAsync(string value)
        {
            bool claimed = false;
            try
            {
                if (m_Context.Version == SPVersionFamily.SharePoint2007)
                    throw new NotSupportedException("Resolving user identity against SharePoint 2007 environment is not supported.");

                // Claims the value while its server call runs. The claim is released when the
                // call finishes, whether it succeeded or failed. A lookup that finds the value
                // already claimed still asks the server, since EnsureUser and the cache TryAdd
                // below tolerate a repeated resolve.
                claimed = m_ResolvePrincipalTasks.TryAdd(value, 0);

                using (var ctx = m_Context.CreateClientContext())
                {
                    // EnsureUser adds the login to the web on the server if it is not already a
                    // user there. ExecuteQueryAsync sends the batched request and fills principal.
                    var principal = ctx.Web.EnsureUser(value);
                    ctx.Load(principal);
                    await ctx.ExecuteQueryAsync();

                    SPPrincipalCache cache = new SPPrincipalCache(principal);

                    // TryAdd keeps the existing entry when the ID is already cached. The warning
                    // is logged, but the freshly loaded principal is still returned to the caller.
                    if (!m_CacheHandler.PrincipalsInformationList.TryAdd(cache.ID, cache))
                    {
                        UriCache.Instance.WriteWarning(Guid.Empty, "SiteUserInformationcache", "ResolvePrincipal", cache.LoginName, cache.ID.ToString(), "Already exists in the cache");
                    }

                    return new SPUserQueryResult()
                    {
                        Status = SPUserQueryResultStatus.Found,
                        Name = cache.Name,
                        UserName = cache.LoginName,
                        UserId = cache.ID,
                        Email = cache.Email,
                        PrincipalType = cache.Type
                    };
                }
            }
            catch (Exception ex)
            {
                UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationCache", "ResolvePrincipal", value, ex.Message);
            }
            finally
            {
                // Only the call that added the key removes it, so a concurrent resolve of the same
                // value cannot drop another call's claim.
                if (claimed)
                {
                    int claim;
                    m_ResolvePrincipalTasks.TryRemove(value, out claim);
                }
            }
            return new SPUserQueryResult()
            {
                Status = SPUserQueryResultStatus.NotFound,
                UserId = -1,
                PrincipalType = SPPrincipalType.None
            };
        }

        /// <summary>
        /// Returns the cached principal for a positive ID, and null for zero, a negative ID or an
        /// unknown ID. It never calls the server.
        /// </summary>
        internal SPPrincipalCache GetUserInformation(int principalID)
        {
            SPPrincipalCache userInformation = null;
            if (principalID > 0)
            {
                m_CacheHandler.PrincipalsInformationList.TryGetValue(principalID, out userInformation);
            }
            return userInformation;
        }

        #endregion

        #region " Public Methods "

        /// <summary>
        /// Gets list of users and groups from this cache instance.
        /// </summary>
        public ConcurrentDictionary<int, SPPrincipalCache> ResolvedPrincipals => this.m_CacheHandler.PrincipalsInformationList;

        /// <summary>
        /// Fill cache with data asynchronously.
        /// </summary>
        public Task MountAsync()
        {
            // Both handlers catch and log their own errors, so awaiting this does not throw; a
            // failed load shows only as a smaller or empty table.
            return m_CacheHandler.MountAsync();
        }

        #endregion

        #region " Subclasses "

        /// <summary>
        /// Base for the two loaders. It holds the shared principal table and the owning cache and
        /// context. Subclasses fill the table in MountAsync, and ResolvePrincipalAsync also writes
        /// to it.
        /// </summary>
        private abstract class BaseCacheHandler
        {

            /// <summary>
            /// Every write uses TryAdd, so the first entry stored for an ID wins and later
            /// duplicates from mounting or resolving are dropped.
            /// </summary>
            internal readonly ConcurrentDictionary<int, SPPrincipalCache> PrincipalsInformationList = new ConcurrentDictionary<int, SPPrincipalCache>();

            #region " Internal References "

            /// <summary>
            /// Represents the ID of this cache instance.
            /// </summary>
            protected internal string ID;

            /// <summary>
            /// Represents the server relative URL of this cache's site.
            /// </summary>
            protected internal string ServerRelativeUrl;

            protected readonly SiteUserInformationCache _cache;
            protected readonly SPClaimsContext _context;

            #endregion

            #region " Constructors "

            protected BaseCacheHandler(SiteUserInformationCache cache)
            {
                this._cache = cache;
                // Taken from the owning cache, so the handler issues requests through the same
                // context the cache uses.
                this._context = cache.m_Context;
            }

            #endregion

            #region " Public Methods "

            protected internal abstract Task MountAsync();

            #endregion

        }

        /// <summary>
        /// Loads users and groups from the site's usergroup.asmx service. Nothing in this handler
        /// sets ID or ServerRelativeUrl, so those stay null.
        /// </summary>
        private sealed class SoapHandler : BaseCacheHandler
        {

            internal SoapHandler(SiteUserInformationCache cache) : base(cache)
            {

            }

            protected internal override Task MountAsync()
            {
                // Users and groups are fetched concurrently into the concurrent table. Each logs
                // its own failure, so if one fails, the entries the other loaded stay in place.
                return Task.WhenAll(GetUserCollectionFromWebAsync(), GetGroupCollectionFromWebAsync());
            }

            private Task GetUserCollectionFromWebAsync()
            {
                return GetUserCollectionFromWebImplAsync();
            }

            private Task GetGroupCollectionFromWebAsync()
            {
                return GetGroupCollectionFromWebImplAsync();
            }

            private async Task GetUserCollectionFromWebImplAsync()
            {
                try
                {
                    using (var userGroup = new UserGroup(_context))
                    {
                        // The service address is the web URL with any trailing slash removed plus
                        // the usergroup.asmx path, so a trailing slash never doubles.
                        userGroup.Url = _cache.m_WebCache.Url.TrimEnd('/') + "/_vti_bin/usergroup.asmx";

                        XmlNode userGroupCollection = await UserGroupsHelper.GetAllUserCollectionFromSiteAsync(userGroup);
                        // Each child of the Users element becomes one principal. A response
                        // without a Users element throws here, is logged, and leaves users
                        // unloaded.
                        foreach (XmlElement user in userGroupCollection["Users"].ChildNodes)
                        {
                            SPPrincipalCache cache = new SPPrincipalCache(user);
                            PrincipalsInformationList.TryAdd(cache.ID, cache);
                        }
                    }
                }
                catch (Exception ex)
                {
                    UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationCache.SoapHandler", "GetUserCollectionFromWebAsync", ex.Message);
                }
            }

            private async Task GetGroupCollectionFromWebImplAsync()
            {
                try
                {
                    using (var userGroup = new UserGroup(_context))
                    {
                        userGroup.Url = _cache.m_WebCache.Url.TrimEnd('/') + "/_vti_bin/usergroup.asmx";

                        XmlNode userGroupCollection = await UserGroupsHelper.GetAllGroupCollectionFromSiteAsync(userGroup);
                        // Groups go into the same ID-keyed table as users, so an ID already held
                        // by a user keeps the user entry and the group is dropped.
                        foreach (XmlElement user in userGroupCollection["Groups"].ChildNodes)
                        {
                            SPPrincipalCache cache = new SPPrincipalCache(user);
                            PrincipalsInformationList.TryAdd(cache.ID, cache);
                        }
                    }
                }
                catch (Exception ex)
                {
                    UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationCache.SoapHandler", "GetGroupCollectionFromWebAsync", ex.Message);
                }
            }
        }

        /// <summary>
        /// Reads the site user info list through the REST endpoints: first the list's ID and root
        /// folder URL, then all items in pages of 100.
        /// </summary>
        private sealed class CSOMHandler : BaseCacheHandler
        {
            internal CSOMHandler(SiteUserInformationCache cache) : base(cache)
            {

            }

            protected internal override async Task MountAsync()
            {
                try
                {

                    // On a tenant admin web the handler returns before any request, leaving ID,
                    // URL and the table empty.
                    if (this._context.Web.WebTemplate.Equals("TENANTADMIN", StringComparison.InvariantCultureIgnoreCase))
                    {
                        return;
                    }

                    // Both requests run at once and are awaited together. If either fails, the
                    // catch below logs it and the item load is skipped.
                    var idTask = this._context.GetDocumentAsyncWithRetry(this._context.Web.ServerRelativeUrl.TrimEnd('/') + "/_api/web/SiteUserInfoList");
                    var rootTask = this._context.GetDocumentAsyncWithRetry(this._context.Web.ServerRelativeUrl.TrimEnd('/') + "/_api/web/SiteUserInfoList/RootFolder");

                    await Task.WhenAll(idTask, rootTask).ConfigureAwait(false);

                    XPathNavigator idNav = idTask?.Result?.CreateNavigator();
                    // The list's Id is read from the m:properties element; ID stays null when the
                    // request returned no document.
                    this.ID = (idNav != null ? idNav.SelectSingleNode("//m:properties/d:Id", SPClaimsContext.DefaultNamespaces).GetValue("UserInfoListID").AsString() : null);

                    XPathNavigator folderNav = rootTask?.Result?.CreateNavigator();
                    this.ServerRelativeUrl = folderNav != null ? folderNav.SelectSingleNode("//m:properties/d:ServerRelativeUrl", SPClaimsContext.DefaultNamespaces).GetValue("ServerRelativeUrl").AsString() : null;
                    // Items load only after both property reads succeed, so a failure reading the
                    // ID or the URL leaves the table empty.
                    await this.LoadAllUsersAndGroupsAsync().ConfigureAwait(false);
                }
                catch (AggregateException ex)
                {
                    // Logs each inner exception. Handle returns true for all of them, so nothing
                    // is rethrown.
                    ex.Handle((x) =>
                    {
                        UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationCache.RestHandler", "MountAsync", x.Message);
                        return true;
                    });
                }
                catch (Exception ex)
                {
                    UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationCache.RestHandler", "MountAsync", ex.Message);
                }
            }



            /// <summary>
            /// Follows paging links. After each page is loaded, the last child of the response root
            /// is read for an href, and the loop repeats until that href is empty. With $top=100, a
            /// list of 250 items takes three requests, provided each page but the last ends in a
            /// next link.
            /// </summary>
            private async Task LoadAllUsersAndGroupsAsync()
            {
                try
                {
                    string url = this._context.Web.ServerRelativeUrl.TrimEnd('/') + "/_api/web/SiteUserInfoList/items?$top=100";
                    do
                    {
                        var usersOrGroups = await _context.GetDocumentAsyncWithRetry(url);
                        var navigator = usersOrGroups.CreateNavigator();

                        this.LoadPrincipals(usersOrGroups);
                        // GetAttribute returns an empty string when the attribute is missing,
                        // which ends the loop. Pages already read stay in the table if a later
                        // request fails.
                        url = navigator.SelectSingleNode("/*/*[last()]", SPClaimsContext.DefaultNamespaces).GetAttribute("href", SPClaimsContext.DefaultNamespaces.DefaultNamespace);
                    }
                    while (!string.IsNullOrWhiteSpace(url));

                }
                catch (Exception ex)
                {
                    UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationCache.RestHandler", "LoadAllUsersAndGroupsAsync", ex.Message);
                }
            }

            /// <summary>
            /// Each m:properties element on the page becomes one principal. AddPrincipal catches
            /// per item, so one bad entry is logged and skipped without stopping the rest of the
            /// page.
            /// </summary>
            private void LoadPrincipals(XPathDocument webUsersOrGroups)
            {
                try
                {
                    foreach (XPathNavigator nav in webUsersOrGroups.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                    {
                        this.AddPrincipal(nav);
                    }
                }
                catch (Exception ex)
                {
                    UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationCache.RestHandler", "LoadPrincipals", ex.Message);
                }
            }

            private void AddPrincipal(XPathNavigator nav)
            {
                try
                {
                    SPPrincipalCache cache = new SPPrincipalCache(nav);
                    this.PrincipalsInformationList.TryAdd(cache.ID, cache);
                }
                catch (Exception ex)
                {
                    UriCache.Instance.WriteError(Guid.Empty, "SiteUserInformationCache.RestHandler", "AddPrincipal", ex.Message);
                }
            }
        }

        #endregion

    }
}
