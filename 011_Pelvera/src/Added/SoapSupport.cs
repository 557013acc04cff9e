// Missing client-side pieces of the SOAP proxies of this part: the configurator contracts, the
// service address, the data types of the SiteData, Authentication and taxonomy services, and the
// task-based helpers that the files call beside those they hold (same subscribe/start/complete
// pattern as ListsHelper).
using System;
using System.ComponentModel;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Serialization;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    /// <summary>A configurator that is also a refreshable SharePoint context.</summary>
    public interface ISoapWebRequestConfigurator : ISoapRequestConfigurator
    {
    }

    public interface IHttpWebRequestConfiguration
    {
        bool IncludeFormsAuthAcceptedHeader { get; set; }
    }

    /// <summary>Builds a web service address (/_vti_bin/NAME) under the configurator's web.</summary>
    internal static class SoapEndpoint
    {
        public static string GetServiceUrl(ISoapRequestConfigurator configurator, string asmx)
        {
            Uri web = null;
            if (configurator is HttpClient client)
                web = client.BaseAddress;
            if (web == null)
                return null;
            return web.AbsoluteUri.TrimEnd('/') + "/_vti_bin/" + asmx;
        }
    }
}

namespace Pelvera.SharePoint.Core.Extensions
{
    public static partial class SoapExtension
    {
        /// <summary>
        /// Completes the task from an event-based call of a context-bound proxy, through the first
        /// commit's App.Helpers.AsyncHelpers.RunConfiguredAsync (a failed call is reissued after the
        /// context is refreshed; otherwise the failure is handed on).
        /// </summary>
        public static Task TransferCompletion<T>(this SoapRequestCompletionSource<T> tcs, AsyncCompletedEventArgs e,
            ISoapRequestConfigurator configurator, Func<T> getResult, Action remove, Action retry)
        {
            return App.Helpers.AsyncHelpers.RunConfiguredAsync(tcs, e, configurator, getResult, remove, retry);
        }

        /// <summary>Refreshes the context behind the configurator (AsyncHelpers.RefreshSitesAsync).</summary>
        public static Task<bool> RefreshContextAsync(this ISoapRequestConfigurator configurator)
        {
            return App.Helpers.AsyncHelpers.RefreshSitesAsync(configurator);
        }
    }
}

namespace Pelvera.SharePoint.Core.SiteDataManagement
{
    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class _sListMetadata
    {
        public string ID { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public string BaseType { get; set; }
        public string BaseTemplate { get; set; }
        public string DefaultViewUrl { get; set; }
        public DateTime LastModified { get; set; }
        public string Author { get; set; }
        public bool InheritedSecurity { get; set; }
        public string Permissions { get; set; }
        public string RootFolder { get; set; }
    }

    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class _sProperty
    {
        public string Name { get; set; }
        public string Title { get; set; }
        public string Type { get; set; }
    }

    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class _sWebMetadata
    {
        public string WebID { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public string Author { get; set; }
        public uint Language { get; set; }
        public DateTime LastModified { get; set; }
        public bool InheritedSecurity { get; set; }
        public string Permissions { get; set; }
        public string DefaultHomePage { get; set; }
    }

    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class _sWebWithTime
    {
        public string Url { get; set; }
        public DateTime LastModified { get; set; }
    }

    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class _sListWithTime
    {
        public string InternalName { get; set; }
        public DateTime LastModified { get; set; }
        public bool IsEmpty { get; set; }
    }

    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class _sFPUrl
    {
        public string Url { get; set; }
        public DateTime LastModified { get; set; }
        public bool IsFolder { get; set; }
    }

    /// <summary>A list's SiteData metadata and properties, as GetList returns them.</summary>
    public class ListMetadata
    {
        public _sListMetadata _listMetadata;
        public _sProperty[] sproperty;
    }

    /// <summary>A web's SiteData metadata, sub-webs, lists, roles and URLs, as GetWeb returns them.</summary>
    public class WebMetadata
    {
        public _sWebMetadata _webMetadata;
        public _sWebWithTime[] _websTime;
        public _sListWithTime[] _listsTime;
        public string _roles;
        public string[] _groupRoles;
        public string[] _userRoles;
        public _sFPUrl[] _fpUrls;
    }

    public partial class GetChangesCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetChangesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[0];
            }
        }
    }
}

namespace Pelvera.SharePoint.Core.AuthenticationManagement
{
    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public enum AuthenticationMode
    {
        Windows,
        Passport,
        Forms,
        None,
    }

    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public enum LoginErrorCode
    {
        NoError,
        NotInFormsAuthenticationMode,
        PasswordNotMatch,
    }

    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class LoginResult
    {
        public string CookieName { get; set; }
        public LoginErrorCode ErrorCode { get; set; }
        public int TimeoutSeconds { get; set; }
    }
}

