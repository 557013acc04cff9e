/*
 * Keeps an in-memory map of site principals keyed by numeric id and answers user lookups against
 * it. One of two nested loaders, chosen at construction from the client's API handler type, fills
 * that map. LoadDirectoryAsync has to run first; until it does, FindUserAsync matches nothing
 * locally and falls back to the server's ensure-user call. Principals resolved on the server go
 * into the same shared map, and each query string is remembered with the id it resolved to, so a
 * repeat is answered from the map. The REST loader also reads the site owner's login and email,
 * while the SOAP loader fills the map from separate user and group collections loaded
 * concurrently.
 */
namespace App.Principals
{
    using App.Helpers;
    using Diagnostics2;
    using System;
    using System.Collections.Concurrent;
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading;
    using System.Threading.Tasks;
    using System.Xml;
    using System.Xml.XPath;
    using Pelvera.SharePoint.Core;
    using Pelvera.SharePoint.Core.UserGroupManagement;

    public class UserDirectory
    {
        #region private members

        /// <summary>
        /// Set once in the constructor; it owns the principal map and the owner fields that the
        /// public properties expose.
        /// </summary>
        private readonly DirectoryProviderBase provider;
        /// <summary>
        /// Same object as the client's Options; the SOAP loader builds its service URL from its
        /// Url.
        /// </summary>
        private readonly SharePointWeb web;
        private readonly SharePointClient client;

        /// <summary>
        /// Maps a raw query string to the principal id it resolved to on the server, with 0 marking
        /// an attempt still in progress. Keys use the default string comparer, so "Bob" and "bob"
        /// are tracked as separate queries.
        /// </summary>
        private readonly ConcurrentDictionary<string, Int32>
            ensuredQueries;

        #endregion private members

        #region internal members

        /// <summary>
        /// The provider constructors read owner.client, so client has to be assigned before the
        /// provider is created. Any handler type other than Rest gets the SOAP provider.
        /// </summary>
        internal UserDirectory(SharePointClient sharePointClient)
        {
            client = sharePointClient;
            web = sharePointClient.Options;
            ensuredQueries = new ConcurrentDictionary<string, Int32>();

            if (client.ApiHandlerType2 == WebApiHandlerType.Rest)
                provider = new RestDirectoryProvider(this);
            else
                provider = new SoapDirectoryProvider(this);
        }

