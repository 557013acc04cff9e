/*
 * Finds out which SharePoint search web service a site answers on, and reads search metadata from
 * it. The constructor creates a SOAP handler and two Lazy loaders. Managed properties and scopes
 * are each fetched on first access to their collection, both from GetSearchMetadata on the site's
 * search.asmx. The first table of the returned DataSet becomes managed properties and the second
 * becomes scopes. GetSearchService runs the handler, which probes search.asmx and then
 * spsearch.asmx and writes the outcome into SearchServiceType; the loaders do not read that value.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Security;
using System.Web.Services.Protocols;
using Pelvera.SharePoint.Core.EnterpriseSearchManagement;
using Pelvera.SharePoint.Core.Utilities;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Filled by GetScopes from the second metadata table: display name from column 0, description
    /// from column 1.
    /// </summary>
    public class Scope
    {
        public string _description;
        public string _displayName;
        public string _id;
    }

    /// <summary>
    /// Filled by GetManagedPropterties from the first metadata table, columns 0 to 4 in the order
    /// name, description, type, retrievable, full-text queryable.
    /// </summary>
    public class ManagedProperty
    {
        public string _propertyName;
        public string _description;
        public bool _fullTextQueryable;
        public bool _retrievable;
        public string _type;
    }

    public class SPSearchService
    {
        /// <summary>
        /// Represents the search service.
        /// </summary>
        public SearchServiceType SearchServiceType =
            SearchServiceType.EnterpriseSearch;
        /// <summary>
        /// Created once in the constructor with this instance as its target, so detection writes
        /// straight into this object's SearchServiceType.
        /// </summary>
        private readonly HandlerBase handler;
        internal readonly SPClaimsContext context;
        /// <summary>
        /// Each Lazy runs its loader at most once under the default thread-safe mode. Because the
        /// loaders catch every exception, a failed fetch leaves an empty list that stays cached for
        /// the life of the instance.
        /// </summary>
        private readonly Lazy<List<ManagedProperty>> lazyManagedProperties;
        private readonly Lazy<List<Scope>> lazyScopes;
        /// <summary>
        /// Backing lists that the loaders append to and return; the Lazy wrappers ensure each is
        /// filled by one call only.
        /// </summary>
        private List<ManagedProperty> _managedPropertyCollection = new List<ManagedProperty>();
        private List<Scope> _scopeCollection = new List<Scope>();
        /// <summary>
        /// Lists the ManagedProperty collection.
        /// </summary>
        public List<Pelvera.SharePoint.Core.ManagedProperty> ManagedPropertyCollection
        {
            get
            {
                return lazyManagedProperties.Value;
            }
        }

        /// <summary>
        /// Lists the scope collection.
        /// </summary>
        public List<Pelvera.SharePoint.Core.Scope> ScopeCollection
        {
            get
            {
                return lazyScopes.Value;
            }
        }
        /// <summary>
        /// Initializes an instance of the SPSearchService Class.
        /// </summary>
        /// <param name="context">SPClaimsContent object.<see cref="SPClaimsContext"/>.</param>
        public SPSearchService(SPClaimsContext context)
        {
            // The handler receives this instance, so it must be created after the context is
            // stored; the loaders only run later, on first access.
            this.context = context;
            handler = new SoapHandler(this, context);
            lazyManagedProperties = new Lazy<List<Pelvera.SharePoint.Core.ManagedProperty>>(() => { return GetManagedPropterties(); });
            lazyScopes = new Lazy<List<Pelvera.SharePoint.Core.Scope>>(() => { return GetScopes(); });
        }

        /// <summary>
        /// Opens a QueryService proxy for the context, points it at the web's search.asmx and turns
        /// each row of table 0 into a ManagedProperty. Convert.ToBoolean on columns 3 and 4 throws
        /// FormatException for text that is not a Boolean string. That exception, like a SOAP or
        /// network failure, is logged, and a new empty list is returned instead of the partly
        /// filled field.
        /// </summary>
        private List<Pelvera.SharePoint.Core.ManagedProperty> GetManagedPropterties()
        {
            try
            {
                using (var proxy = new QueryService(this.context))
                {
                    // TrimEnd keeps a web URL that ends in '/' from producing a double slash
                    // before _vti_bin.
                    proxy.Url = this.context.Web.Url.TrimEnd('/') + "/_vti_bin/search.asmx";

                    DataSet myDataSet = proxy.GetSearchMetadata();

                    foreach (DataRow metaDataRow in myDataSet.Tables[0].Rows)
                    {
                        _managedPropertyCollection.Add(new ManagedProperty
                        {
                            _propertyName = metaDataRow.ItemArray[0].ToString(),
                            _description = metaDataRow.ItemArray[1].ToString(),
                            _type = metaDataRow.ItemArray[2].ToString(),
                            _retrievable = Convert.ToBoolean(metaDataRow.ItemArray[3].ToString()),
                            _fullTextQueryable = Convert.ToBoolean(metaDataRow.ItemArray[4].ToString())
                        });
                    }

                    return _managedPropertyCollection;
                }
            }
            catch (Exception ex)
            {
                Diagnostics.Diagnostics.Current.WriteError(Guid.Empty, "SPClaimsContext", "GetManagedProperties", ex.Message);
            }
            return new List<ManagedProperty>();
        }

        /// <summary>
        /// Makes the same call as GetManagedPropterties but reads table 1, so opening both
        /// collections issues GetSearchMetadata twice. Errors are logged under the GetScopes name
        /// and yield a new empty list.
        /// </summary>
        private List<Pelvera.SharePoint.Core.Scope> GetScopes()
        {
            try
            {
                using (var proxy = new QueryService(this.context))
                {
                    proxy.Url = context.Web.Url.TrimEnd('/') + "/_vti_bin/search.asmx";

                    DataSet myDataSet = proxy.GetSearchMetadata();

                    foreach (DataRow metaDataRow in myDataSet.Tables[1].Rows)
                    {
                        _scopeCollection.Add(new Scope
                        {
                            _displayName = metaDataRow.ItemArray[0].ToString(),
                            _description = metaDataRow.ItemArray[1].ToString()
                        });
                    }

                    return _scopeCollection;
                }
            }
            catch (Exception ex)
            {
                Diagnostics.Diagnostics.Current.WriteError(Guid.Empty, "SPClaimsContext", "GetScopes", ex.Message);
            }
            return new List<Scope>();
        }

        /// <summary>
        /// Runs detection through the handler; until it is called, SearchServiceType still holds
        /// its EnterpriseSearch initializer.
        /// </summary>
        public void GetSearchService()
        {
            handler.DetectSearchService();
        }
        public sealed class SoapHandler : HandlerBase
        {
            internal SoapHandler(SPSearchService idcard, SPClaimsContext context)
                : base(idcard, context) { }
            internal override void DetectSearchService()
            {
                QueryService proxy = null;
                // Reset to None first so that, if both probes fail, the field reports no service
                // rather than an earlier result.
                this._idCard.SearchServiceType = SearchServiceType.None;
                try
                {
                    // Built with the parameterless constructor, so the cookies and credentials of
                    // the context's handler are copied onto it by hand, and the URL is not
                    // trimmed.
                    proxy = new QueryService();
                    proxy.Url = this._context.Web.Url + "/_vti_bin/search.asmx";
                    proxy.CookieContainer = this._context.Handler.CookieContainer;
                    proxy.Credentials = this._context.Handler.Credentials;

                    // Only whether Status throws matters: its return value is ignored, and a
                    // completed call marks enterprise search as present.
                    proxy.Status();

                    this._idCard.SearchServiceType = SearchServiceType.EnterpriseSearch;
                }
                catch (Exception ossException)
                {
                    Diagnostics.Diagnostics.Current.WriteError(Guid.Empty, "SPSearchService.SoapHandler", "GetSearchService", "Enterprise search detection failed", ossException.Message);
                    // Before we say we can't find a search service, try again with the Standard Search Service.
                    try
                    {
                        // Reuses the same proxy with the standard search endpoint; if this also
                        // throws, SearchServiceType stays None.
                        proxy.Url = this._context.Web.Url + "/_vti_bin/spsearch.asmx";
                        proxy.Status();

                        this._idCard.SearchServiceType = SearchServiceType.StandardSearch;
                    }
                    catch (Exception priorEx)
                    {
                        Diagnostics.Diagnostics.Current.WriteError(Guid.Empty, "SPSearchService.SoapHandler", "GetSearchService", "Standard search detection also failed", priorEx.Message);
                    }
                }
                finally
                {
                    // Disposes the proxy on every path out of the probes.
                    if (proxy != null)
                    {
                        proxy.Dispose();
                        proxy = null;
                    }
                }
            }
        }
        /// <summary>
        /// Abstract detection strategy holding the context and the owning SPSearchService; its
        /// internal constructor keeps subclasses inside this assembly.
        /// </summary>
        public abstract class HandlerBase
        {
            protected readonly SPClaimsContext _context;
            protected readonly SPSearchService _idCard;
            internal HandlerBase(SPSearchService idcard, SPClaimsContext context)
            {
                _context = context;
                _idCard = idcard;
            }

            internal abstract void DetectSearchService();
        }
    }
}
