/*
 * Reads search schema metadata from a SharePoint query service and probes which kind of search
 * service answers at a web. Managed properties and categories are each fetched on first access of
 * their property, each with its own metadata request, and that first result is kept for the
 * loader's lifetime. Initialize runs a separate probe that tries the enterprise search endpoint,
 * then the standard one, and records which answered in ServiceType. The loaders never read
 * ServiceType, so loading and probing can happen in either order.
 */
using App.Helpers;
using Diagnostics2;
using System;
using System.Collections.Generic;
using System.Data;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.EnterpriseSearchManagement;

namespace App.Principals
{
    public class SearchSchemaLoader
    {
        /// <summary>
        /// Given this loader as its owner so the probe can write its outcome into ServiceType.
        /// </summary>
        private readonly SearchSchemaLoader.ServiceProbeBase probe;
        private readonly SharePointClient client;
        /// <summary>
        /// Each Lazy runs its loader at most once; because the loaders catch their own exceptions,
        /// a failed load caches an empty list rather than retrying on the next access.
        /// </summary>
        private readonly Lazy<List<ManagedProperty>> managedPropertiesLoader;
        private readonly Lazy<List<SearchCategory>> categoriesLoader;
        private List<ManagedProperty> managedProperties = new List<ManagedProperty>();
        private List<SearchCategory> categories = new List<SearchCategory>();
        /// <summary>
        /// Reads EnterpriseSearch until Initialize runs the probe, which first resets it to None.
        /// </summary>
        public SearchServiceType ServiceType = SearchServiceType.EnterpriseSearch;

        public SearchSchemaLoader(SharePointClient client)
        {
            this.client = client;
            this.probe = new SearchSchemaLoader.SearchServiceProbe(this, client);
            this.managedPropertiesLoader = new Lazy<List<ManagedProperty>>(new Func<List<ManagedProperty>>(() => this.LoadManagedProperties()));
            this.categoriesLoader = new Lazy<List<SearchCategory>>(new Func<List<SearchCategory>>(() => this.LoadCategories()));
        }

        public List<ManagedProperty> ManagedProperties
        {
            get
            {
                return this.managedPropertiesLoader.Value;
            }
        }

        public List<SearchCategory> Categories
        {
            get
            {
                return this.categoriesLoader.Value;
            }
        }

        /// <summary>
        /// Table 0 is read by position: columns 0 to 4 are name, description, type, queryable flag
        /// and refinable flag. Convert.ToBoolean accepts only "True" or "False" text in any case,
        /// so any other flag value throws and ends the load in the catch below.
        /// </summary>
        private List<ManagedProperty> LoadManagedProperties()
        {
            try
            {
                using (QueryService queryService = new QueryService((ConnectorBase)this.client))
                {
                    queryService.Url = this.client.Options.WebUrl.TrimEnd('/') + ResourceStrings.SearchQueryServicePath();
                    DataTable table = queryService.GetSearchMetadata().Tables[0];
                    foreach (DataRow row in table.Rows)
                        this.managedProperties.Add(new ManagedProperty()
                        {
                            Name = row.ItemArray[0].ToString(),
                            Description = row.ItemArray[1].ToString(),
                            Type = row.ItemArray[2].ToString(),
                            IsQueryable = Convert.ToBoolean(row.ItemArray[3].ToString()),
                            IsRefinable = Convert.ToBoolean(row.ItemArray[4].ToString())
                        });
                    return this.managedProperties;
                }
            }
            catch (Exception ex)
            {
                // Any failure, including one bad row, is logged with only the exception message
                // and yields a new empty list; rows already added to the field stay there but are
                // not returned.
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SearchSchemaLogSource(), ResourceStrings.ManagedPropertiesLoadError(), new string[1] { ex.Message });
            }
            return new List<ManagedProperty>();
        }

