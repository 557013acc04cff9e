/*
 * Turns event-based SOAP calls on a Views service into awaitable tasks. Each method creates a
 * completion source, subscribes a completed-event handler, and starts the call with the source as
 * its state. The handler passes the event to TransferCompletion along with a callback that
 * unsubscribes it and a retry callback that reconfigures the service and starts the same call
 * again. If starting the call throws, the context is refreshed, the handler removed, the task
 * cancelled and the exception rethrown.
 */
using System;
using System.ServiceModel.Description;
using System.Xml;
using System.Runtime.ExceptionServices;
using System.Threading.Tasks;
using Newtonsoft.Json;
using Pelvera.SharePoint.Core.Diagnostics;
using Pelvera.SharePoint.Core.Utilities;
using Pelvera.SharePoint.Core.Context;
using static Pelvera.SharePoint.Core.Diagnostics.EventLog;
using System.Text.RegularExpressions;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core.Extensions;
using Newtonsoft.Json.Linq;
using System.Xml.Serialization;
using Pelvera.SharePoint.Core.Permission;
using Microsoft.SharePoint.Client.Taxonomy;
using System.Web.Services.Protocols;

namespace Pelvera.SharePoint.Core.ViewManagement
{
    public static class ViewsHelper
    {

        public static async Task<XmlNode> GetAllViewInformationAsync(this Views service, string listId)
        {

            var tcs = SoapExtension.CreateSource<XmlNode>();

            // Declared as null first so that the lambda can name itself and unsubscribe later.
            GetViewCollectionCompletedEventHandler handler = null;
            handler = async (sender, e) =>
            {
                await tcs.TransferCompletion(e, service.Configurator, () => e.Result, remove: () =>
                {
                    service.GetViewCollectionCompleted -= handler;
                }, retry: () =>
                {
                    service.Configurator.Configure(service);
                    // The retry reuses the same completion source, so the caller's awaited task
                    // receives the retried call's result.
                    service.GetViewCollectionAsync(listId, tcs);
                });
            };

            try
            {
                // The handler is attached before the call starts so that a completion raised early
                // is not missed.
                service.GetViewCollectionCompleted += handler;
                service.GetViewCollectionAsync(listId, tcs);
            }
            catch (Exception Ex)
            {
                // A warning is written only if the context refresh fails; the original exception
                // is rethrown in either case.
                if (await service.Configurator.RefreshContextAsync() == false)
                    EventLog.GetInstance().WriteWarning(Guid.Empty, "ViewsHelper", "GetAllViewInformationAsync");
                service.GetViewCollectionCompleted -= handler;
                tcs.TrySetCanceled();
                // Rethrowing through ExceptionDispatchInfo keeps the original stack trace.
                ExceptionDispatchInfo.Capture(Ex).Throw();

            }
            return await tcs.Task;
        }


        /// <summary>
        /// The view is requested by both the list id and viewName and follows the same subscribe,
        /// start and retry pattern as the method above.
        /// </summary>
        public static async Task<XmlNode> GetViewByIdAsync(this Views service, string listId, string viewName)
        {

            var tcs = SoapExtension.CreateSource<XmlNode>();

            GetViewCompletedEventHandler handler = null;
            handler = async (sender, e) =>
            {
                await tcs.TransferCompletion(e, service.Configurator, () => e.Result, remove: () =>
                {
                    service.GetViewCompleted -= handler;
                }, retry: () =>
                {
                    service.Configurator.Configure(service);
                    service.GetViewAsync(listId, viewName, tcs);
                });
            };

            try
            {
                service.GetViewCompleted += handler;
                service.GetViewAsync(listId, viewName, tcs);
            }
            catch (Exception Ex)
            {
                if (await service.Configurator.RefreshContextAsync() == false)
                    EventLog.GetInstance().WriteWarning(Guid.Empty, "ViewsHelper", "GetViewByIdAsync");
                service.GetViewCompleted -= handler;
                tcs.TrySetCanceled();
                ExceptionDispatchInfo.Capture(Ex).Throw();
            }
            return await tcs.Task;
        }

    }
}