namespace Pelvera.SharePoint.Core.TaxonomyManagement
{
    [Serializable, XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/")]
    public enum StringMatchOption
    {
        StartsWith,
        ExactMatch,
    }
}

namespace Pelvera.SharePoint.Core.ListManagement
{
    public static partial class ListsHelper
    {
        public static Task<XmlNode> GetAllListInformationAsync(this Lists service)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetListCollectionCompletedEventHandler handler = null;
            handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
                () => service.GetListCollectionCompleted -= handler);
            service.GetListCollectionCompleted += handler;
            try { service.GetListCollectionAsync(tcs); }
            catch { service.GetListCollectionCompleted -= handler; tcs.TrySetCanceled(); throw; }
            return tcs.Task;
        }

        public static Task<XmlNode> GetListInformationAsync(this Lists service, string listName)
        {
            return ListsHelper.GetListAsync(service, listName);
        }

        public static Task<XmlNode> GetListContentTypesAsync(this Lists service, string listName)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetListContentTypesCompletedEventHandler handler = null;
            handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
                () => service.GetListContentTypesCompleted -= handler);
            service.GetListContentTypesCompleted += handler;
            try { service.GetListContentTypesAsync(listName, string.Empty, tcs); }
            catch { service.GetListContentTypesCompleted -= handler; tcs.TrySetCanceled(); throw; }
            return tcs.Task;
        }

        public static Task<XmlNode> GetListContentTypeInformationAsync(this Lists service, string listName, string contentTypeId)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetListContentTypeCompletedEventHandler handler = null;
            handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
                () => service.GetListContentTypeCompleted -= handler);
            service.GetListContentTypeCompleted += handler;
            try { service.GetListContentTypeAsync(listName, contentTypeId, tcs); }
            catch { service.GetListContentTypeCompleted -= handler; tcs.TrySetCanceled(); throw; }
            return tcs.Task;
        }

        public static Task<XmlNode> GetVersionCollectionAsync(this Lists service, string listId, string itemId, string fieldName)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetVersionCollectionCompletedEventHandler handler = null;
            handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
                () => service.GetVersionCollectionCompleted -= handler);
            service.GetVersionCollectionCompleted += handler;
            try { service.GetVersionCollectionAsync(listId, itemId, fieldName, tcs); }
            catch { service.GetVersionCollectionCompleted -= handler; tcs.TrySetCanceled(); throw; }
            return tcs.Task;
        }

        public static Task<XmlNode> GetAttachmentCollectionAsync(this Lists service, string listName, string itemId)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetAttachmentCollectionCompletedEventHandler handler = null;
            handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
                () => service.GetAttachmentCollectionCompleted -= handler);
            service.GetAttachmentCollectionCompleted += handler;
            try { service.GetAttachmentCollectionAsync(listName, itemId, tcs); }
            catch { service.GetAttachmentCollectionCompleted -= handler; tcs.TrySetCanceled(); throw; }
            return tcs.Task;
        }

        public static Task<XmlNode> GetAttachmentCollectionAsync(this Lists service, Guid listId, string itemId)
        {
            return ListsHelper.GetAttachmentCollectionAsync(service, listId.ToString(), itemId);
        }
    }
}

namespace Pelvera.SharePoint.Core.VersionManagement
{
    public static class VersionsHelper
    {
        /// <summary>Gets the version history of the file at fileName (server-relative or full URL).</summary>
        public static Task<XmlNode> GetVersionInformationAsync(this Versions service, string fileName)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetVersionsCompletedEventHandler handler = null;
            handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
                () => service.GetVersionsCompleted -= handler);
            service.GetVersionsCompleted += handler;
            try { service.GetVersionsAsync(fileName, tcs); }
            catch { service.GetVersionsCompleted -= handler; tcs.TrySetCanceled(); throw; }
            return tcs.Task;
        }
    }
}

namespace Pelvera.SharePoint.Core.EnterpriseSearchManagement
{
    public static class SearchHelper
    {
        /// <summary>Runs a search query packet and returns the response packet.</summary>
        public static Task<string> QueryAsync(this QueryService service, string queryXml)
        {
            var tcs = SoapExtension.CreateSource<string>();
            QueryCompletedEventHandler handler = null;
            handler = (sender, e) => SoapExtension.TransferCompletion(tcs, e, () => e.Result,
                () => service.QueryCompleted -= handler);
            service.QueryCompleted += handler;
            try { service.QueryAsync(queryXml, tcs); }
            catch { service.QueryCompleted -= handler; tcs.TrySetCanceled(); throw; }
            return tcs.Task;
        }
    }
}