        /// <summary>
        /// Sends the same metadata request as LoadManagedProperties but reads table 1, taking
        /// column 0 as the name and column 1 as the description.
        /// </summary>
        private List<SearchCategory> LoadCategories()
        {
            try
            {
                using (QueryService queryService = new QueryService((ConnectorBase)this.client))
                {
                    queryService.Url = this.client.Options.WebUrl.TrimEnd('/') + ResourceStrings.SearchQueryServicePath();
                    DataTable table = queryService.GetSearchMetadata().Tables[1];
                    foreach (DataRow row in table.Rows)
                        this.categories.Add(new SearchCategory()
                        {
                            Name = row.ItemArray[0].ToString(),
                            Description = row.ItemArray[1].ToString()
                        });
                    return this.categories;
                }
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SearchSchemaLogSource(), ResourceStrings.CategoriesLoadError(), new string[1] { ex.Message });
            }
            return new List<SearchCategory>();
        }

        public void Initialize()
        {
            this.probe.ExecuteProbe();
        }

        public abstract class ServiceProbeBase
        {
            protected readonly SharePointClient context;
            protected readonly SearchSchemaLoader owner;

            internal abstract void ExecuteProbe();

            internal ServiceProbeBase(SearchSchemaLoader owner, SharePointClient context)
            {
                this.context = context;
                this.owner = owner;
            }
        }

        public sealed class SearchServiceProbe : ServiceProbeBase
        {
            internal SearchServiceProbe(SearchSchemaLoader owner, SharePointClient context)
              : base(owner, context)
            {
            }

            /// <summary>
            /// Outcome trace: if Status() succeeds at the query service path, ServiceType becomes
            /// EnterpriseSearch; if that fails but the standard search path answers,
            /// StandardSearch; if both fail it stays None. Each failed attempt is logged with its
            /// service label.
            /// </summary>
            internal override void ExecuteProbe()
            {
                QueryService queryService = null;
                string status = string.Empty;
                // Reset before any request so that failing on both endpoints leaves None instead
                // of the EnterpriseSearch default.
                this.owner.ServiceType = SearchServiceType.None;
                string errorMessage = string.Empty;
                try
                {
                    try
                    {
                        // Unlike the loaders, this service object starts empty and gets the
                        // client's cookies and credentials copied onto it, and the web URL is used
                        // without trimming a trailing slash.
                        queryService = new QueryService();
                        queryService.Url = this.context.Options.WebUrl + ResourceStrings.SearchQueryServicePath();
                        queryService.CookieContainer = this.context.ClientHandler.CookieContainer;
                        queryService.Credentials = this.context.ClientHandler.Credentials;
                        status = queryService.Status();
                        this.owner.ServiceType = SearchServiceType.EnterpriseSearch;
                    }
                    catch (Exception ex1)
                    {
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SearchProbeLogSource(), ResourceStrings.SearchProbeError(), new string[2]
                        {
              ResourceStrings.EnterpriseSearchLabel(),
              ex1.Message
                        });
                        try
                        {
                            queryService.Url = this.context.Options.WebUrl + ResourceStrings.StandardSearchServicePath();
                            status = queryService.Status();
                            this.owner.ServiceType = SearchServiceType.StandardSearch;
                        }
                        catch (Exception ex2)
                        {
                            errorMessage = ex2.Message;
                            // Each separator in errorMessage becomes two line breaks, so "A<sep>B"
                            // turns into A, a blank line, then B; the log call below still
                            // receives the raw message.
                            if (ex2.Message.Contains(ResourceStrings.MessageSeparator()))
                                errorMessage = ex2.Message.Replace(ResourceStrings.MessageSeparator(), Environment.NewLine + Environment.NewLine);
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SearchProbeLogSource(), ResourceStrings.SearchProbeError(), new string[2]
                            {
                ResourceStrings.StandardSearchLabel(),
                ex2.Message
                            });
                        }
                    }
                }
                finally
                {
                    // Disposed whether or not either endpoint answered.
                    if (queryService != null)
                    {
                        queryService.Dispose();
                        queryService = null;
                    }
                }
            }
        }
    }
}
