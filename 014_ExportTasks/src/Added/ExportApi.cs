// The export engine's SharePoint model (namespace ExportApi, missing from the first commit). Its callers in 014 ask
// for the same things as Pelvera.SharePoint.Core's REST model under other names, so each type here is a thin
// handle on 011's class and each member hands on to it: ExportHooks = SPClaimsContext (the signed-in site
// context), ExportContext = SPWebCache (a web), ExportOptions = SPListCache (a list), ExportContext2 =
// SPFieldCache (a column), FieldCellValue = SPFieldValue (a column's value), ItemDetails = SPPrincipalCache (a user). Two handles on the same object are
// equal. Members are added as the files that call them come into the build.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core;
using SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode;

namespace ExportApi
{
    /// <summary>A handle on an object of 011's model; handles on one object are equal.</summary>
    public abstract class ModelHandle<T> where T : class
    {
        internal readonly T Target;

        protected ModelHandle(T target)
        {
            Target = target ?? throw new ArgumentNullException(nameof(target));
        }

        public override bool Equals(object obj) => obj is ModelHandle<T> other && ReferenceEquals(other.Target, Target);

        public override int GetHashCode() => Target.GetHashCode();
    }

    public partial class ExportHooks : ModelHandle<SPClaimsContext>, ISoapRequestConfigurator
    {
        internal ExportHooks(SPClaimsContext context) : base(context)
        {
        }

        internal SPClaimsContext Context => Target;

        /// <summary>The XML namespaces of SharePoint's REST answers.</summary>
        public static XmlNamespaceManager DefaultNamespaces => SPClaimsContext.DefaultNamespaces;

        /// <summary>The window that owns the browser sign-in dialog.</summary>
        public static System.Windows.Forms.Form ParentWindow { get; set; }

        /// <summary>Signs in with a browser session's cookies.</summary>
        public static async Task<ExportHooks> CreateAsync(string url, SPAuthenticationMode mode, CookieContainer cookies)
        {
            return new ExportHooks(await SPClaimsContext.CreateContextAsync(url, cookies));
        }

        /// <summary>Signs in with credentials.</summary>
        public static async Task<ExportHooks> CreateAsync(string url, SPAuthenticationMode mode, ICredentials credentials)
        {
            return new ExportHooks(await SPClaimsContext.CreateContextAsync(url, credentials));
        }

        /// <summary>The cookies of the browser sign-in; with showLogin the sign-in dialog may open.</summary>
        public static Task<CookieContainer> LoadCookiesAsync(string url, bool showLogin) => SPClaimsContext.GetCookiesAsync(url, showLogin);

        /// <summary>The forms sign-in cookie.</summary>
        public static Cookie GetAuthCookie(string url, SPAuthenticationMode mode, ICredentials credentials) => SPClaimsContext.GetCookie(url, mode, credentials);

        /// <summary>Waits while the server throttles requests; the buffered processors call it before each
        /// batch.</summary>
        public static void BeforeExecution() => SPClaimsContext.WaitIfThrottled();

        public static void AwaitThrottling() => BeforeExecution();

        /// <summary>A finished task, for the steps that have nothing to wait for.</summary>
        public static Task CompletedTask => Task.CompletedTask;

        public SPVersionFamily GetVersionFamily() => Context.Version;

        // The web service proxies (UserGroup, ...) are configured by the signed-in context.
        void ISoapRequestConfigurator.Configure(System.Web.Services.Protocols.SoapHttpClientProtocol protocol) => ((ISoapRequestConfigurator)Context).Configure(protocol);

        void ISoapRequestConfigurator.Configure(WebRequest request) => ((ISoapRequestConfigurator)Context).Configure(request);

        void ISoapRequestConfigurator.SetCookies(System.Web.Services.Protocols.SoapHttpClientProtocol protocol) => ((ISoapRequestConfigurator)Context).SetCookies(protocol);

        public ClientContext CreateClientContext(string url) => Context.CreateClientContext(url);

        public Task<XPathDocument> GetXmlAsync(string url) => Context.GetDocumentAsyncWithRetry(url);

        public Task<XPathDocument> GetXPathDocumentAsync(string url, CancellationToken token) => Context.GetDocumentAsync(url, token);

