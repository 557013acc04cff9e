using System;
using System.Threading.Tasks;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core.SiteDataManagement
{
    /// <summary>
    /// Provides helper methods for handling SharePoint site data operations.
    /// </summary>
    public static class SiteDataHelper
    {
        /// <summary>
        /// Retrieves the site and web URLs using the provided SiteData service and URL.
        /// </summary>
        /// <param name="service">The SiteData service.</param>
        /// <param name="url">The URL to retrieve site and web information from.</param>
        /// <returns>
        /// A <see cref="Task{Tuple{string, string}}"/> that represents the asynchronous operation.
        /// The task result contains a tuple with the site URL and web URL.
        /// </returns>
        public static async Task<Tuple<string, string>> GetSiteAndWebUrlsAsync(this SiteData service, string url)
        {
            SoapRequestCompletionSource<Tuple<string, string>> tcs = SoapExtension.CreateSource<Tuple<string, string>>();

            // Assigned in two steps because a lambda cannot refer to the variable it is being
            // assigned to.
            GetSiteAndWebCompletedEventHandler handler = null;

            // The handler is declared first and assigned here so the lambdas can refer to it and
            // unsubscribe themselves; the last callback re-issues the same request with the same
            // state object, so a retry completes the same tcs and stays subscribed.
            handler = async (sender, e) => await SoapExtension.TransferCompletion(tcs, e, service.Configurator,
                    () => new Tuple<string, string>(e.strSite ?? string.Empty, e.strWeb ?? string.Empty),
                    () => service.GetSiteAndWebCompleted -= handler,
                    () =>
                    {
                        // Reset the web service resource to issue another request.
                        service.Configurator.Configure(service);

                        service.GetSiteAndWebAsync(url, tcs);
                    });

            try
            {
                // Subscribe before starting the call, so a reply that arrives at once still finds
                // the handler.
                service.GetSiteAndWebCompleted += handler;

                // The tcs is passed as user state, which ties each completion event back to this
                // request when several calls share the service's event.
                service.GetSiteAndWebAsync(url, tcs);
            }
            catch (Exception)
            {
                // The context is refreshed even though this call is abandoned, so the next call on
                // this service starts with a fresh sign-in; a failed refresh is only logged.
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                {
                    TraceHelper.GetLogger().WriteWarning(
                        Guid.Empty, nameof(SiteDataHelper),
                        nameof(GetSiteAndWebUrlsAsync));
                }

                // Without this the handler would stay attached to the shared service event and
                // fire for later requests.
                service.GetSiteAndWebCompleted -= handler;

                // TrySetCanceled is used because a completion might already have reached the
                // source, and a second Set call would throw.
                tcs.TrySetCanceled();

                // Rethrow keeps the original stack trace; the caller sees the start failure, not
                // the cancellation.
                throw;
            }

            // Awaiting here returns the mapped result, or the fault or cancellation that
            // TransferCompletion puts on the source.
            return await tcs.Task;
        }

        /// <summary>
        /// Gets the list ID from the specified URL using the provided site data service.
        /// </summary>
        /// <param name="service">The site data service used to make the request.</param>
        /// <param name="url">The URL from which to retrieve the list ID.</param>
        /// <returns>A task representing the asynchronous operation. The task result contains the list ID as a string.</returns>
        public static async Task<string> GetListIdFromUrlAsync(this SiteData service, string url)
        {
            SoapRequestCompletionSource<string> tcs = SoapExtension.CreateSource<string>();

            GetURLSegmentsCompletedEventHandler handler = null;

            // Null segments become empty strings, so callers always get a non-null list ID, and a
            // URL that is not in a list yields an empty string.
            handler = async (sender, e) => await SoapExtension.TransferCompletion(tcs, e, service.Configurator,
                    () => e.strListID ?? string.Empty,
                    () => service.GetURLSegmentsCompleted -= handler,
                    () =>
                    {
                        // Reset the web service resource to issue another request.
                        service.Configurator.Configure(service);

                        // The retry reuses the captured url, so a re-issued request asks for the
                        // same segments.
                        service.GetURLSegmentsAsync(url, tcs);
                    });

            try
            {
                service.GetURLSegmentsCompleted += handler;

                service.GetURLSegmentsAsync(url, tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                {
                    // Unlike the other methods, this warning also records the url that failed.
                    TraceHelper.GetLogger().WriteWarning(
                        Guid.Empty, nameof(SiteDataHelper),
                        nameof(GetListIdFromUrlAsync), url);
                }

                service.GetURLSegmentsCompleted -= handler;

                tcs.TrySetCanceled();

                throw;
            }

            return await tcs.Task;
        }

        /// <summary>
        /// Retrieves the site URL and ID from the specified URL using the provided <see cref="SiteData"/> service.
        /// </summary>
        /// <param name="service">The <see cref="SiteData"/> service.</param>
        /// <param name="url">The URL to retrieve the site URL and ID from.</param>
        /// <returns>
        /// A <see cref="Task"/> representing the asynchronous operation. The task result contains a <see cref="Tuple{T1, T2}"/> with the site URL and ID.
        /// </returns>
        public static async Task<Tuple<string, string>> GetSiteUrlAndIdAsync(this SiteData service, string url)
        {
            SoapRequestCompletionSource<Tuple<string, string>> tcs = SoapExtension.CreateSource<Tuple<string, string>>();

            GetSiteUrlCompletedEventHandler handler = null;

            // Null values become empty strings, so both tuple items are always non-null.
            handler = async (sender, e) => await SoapExtension.TransferCompletion(tcs, e, service.Configurator,
                    () => new Tuple<string, string>(e.siteUrl ?? string.Empty, e.siteId ?? string.Empty),
                    () => service.GetSiteUrlCompleted -= handler,
                    () =>
                    {
                        // Reset the web service resource to issue another request.
                        service.Configurator.Configure(service);

                        service.GetSiteUrlAsync(url, tcs);
                    });

            try
            {
                service.GetSiteUrlCompleted += handler;

                service.GetSiteUrlAsync(url, tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                {
                    TraceHelper.GetLogger().WriteWarning(
                        Guid.Empty, nameof(SiteDataHelper),
                        nameof(GetSiteUrlAndIdAsync));
                }

                service.GetSiteUrlCompleted -= handler;

                tcs.TrySetCanceled();

                throw;
            }

            return await tcs.Task;
        }

        /// <summary>
        /// Retrieves the list metadata asynchronously using the provided SiteData service.
        /// </summary>
        /// <param name="service">The SiteData service used to retrieve the list metadata.</param>
        /// <param name="listName">The name of the list to retrieve the metadata for.</param>
        /// <returns>A task that represents the asynchronous operation and returns the list metadata.</returns>
        public static async Task<ListMetadata> GetListMetadataAsync(this SiteData service, string listName)
        {
            SoapRequestCompletionSource<ListMetadata> tcs = SoapExtension.CreateSource<ListMetadata>();

            GetListCompletedEventHandler handler = null;

            // The raw metadata and properties are copied across as they are; they are not
            // null-checked the way the string results are.
            handler = async (sender, e) => await SoapExtension.TransferCompletion(tcs, e, service.Configurator,
                    () => new ListMetadata { _listMetadata = e.sListMetadata, sproperty = e.vProperties },
                    () => service.GetListCompleted -= handler,
                    () =>
                    {
                        // Reset the web service resource to issue another request.
                        service.Configurator.Configure(service);

                        service.GetListAsync(listName, tcs);
                    });

            try
            {
                service.GetListCompleted += handler;

                service.GetListAsync(listName, tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                {
                    TraceHelper.GetLogger().WriteWarning(
                        Guid.Empty, nameof(SiteDataHelper),
                        nameof(GetListMetadataAsync));
                }

                service.GetListCompleted -= handler;

                tcs.TrySetCanceled();

                throw;
            }

            return await tcs.Task;
        }

        /// <summary>
        /// Retrieves the web metadata asynchronously.
        /// </summary>
        /// <param name="service">The site data service.</param>
        /// <returns>A task representing the asynchronous operation. The task result contains the web metadata.</returns>
        public static async Task<WebMetadata> GetWebMetadataAsync(this SiteData service)
        {
            SoapRequestCompletionSource<WebMetadata> tcs = SoapExtension.CreateSource<WebMetadata>();

            GetWebCompletedEventHandler handler = null;

            // Each reply field is copied into WebMetadata as it is, and any of them can be null if
            // the reply omits it.
            handler = async (sender, e) => await SoapExtension.TransferCompletion(tcs, e, service.Configurator,
                    () => new WebMetadata
                    {
                        _webMetadata = e.sWebMetadata,
                        _websTime = e.vWebs,
                        _listsTime = e.vLists,
                        _roles = e.strRoles,
                        _groupRoles = e.vRolesGroups,
                        _userRoles = e.vRolesUsers,
                        _fpUrls = e.vFPUrls
                    },
                    () => service.GetWebCompleted -= handler,
                    () =>
                    {
                        // Reset the web service resource to issue another request.
                        service.Configurator.Configure(service);

                        // GetWeb takes no address, so a retry sends only the tcs as state again.
                        service.GetWebAsync(tcs);
                    });

            try
            {
                service.GetWebCompleted += handler;

                service.GetWebAsync(tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                {
                    TraceHelper.GetLogger().WriteWarning(
                        Guid.Empty, nameof(SiteDataHelper),
                        nameof(GetWebMetadataAsync));
                }

                service.GetWebCompleted -= handler;

                tcs.TrySetCanceled();

                throw;
            }

            return await tcs.Task;
        }
    }
}
