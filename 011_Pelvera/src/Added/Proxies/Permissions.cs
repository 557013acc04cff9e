// SOAP proxy of SharePoint's Permissions web service (/_vti_bin/Permissions.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.PermissionManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "PermissionsSoap", Namespace = "http://schemas.microsoft.com/sharepoint/soap/directory/")]
    public partial class Permissions : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback GetPermissionCollectionOperationCompleted;

        public Permissions()
        {
        }

        public Permissions(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "Permissions.asmx");
            if (configurator != null)
            {
                configurator.Configure(this);
            }
        }

        /// <summary>The context that configured this proxy; used again when a call is reissued.</summary>
        public ISoapRequestConfigurator Configurator { get; set; }

        public bool IncludeFormsAuthAcceptedHeader { get; set; }

        protected override System.Net.WebRequest GetWebRequest(Uri uri)
        {
            System.Net.WebRequest request = base.GetWebRequest(uri);
            if (this.IncludeFormsAuthAcceptedHeader)
            {
                request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
            }
            return request;
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetPermissionCollection", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetPermissionCollection(string objectName, string objectType)
        {
            object[] results = this.Invoke("GetPermissionCollection", new object[] { objectName, objectType });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetPermissionCollectionAsync(string objectName, string objectType)
        {
            this.GetPermissionCollectionAsync(objectName, objectType, null);
        }

        public void GetPermissionCollectionAsync(string objectName, string objectType, object userState)
        {
            if (this.GetPermissionCollectionOperationCompleted == null)
            {
                this.GetPermissionCollectionOperationCompleted = new SendOrPostCallback(this.OnGetPermissionCollectionOperationCompleted);
            }
            this.InvokeAsync("GetPermissionCollection", new object[] { objectName, objectType }, this.GetPermissionCollectionOperationCompleted, userState);
        }

        public event GetPermissionCollectionCompletedEventHandler GetPermissionCollectionCompleted;

        private void OnGetPermissionCollectionOperationCompleted(object arg)
        {
            if (this.GetPermissionCollectionCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetPermissionCollectionCompleted(this, new GetPermissionCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

}