        /// <summary>The web the context was signed in to.</summary>
        public ExportContext GetRootWeb() => new ExportContext(Context.Web);

        /// <summary>The web at the address, or the nearest web above it; null when none answers.</summary>
        public async Task<ExportContext> OpenWebAsync(string url)
        {
            SPWebCache web = await Context.GetWebAsync(url);
            return web == null ? null : new ExportContext(web);
        }
    }

    public partial class ExportContext : ModelHandle<SPWebCache>
    {
        internal ExportContext(SPWebCache web) : base(web)
        {
        }

        internal SPWebCache Web => Target;

        public string GetUrl() => Web.Url;

        public string GetWebUrl() => Web.Url;

        public string GetSiteUrl() => Web.Url;

        public Guid GetId() => Web.ID;

        /// <summary>The web's id, which the log entries about it carry.</summary>
        public Guid GetLogTarget() => Web.ID;

        public string GetTitle() => Web.Title;

        public string GetName() => Web.Title;

        // The names the site rule (RuleMetadataExporter), the site exporter (ItemExporter4) and the path resolver
        // read the web by: its id, title, server-relative URL and URL.
        public Task<string> WebID => Task.FromResult(Web.ID.ToString());

        public Task<string> WebServerRelativeURL => Task.FromResult(Web.ServerRelativeUrl);

        public string GetObjectUrl() => Web.Url;

        public Guid GetObjectId() => Web.ID;

        public string ReadTitle() => Web.Title;

        public string GetServerRelativePath() => Web.ServerRelativeUrl;

        public ExportHooks GetHooks() => new ExportHooks(Web.Context);

        /// <summary>Whether the web breaks permission inheritance.</summary>
        public async Task<bool> HasUniquePermissionsAsync()
        {
            using (ClientContext context = Web.Context.CreateClientContext(Web.Url))
            {
                context.Load(context.Web, w => w.HasUniqueRoleAssignments);
                await context.ExecuteQueryAsync();
                return context.Web.HasUniqueRoleAssignments;
            }
        }

        /// <summary>The list with this id, read; null when the web has none.</summary>
        public async Task<ExportOptions> GetListByIdAsync(Guid id)
        {
            var list = new SPListCache(Web.Context, Web, id);
            await list.MountAsync();
            return new ExportOptions(list);
        }

        /// <summary>The list whose root folder is at or above the address; null when there is none.</summary>
        public async Task<ExportOptions> GetListByUrlAsync(Uri url)
        {
            Guid id;
            using (ClientContext context = Web.Context.CreateClientContext(Web.Url))
            {
                ListCollection lists = context.Web.Lists;
                context.Load(lists, all => all.Include(l => l.Id, l => l.RootFolder.ServerRelativeUrl));
                await context.ExecuteQueryAsync();
                string path = Uri.UnescapeDataString(url.AbsolutePath).TrimEnd('/') + "/";
                List found = lists.ToList()
                    .Where(l => path.StartsWith(l.RootFolder.ServerRelativeUrl.TrimEnd('/') + "/", StringComparison.InvariantCultureIgnoreCase))
                    .OrderByDescending(l => l.RootFolder.ServerRelativeUrl.Length)
                    .FirstOrDefault();
                if (found == null)
                {
                    return null;
                }
                id = found.Id;
            }
            return await GetListByIdAsync(id);
        }
    }

    public partial class ExportOptions : ModelHandle<SPListCache>
    {
        internal ExportOptions(SPListCache list) : base(list)
        {
        }

        internal SPListCache List => Target;

        public Guid GetId() => List.ID;

        public Guid GetListId() => List.ID;

        /// <summary>The list's id, which the log entries of the item and folder rules carry.</summary>
        public Guid GetTaskName() => List.ID;

        public Task<SPListTemplateType> GetListTemplateTypeAsync() => Task.FromResult(List.BaseTemplate);

        public string GetTitle() => List.Title;

        public string GetName() => List.Title;

        // The names the site exporter logs a list by: its id and title.
        public Guid GetObjectId() => List.ID;

        public string GetListTitle() => List.Title;

        public int GetItemCount() => List.ItemCount;

