// SOAP proxy of SharePoint's Views web service (/_vti_bin/Views.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.ViewManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "ViewsSoap", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class Views : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback GetViewCollectionOperationCompleted;
        private SendOrPostCallback GetViewOperationCompleted;

        public Views()
        {
        }

        public Views(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "Views.asmx");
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

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetViewCollection", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetViewCollection(string listName)
        {
            object[] results = this.Invoke("GetViewCollection", new object[] { listName });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetViewCollectionAsync(string listName)
        {
            this.GetViewCollectionAsync(listName, null);
        }

        public void GetViewCollectionAsync(string listName, object userState)
        {
            if (this.GetViewCollectionOperationCompleted == null)
            {
                this.GetViewCollectionOperationCompleted = new SendOrPostCallback(this.OnGetViewCollectionOperationCompleted);
            }
            this.InvokeAsync("GetViewCollection", new object[] { listName }, this.GetViewCollectionOperationCompleted, userState);
        }

        public event GetViewCollectionCompletedEventHandler GetViewCollectionCompleted;

        private void OnGetViewCollectionOperationCompleted(object arg)
        {
            if (this.GetViewCollectionCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetViewCollectionCompleted(this, new GetViewCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetView", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetView(string listName, string viewName)
        {
            object[] results = this.Invoke("GetView", new object[] { listName, viewName });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetViewAsync(string listName, string viewName)
        {
            this.GetViewAsync(listName, viewName, null);
        }

        public void GetViewAsync(string listName, string viewName, object userState)
        {
            if (this.GetViewOperationCompleted == null)
            {
                this.GetViewOperationCompleted = new SendOrPostCallback(this.OnGetViewOperationCompleted);
            }
            this.InvokeAsync("GetView", new object[] { listName, viewName }, this.GetViewOperationCompleted, userState);
        }

        public event GetViewCompletedEventHandler GetViewCompleted;

        private void OnGetViewOperationCompleted(object arg)
        {
            if (this.GetViewCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetViewCompleted(this, new GetViewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetViewCollectionCompletedEventHandler(object sender, GetViewCollectionCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetViewCollectionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetViewCollectionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetViewCompletedEventHandler(object sender, GetViewCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetViewCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetViewCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }

    }

}
