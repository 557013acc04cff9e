using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core.PermissionManagement
{
    public static class PermissionsHelper
    {
        public async static Task<XmlNode> GetSitePermissionAsync(this Permissions service, string url)
        {
            SoapRequestCompletionSource<XmlNode> tcs = SoapExtension.CreateSource<XmlNode>();
            GetPermissionCollectionCompletedEventHandler handler = null;
            handler = async (sender, e) =>
            {
                await SoapExtension.TransferCompletion(tcs, e,
                    service.Configurator,
                    () => { return e.Result; }, () =>
                    {
                        service.GetPermissionCollectionCompleted -= handler;
                    }, () =>
                    {
                        service.Configurator.Configure(service);
                        service.GetPermissionCollectionAsync(url, "web", tcs);
                    });
            };

            try
            {
                service.GetPermissionCollectionCompleted += handler;
                service.GetPermissionCollectionAsync(url, "web", tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                {
                    Logger.GetLogger().WriteWarning(Guid.Empty, "PermissionsHelper", "GetSitePermissionAsync");
                }
                service.GetPermissionCollectionCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }

            return await tcs.Task;
        }
        public async static Task<XmlNode> GetListPermissionAsync(this Permissions service, string url)
        {
            SoapRequestCompletionSource<XmlNode> tcs = SoapExtension.CreateSource<XmlNode>();
            GetPermissionCollectionCompletedEventHandler handler = null;
            handler = async (sender, e) =>
            {
                await SoapExtension.TransferCompletion(tcs, e,
                    service.Configurator,
                    () => { return e.Result; }, () =>
                    {
                        service.GetPermissionCollectionCompleted -= handler;
                    }, () =>
                    {
                        service.Configurator.Configure(service);
                        service.GetPermissionCollectionAsync(url, "List", tcs);
                    });
            };

            try
            {
                service.GetPermissionCollectionCompleted += handler;
                service.GetPermissionCollectionAsync(url, "List", tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                {
                    Logger.GetLogger().WriteWarning(Guid.Empty, "PermissionsHelper", "GetListPermissionAsync");
                }
                service.GetPermissionCollectionCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }

            return await tcs.Task;
        }
        public async static Task<XmlNode> GetWebPermissionAsync(this Permissions service, string url)
        {
            SoapRequestCompletionSource<XmlNode> tcs = SoapExtension.CreateSource<XmlNode>();
            GetPermissionCollectionCompletedEventHandler handler = null;
            handler = async (sender, e) =>
            {
                await SoapExtension.TransferCompletion(tcs, e,
                    service.Configurator,
                    () => { return e.Result; }, () =>
                    {
                        service.GetPermissionCollectionCompleted -= handler;
                    }, () =>
                    {
                        service.Configurator.Configure(service);
                        service.GetPermissionCollectionAsync(url, "Web", tcs);
                    });
            };

            try
            {
                service.GetPermissionCollectionCompleted += handler;
                service.GetPermissionCollectionAsync(url, "Web", tcs);
            }
            catch (Exception)
            {
                if (!await SoapExtension.RefreshContextAsync(service.Configurator))
                {
                    Logger.GetLogger().WriteWarning(Guid.Empty, "PermissionsHelper", "GetWebPermissionAsync");
                }
                service.GetPermissionCollectionCompleted -= handler;
                tcs.TrySetCanceled();
                throw;
            }

            return await tcs.Task;
        }
    }
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class GetPermissionCollectionCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs
    {

        private object[] results;
        internal GetPermissionCollectionCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState)
        {
            this.results = results;
        }
        public System.Xml.XmlNode Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((System.Xml.XmlNode)(this.results[0]));
            }
        }
    }
}