        /// <summary>The size of the list's files in bytes.</summary>
        public long GetTotalSize() => List.TotalSize();

        public SPBaseType GetBaseType() => List.BaseType;

        public ExportHooks GetHooks() => new ExportHooks(List.ParentWeb.Context);

        /// <summary>The web that holds the list.</summary>
        public ExportContext GetConnection() => new ExportContext(List.ParentWeb);

        public ExportContext GetWeb() => new ExportContext(List.ParentWeb);

        public Task<bool> HasUniquePermissionsAsync() => List.HasUniquePermission;

        public Task<string> GetServerRelativeUrlAsync() => Task.FromResult(List.ServerRelativeUrl);

        public Task<string> GetRootFolderUrlAsync() => Task.FromResult(new Uri(new Uri(List.ParentWeb.Url), List.ServerRelativeUrl).AbsoluteUri);

        /// <summary>The list's columns as read when the list was mounted.</summary>
        public IList<ExportContext2> GetFields() => List.CachedFields.Select(f => new ExportContext2(f) { OwnerList = this }).ToList();

        public Task<IList<ExportContext2>> GetFieldsAsync() => Task.FromResult(GetFields());
    }

    public partial class ExportContext2 : ModelHandle<SPFieldCache>
    {
        internal ExportContext2(SPFieldCache field) : base(field)
        {
        }

        internal SPFieldCache Field => Target;

        public string GetInternalName() => Field.InternalName;

        public string GetDisplayName() => Field.DisplayName;

        public string GetTypeName() => Field.FieldType;

        public string GetFieldType() => Field.FieldType;

        // The names the metadata writers, resolvers and rules of the other versions read a column by (the same
        // names as on the 013 remote model's columns): type name, type kind, hidden, from the base type,
        // choices, currency locale.
        public string GetFieldTypeName() => Field.FieldType;

        public FieldType GetTypeKind() => (FieldType)Field.FieldTypeKind;

        public bool IsFieldHidden() => Field.Hidden;

        public bool IsColumnHidden() => Field.Hidden;

        public bool IsFromBaseType() => Field.FromBaseType;

        public List<string> GetChoices() => Field.Choices;

        public int GetCurrencyLocaleId() => Field.CurrencyLocaleId;

        public bool IsHidden() => Field.Hidden;

        /// <summary>A column the list's users added (not one of its type's own).</summary>
        public bool IsCustomField() => Field.IsUserDefined;
    }

    public class FieldCellValue : ModelHandle<SPFieldValue>
    {
        internal FieldCellValue(SPFieldValue value) : base(value)
        {
        }

        public string ValueText => Target.ValueText;

        public string RawText => Target.RawText;
    }

    /// <summary>A site user or group as the item model resolves it (011's SPPrincipalCache).</summary>
    public class ItemDetails : ModelHandle<SPPrincipalCache>
    {
        internal ItemDetails(SPPrincipalCache principal) : base(principal)
        {
        }

        public string Title => Target.Title;

        public string Email => Target.Email;
    }

    /// <summary>A list item or file being exported (the item model's callers' view of it).</summary>
    public interface IExportItem
    {
        Task<Guid> GetTaskIdAsync();
        string GetName();
        string GetTitle();
        string GetCreated();
        string GetModified();
        ExportOptions GetList();
        Task<Dictionary<ExportContext2, FieldCellValue>> GetFieldValuesAsync();
    }

    /// <summary>A view of the list being exported.</summary>
    public interface IListItem
    {
        string GetTitle();
        string GetId();
        /// <summary>The view's schema (its query and fields).</summary>
        string GetSchemaXml();
        Task<List<string>> GetViewFieldsAsync();
        string GetName();
        bool IsHidden();
        bool IsDefault();
        /// <summary>Reads the view's schema and fields.</summary>
        Task LoadAsync();
    }
}

namespace ExcelExport
{
    internal static class FieldListExtensions
    {
        /// <summary>The column with this internal name, or null.</summary>
        internal static ExportApi.ExportContext2 Find(this IEnumerable<ExportApi.ExportContext2> fields, string internalName)
        {
            return fields?.FirstOrDefault(f => f.GetInternalName() == internalName);
        }
    }
}
