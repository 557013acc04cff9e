/*
 * Turns each event-based call on the Webs SOAP proxy into an awaitable Task of XmlNode, through
 * extension methods that all follow one pattern. Each method creates a completion source,
 * subscribes a completion handler, then starts the proxy call with that source as its state. When
 * the call completes, the handler passes the source and event args to
 * SoapExtension.TransferCompletion. It also passes a result getter, an unsubscribe action and an
 * action that reconfigures the proxy and reissues the same call. If the call throws while
 * starting, the method refreshes the configurator's context, unsubscribes, cancels the source and
 * rethrows.
 */
using System;
using System.Threading.Tasks;
using System.Web.Services.Protocols;
using System.Xml;
using Pelvera.SharePoint.Core.Extensions;
using Pelvera.SharePoint.Core;
#pragma warning disable
namespace Pelvera.SharePoint.Core.WebManagement
{
    /// <summary>
    /// Static and stateless; all state lives in the Webs instance and in each call's own completion
    /// source and handler.
    /// </summary>
    public static class WebsHelper
    {
       
        /// <summary>
        /// Fetches information for the web at webUrl; the result is whatever XmlNode
        /// TransferCompletion places on the source from e.Result.
        /// </summary>
        public static async Task<XmlNode> GetWebInformationAsync(this Webs service, string webUrl)
        {
            // Each call gets its own source, which goes to the proxy as user state and to
            // TransferCompletion, so the completion can be tied back to this awaiting caller.
            var tcs = SoapExtension.CreateSource<XmlNode>();
            // Declared as null first so the lambda can refer to itself and remove itself from
            // GetWebCompleted.
            GetWebCompletedEventHandler handler = null;
            handler = async (sender, e) =>
                await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, 
                    () => service.GetWebCompleted -= handler,
                    () =>
                    {
                        // The retry action configures the proxy again before reissuing the call,
                        // and it reuses the same webUrl and source so the first await still gets
                        // the outcome.
                        service.Configurator.Configure(service);
                        service.GetWebAsync(webUrl, tcs);
                    });
            try
            {
                // The handler is subscribed before the call starts so that a completion raised
                // right away is not missed.
                service.GetWebCompleted += handler;
                service.GetWebAsync(webUrl, tcs);
            }
            catch (Exception)
            {
                // Runs only when starting the call throws synchronously; a false refresh result is
                // only logged, and the original exception is still rethrown.
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                    Logger.GetInstance().WriteWarning(Guid.Empty, "WebsHelper", "GetWebInformationAsync", Array.Empty<string>());
                // Unsubscribing here keeps a failed start from leaving a handler on the shared
                // proxy event.
                service.GetWebCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }
            // Completes only when the source is set by the completion path; the try block only
            // starts the request.
            return await tcs.Task;
        }
        /// <summary>
        /// Same pattern as GetWebInformationAsync, but it uses GetWebCollection with no arguments,
        /// so both the first call and the retry send only the source.
        /// </summary>
        public static async Task<XmlNode> GetAllWebInformationAsync(this Webs service)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetWebCollectionCompletedEventHandler handler = null;
            handler = async (sender, e) =>
                await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result,
                    () => service.GetWebCollectionCompleted -= handler,
                    () =>
                    {
                        service.Configurator.Configure(service);
                        service.GetWebCollectionAsync(tcs);
                    });
            try
            {
                service.GetWebCollectionCompleted += handler;
                service.GetWebCollectionAsync(tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                    Logger.GetInstance().WriteWarning(Guid.Empty, "WebsHelper", "GetAllWebInformationAsync", Array.Empty<string>());
                service.GetWebCollectionCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }
            return await tcs.Task;
        }
        /// <summary>
        /// Same pattern over GetContentTypes; the handler is removed from GetContentTypesCompleted
        /// both in the completion path and when starting fails.
        /// </summary>
        public static async Task<XmlNode> GetWebContentTypesAsync(this Webs service)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetContentTypesCompletedEventHandler handler = null;
            handler = async (sender, e) =>
                await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result,
                    () => service.GetContentTypesCompleted -= handler,
                    () =>
                    {
                        service.Configurator.Configure(service);
                        service.GetContentTypesAsync(tcs);
                    });
            try
            {
                service.GetContentTypesCompleted += handler;
                service.GetContentTypesAsync(tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                    Logger.GetInstance().WriteWarning(Guid.Empty, "WebsHelper", "GetWebContentTypesAsync", Array.Empty<string>());
                service.GetContentTypesCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }
            return await tcs.Task;
        }
        /// <summary>
        /// Same pattern over GetContentType; the retry closure captures contentTypeId, so the retry
        /// sends the same id as the first call.
        /// </summary>
        public static async Task<XmlNode> GetWebContentTypeAsync(this Webs service, string contentTypeId)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetContentTypeCompletedEventHandler handler = null;
            handler = async (sender, e) =>
                await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result,
                    () => service.GetContentTypeCompleted -= handler,
                    () =>
                    {
                        service.Configurator.Configure(service);
                        service.GetContentTypeAsync(contentTypeId, tcs);
                    });
            try
            {
                service.GetContentTypeCompleted += handler;
                service.GetContentTypeAsync(contentTypeId, tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                    Logger.GetInstance().WriteWarning(Guid.Empty, "WebsHelper", "GetWebContentTypeAsync", Array.Empty<string>());
                service.GetContentTypeCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }
            return await tcs.Task;
        }
        /// <summary>
        /// Converts objectUrl to a string for both the first call and the retry; a null objectUrl
        /// throws inside the try block, so it goes through the same refresh, unsubscribe and cancel
        /// path.
        /// </summary>
        public static async Task<XmlNode> GetObjectIdFromUrlAsync(this Webs service, Uri objectUrl)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetObjectIdFromUrlCompletedEventHandler handler = null;
            handler = async (sender, e) =>
                await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result,
                    () => service.GetObjectIdFromUrlCompleted -= handler,
                    () =>
                    {
                        service.Configurator.Configure(service);
                        service.GetObjectIdFromUrlAsync(objectUrl.ToString(), tcs);
                    });
            try
            {
                service.GetObjectIdFromUrlCompleted += handler;
                service.GetObjectIdFromUrlAsync(objectUrl.ToString(), tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                    Logger.GetInstance().WriteWarning(Guid.Empty, "WebsHelper", "GetObjectIdFromUrlAsync", Array.Empty<string>());
                service.GetObjectIdFromUrlCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }
            return await tcs.Task;
        }
        /// <summary>
        /// Same pattern over the proxy's GetColumns operation, which returns the web's field
        /// definitions as XML.
        /// </summary>
        public static async Task<XmlNode> GetWebFieldsAsync(this Webs service)
        {
            var tcs = SoapExtension.CreateSource<XmlNode>();
            GetColumnsCompletedEventHandler handler = null;
            handler = async (sender, e) =>
                await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result,
                    () => service.GetColumnsCompleted -= handler,
                    () =>
                    {
                        service.Configurator.Configure(service);
                        service.GetColumnsAsync(tcs);
                    });
            try
            {
                service.GetColumnsCompleted += handler;
                service.GetColumnsAsync(tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                    Logger.GetInstance().WriteWarning(Guid.Empty, "WebsHelper", "GetWebFieldsAsync", Array.Empty<string>());
                service.GetColumnsCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }
            // As in the other methods, a synchronous start failure is rethrown before this await,
            // so only completion-path outcomes reach the caller here.
            return await tcs.Task;
        }
    }
}