        /// <summary>
        /// Queries user based on the operation type specified.
        /// </summary>
        /// <param name="query">The Name, Email, Account(Login Name) or Temp ID of the user.</param>
        /// <param name="queryType">Specifies the operation to be performed while querying the user. Whether it has to check for all fields or specific field.</param>
        /// <returns>Returns the output user information.</returns>
        internal async Task<SearchPrincipal> FindUserAsync(string query, SPUserQueryType queryType = SPUserQueryType.Auto)
        {
            // String to search. It can be name/email/account of the user.
            if (string.IsNullOrWhiteSpace(query))
            {
                // A blank query returns null, not a NotFound result, and makes no server call, so
                // callers must check for null.
                return null;
            }

            SearchPrincipal result = null;

            try
            {
                var principals = provider.users.Values;

                // A query type not handled below leaves result null, which sends the query to the
                // server.
                switch (queryType)
                {
                    case SPUserQueryType.Auto:
                        // Auto accepts a principal when any one of five fields equals the query
                        // ignoring case; the same principal matching on several fields still
                        // counts once. If two different principals match, for example two users
                        // sharing a display name, the result is Multiple.
                        result = ToSearchPrincipal(principals.Where(principal =>
                            (!string.IsNullOrEmpty(principal.LoginName) && principal.LoginName.Equals(query, StringComparison.InvariantCultureIgnoreCase)) ||
                            (!string.IsNullOrEmpty(principal.TrimmedLoginName) && principal.TrimmedLoginName.Equals(query, StringComparison.InvariantCultureIgnoreCase)) ||
                            (!string.IsNullOrEmpty(principal.Name) && principal.Name.Equals(query, StringComparison.InvariantCultureIgnoreCase)) ||
                            (!string.IsNullOrEmpty(principal.Email) && principal.Email.Equals(query, StringComparison.InvariantCultureIgnoreCase)) ||
                            (!string.IsNullOrEmpty(principal.Title) && principal.Title.Equals(query, StringComparison.InvariantCultureIgnoreCase))));
                        break;
                    case SPUserQueryType.LoginName:
                        // The login, trimmed-login and display-name cases have no empty-field guard, so a
                        // principal with a null field in the compared property throws here. The catch below then
                        // logs it and the server lookup runs instead.
                        result = ToSearchPrincipal(principals.Where(principal => principal.LoginName.Equals(query, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.TrimmedLoginName:
                        result = ToSearchPrincipal(principals.Where(principal => principal.TrimmedLoginName.Equals(query, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.DisplayName:
                        // The display-name case compares Title, not Name.
                        result = ToSearchPrincipal(principals.Where(principal => principal.Title.Equals(query, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.EmailAddress:
                        // The static string.Equals tolerates a null Email, so this case cannot
                        // throw on an empty field.
                        result = ToSearchPrincipal(principals.Where(principal => string.Equals(principal.Email, query, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                }
            }
            catch (Exception exception)
            {
                // The error is logged and result stays null, so execution continues into the
                // server lookup below.
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.fqb(), ResourceStrings.fqc(), exception.Message, exception.StackTrace);
            }

            // Only a missing or NotFound result reaches the server; Multiple is returned as is,
            // without trying to resolve the ambiguity remotely.
            if (result == null || result.Status == SPUserQueryResultStatus.NotFound)
            {
                return await EnsureUserAsync(query);
            }
            
            return result;
        }

        /// <summary>
        /// Retrieves user information from the matching principals.
        /// </summary>
        /// <param name="principals">The principals that matched the query.</param>
        /// <returns>Returns the retrieved User information.</returns>
        private SearchPrincipal ToSearchPrincipal(IEnumerable<PrincipalInfo> principals)
        {
            // The sequence passed in is a lazy Where filter, so matching actually runs here, once
            // for each Count() and once for FirstOrDefault. An exception thrown by a predicate is
            // caught below and turns into NotFound.
            try
            {
                if ((principals != null) && (principals.Count() > 0))
                {
                    var principal = principals.FirstOrDefault();
                    // Reached only if the map holds a null entry; it is reported like a miss.
                    if (principal == null)
                    {
                        return new SearchPrincipal()
                        {
                            UserId = -1,
                            PrincipalType = SPPrincipalType.None,
                            Status = SPUserQueryResultStatus.NotFound
                        };
                    }

                    // Exactly one match yields Found with the principal's fields copied. Two or
                    // more yield Multiple with UserId -1, so a caller cannot mistake it for a real
                    // id.
                    if (principals.Count() == 1)
                    {
                        return new SearchPrincipal()
                        {
                            Status = SPUserQueryResultStatus.Found,
                            Name = principal.Name,
                            UserName = principal.LoginName,
                            UserId = principal.Id,
                            Email = principal.Email,
                            PrincipalType = principal.Type
                        };
                    }
                    else
                    {
                        return new SearchPrincipal()
                        {
                            UserId = -1,
                            PrincipalType = SPPrincipalType.None,
                            Status = SPUserQueryResultStatus.Multiple
                        };
                    }
                }

                // No match at all gives the same NotFound shape, with UserId -1 and PrincipalType
                // None, that every miss in this class returns.
                return new SearchPrincipal()
                {
                    UserId = -1,
                    PrincipalType = SPPrincipalType.None,
                    Status = SPUserQueryResultStatus.NotFound
                };
            }
            catch (Exception exception)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eco(), ResourceStrings.ecp(), exception.Message);
            }

            return new SearchPrincipal()
            {
                UserId = -1,
                PrincipalType = SPPrincipalType.None,
                Status = SPUserQueryResultStatus.NotFound
            };
        }

        /// <summary>
        /// Checks whether the user exists with the passed name.
        /// </summary>
        /// <param name="query">The Name, Email, Account(Login Name) or Temp ID of the user.</param>
        /// <returns>Returns the user information with the execution status.</returns>
        private async Task<SearchPrincipal> EnsureUserAsync(string query)
        {
            // Shared by each early exit and by the failure path at the end.
            var notFound = new SearchPrincipal() { UserId = -1, PrincipalType = SPPrincipalType.None, Status = SPUserQueryResultStatus.NotFound };

            try
            {
                // The 2007 family is rejected by throwing; the catch below logs it and the method
                // returns NotFound.
                if (client.VersionFamily == SPVersionFamily.SharePoint2007)
                {
                    throw new NotSupportedException(ResourceStrings.fpx());
                }

                // A query that resolved is answered again from the principal it resolved to. A
                // failed attempt releases the query so that a later call retries it, while a
                // repeat made during an attempt still in progress returns NotFound.
                if (ensuredQueries.TryAdd(query, 0) == false)
                {
                    // TryAdd failed, so this exact query was seen before: either it resolved (the
                    // stored id is positive) or an attempt is still running (the stored id is 0).
                    int ensuredId;
                    PrincipalInfo ensured;
                    // GetUser returns null for id 0, so a concurrent repeat falls through to
                    // NotFound instead of sending a second server request.
                    if (ensuredQueries.TryGetValue(query, out ensuredId) && (ensured = GetUser(ensuredId)) != null)
                    {
                        // Wrapping the cached principal in a one-element array makes
                        // ToSearchPrincipal report it as Found.
                        return ToSearchPrincipal(new[] { ensured });
                    }

                    return notFound;
                }

                // Nothing is sent until ExecuteQueryAsync; before that, user has no loaded values.
                using (var clientContext = client.CreateClientContext())
                {
                    var user = clientContext.Web.EnsureUser(query);

                    clientContext.Load(user);
                    await clientContext.ExecuteQueryAsync();

                    var principal = new PrincipalInfo(user);

                    // TryAdd fails when this id is already in the map, for example when the user
                    // was loaded earlier but the query matched none of its fields exactly. The
                    // existing entry is kept and a warning logged, while the result below is built
                    // from the fresh principal.
                    if (!provider.users.TryAdd(principal.Id, principal))
                    {
                        LogHost.GetLogger().WriteWarning(Guid.Empty, ResourceStrings.eco(), ResourceStrings.fpy(), principal.LoginName, principal.Id.ToString(), ResourceStrings.fpz());
                    }

                    // Replaces the 0 placeholder with the real id, so a later call with the
                    // identical query string is answered from the map.
                    ensuredQueries[query] = principal.Id;

                    return new SearchPrincipal()
                    {
                        Status = SPUserQueryResultStatus.Found,
                        Name = principal.Name,
                        UserName = principal.LoginName,
                        UserId = principal.Id,
                        Email = principal.Email,
                        PrincipalType = principal.Type
                    };
                }
            }
            catch (Exception exception)
            {
                // The 2007 rejection also lands here before any marker was added; TryRemove then
                // simply finds nothing.
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.fqa(), ResourceStrings.fpy(), query, exception.Message);
                int removed;
                ensuredQueries.TryRemove(query, out removed);
            }

            return notFound;
        }

        /// <summary>
        /// Returns the user information from the collection containing all SharePoint users. 
        /// </summary>
        /// <param name="userId">User ID.</param>
        /// <returns>Returns the user data, or null when it is not found.</returns>
        internal PrincipalInfo GetUser(Int32 userId)
        {
            // Ids of zero or below are never looked up. This makes both the 0 in-progress marker
            // and the -1 not-found id yield null.
            PrincipalInfo principal = null;

            if (userId > 0)
                provider.users.TryGetValue(userId, out principal);

            return principal;
        }

        /// <summary>
        /// Returns the provider's live map itself, so anything added or removed through it changes
        /// what the lookups see.
        /// </summary>
        public ConcurrentDictionary<Int32, PrincipalInfo> Users { get { return provider.users; } }

        /// <summary>
        /// Mounts the various data in the memory.
        /// </summary>
        public Task LoadDirectoryAsync()
        {
            return provider.MountAsync();
        }

        /// <summary>
        /// Assigned only by the REST loader, so it stays null under SOAP, before loading, or when
        /// the REST loader returns early.
        /// </summary>
        public string OwnerLogin { get { return provider.ownerLogin; } }

        public string OwnerEmail { get { return provider.ownerEmail; } }

        #endregion internal members

        #region belong to DirectoryProviderBase 

        /// <summary>
        /// Holds the state both loaders fill. Principals are keyed by Id, and TryAdd keeps the
        /// first principal stored for an id.
        /// </summary>
        private abstract class DirectoryProviderBase
        {
            #region private members

            protected readonly UserDirectory directory;
            protected readonly SharePointClient context;

            #endregion private members

            #region internal members

            protected internal string ownerLogin;
            protected internal string ownerEmail;
            internal readonly ConcurrentDictionary<Int32, PrincipalInfo> users = new ConcurrentDictionary<Int32, PrincipalInfo>();

            protected internal abstract Task MountAsync();

            #endregion internal members

            /// <summary>
            /// Reads owner.client, which the UserDirectory constructor assigns before creating the
            /// provider.
            /// </summary>
            protected DirectoryProviderBase(UserDirectory owner)
            {
                directory = owner;
                context = owner.client;
            }
        }

        private sealed class RestDirectoryProvider : DirectoryProviderBase
        {
            internal RestDirectoryProvider(UserDirectory owner) : base(owner)
            {
            }

            protected internal async override Task MountAsync()
            {
                try
                {
                    // For one site template the loader returns at once, leaving the owner fields
                    // null and the map empty.
                    if (context.Options.Template.Equals(ResourceStrings.eza(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        return;
                    }

                    // The owner and email documents are requested concurrently and awaited
                    // together.
                    var ownerTask = context.LoadXmlDocumentAsync(context.Options.ServerRelativeUrl.TrimEnd('/') + ResourceStrings.ezb(), CancellationToken.None);
                    var emailTask = context.LoadXmlDocumentAsync(context.Options.ServerRelativeUrl.TrimEnd('/') + ResourceStrings.ezc(), CancellationToken.None);

                    await Task.WhenAll(ownerTask, emailTask).ConfigureAwait(false);

                    var ownerNavigator = ownerTask.Result?.CreateNavigator();

                    // A null owner document leaves the login null instead of failing. Otherwise,
                    // the value is taken from the node returned by the XPath query.
                    ownerLogin = ownerNavigator == null
                        ? null
                        : XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(ownerNavigator.SelectSingleNode(ResourceStrings.eku(), SharePointClient.DefaultNamespaces), ResourceStrings.ezd()));

                    var emailNavigator = emailTask.Result?.CreateNavigator();

                    ownerEmail = emailNavigator == null
                        ? null
                        : XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(emailNavigator.SelectSingleNode(ResourceStrings.eyc(), SharePointClient.DefaultNamespaces), ResourceStrings.err()));

                    // Users are loaded only after both owner values are read. Because everything
                    // shares one try block, a failure in the owner step skips user loading
                    // entirely.
                    await LoadUserDocumentAsync().ConfigureAwait(false);
                }
                catch (AggregateException aggregateException)
                {
                    // Each inner exception is logged and marked handled by returning true, so none
                    // is rethrown and the mount still completes.
                    aggregateException.Handle(exception =>
                    {
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyy(), ResourceStrings.ejo(), exception.Message);
                        return true;
                    });
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyy(), ResourceStrings.ejo(), exception.Message);
                }
            }

            /// <summary>
            /// A failure in one entry is caught inside AddUser, so the remaining entries of the
            /// page are still added. Only a failure in the selection itself skips the page.
            /// </summary>
            private void AddUsers(XPathDocument document)
            {
                try
                {
                    var navigator = document.CreateNavigator();

                    var entries = navigator.Select(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);

                    foreach (XPathNavigator entry in entries)
                    {
                        AddUser(entry);
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyy(), ResourceStrings.fqe(), exception.Message);
                }
            }

            private void AddUser(XPathNavigator entry)
            {
                try
                {
                    var principal = new PrincipalInfo(entry);
                    // An id repeated across pages keeps the first principal added for it.
                    users.TryAdd(principal.Id, principal);
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyy(), ResourceStrings.fqd(), exception.Message);
                }
            }

            private async Task LoadUserDocumentAsync()
            {
                try
                {
                    // Only the first URL is built from the site's relative URL. Every later page
                    // URL is taken exactly as the feed gives it.
                    var url = context.Options.ServerRelativeUrl.TrimEnd('/') + ResourceStrings.eyx();

                    do
                    {
                        var document = await context.LoadXmlDocumentAsync(url, CancellationToken.None);
                        var navigator = document.CreateNavigator();

                        AddUsers(document);

                        var nextLink = navigator.SelectSingleNode(ResourceStrings.erd(), SharePointClient.DefaultNamespaces);
                        // GetAttribute returns an empty string when the attribute is absent, which
                        // ends the loop after the last page.
                        url = nextLink.GetAttribute(ResourceStrings.ere(), SharePointClient.DefaultNamespaces.DefaultNamespace);
                    }
                    while (!string.IsNullOrWhiteSpace(url));
                }
                catch (Exception exception)
                {
                    // Pages loaded before a failure remain in the map, so a partial directory is
                    // possible.
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyy(), ResourceStrings.eyz(), exception.Message);
                }
            }
        }
        #endregion belong to DirectoryProviderBase

        #region belong to SoapDirectoryProvider

        private sealed class SoapDirectoryProvider : DirectoryProviderBase
        {
            internal SoapDirectoryProvider(UserDirectory owner) : base(owner)
            {
            }

            protected internal override Task MountAsync()
            {
                // Users and groups load concurrently into the same map. If a group and a user
                // share an id, whichever is added first is kept.
                return Task.WhenAll(LoadUsersAsync(), LoadGroupsAsync());
            }

            private async Task LoadUsersAsync()
            {
                await LoadUserCollectionAsync();
            }

            private async Task LoadGroupsAsync()
            {
                await LoadGroupCollectionAsync();
            }

            private async Task LoadUserCollectionAsync()
            {
                try
                {
                    using (var userGroup = new UserGroup(context))
                    {
                        // Both SOAP loaders call the same service URL, built from the web's Url
                        // with any trailing slash removed.
                        userGroup.Url = directory.web.Url.TrimEnd('/') + ResourceStrings.ext();
                        var collection = await UserGroupsHelper.GetAllUserCollectionFromSiteAsync(userGroup);
                        // The collection is indexed by a fixed element name, and each child node
                        // becomes one principal.
                        var nodes = collection[ResourceStrings.eyv()].ChildNodes;
                        foreach (XmlElement element in nodes)
                        {
                            var principal = new PrincipalInfo(element);
                            users.TryAdd(principal.Id, principal);
                        }
                    }
                }
                catch (Exception exception)
                {
                    // Principals added before the failure stay in the map.
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyt(), ResourceStrings.eyw(), exception.Message);
                }
            }

            private async Task LoadGroupCollectionAsync()
            {
                try
                {
                    using (var userGroup = new UserGroup(context))
                    {
                        // Same service and URL as the user load; only the collection call and
                        // element name differ, and failures are logged with their own message.
                        userGroup.Url = directory.web.Url.TrimEnd('/') + ResourceStrings.ext();
                        var collection = await UserGroupsHelper.GetAllGroupCollectionFromSiteAsync(userGroup);
                        var nodes = collection[ResourceStrings.eys()].ChildNodes;
                        foreach (XmlElement element in nodes)
                        {
                            var principal = new PrincipalInfo(element);
                            users.TryAdd(principal.Id, principal);
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyt(), ResourceStrings.eyu(), exception.Message);
                }
            }
        }
        #endregion belong to SoapDirectoryProvider
    }
}
