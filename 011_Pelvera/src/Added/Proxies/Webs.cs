// SOAP proxy of SharePoint's Webs web service (/_vti_bin/Webs.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.WebManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "WebsSoap", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class Webs : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback GetWebOperationCompleted;
        private SendOrPostCallback GetWebCollectionOperationCompleted;
        private SendOrPostCallback GetContentTypesOperationCompleted;
        private SendOrPostCallback GetContentTypeOperationCompleted;
        private SendOrPostCallback GetObjectIdFromUrlOperationCompleted;
        private SendOrPostCallback GetColumnsOperationCompleted;

        public Webs()
        {
        }

        public Webs(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "Webs.asmx");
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

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetWeb", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetWeb(string webUrl)
        {
            object[] results = this.Invoke("GetWeb", new object[] { webUrl });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetWebAsync(string webUrl)
        {
            this.GetWebAsync(webUrl, null);
        }

        public void GetWebAsync(string webUrl, object userState)
        {
            if (this.GetWebOperationCompleted == null)
            {
                this.GetWebOperationCompleted = new SendOrPostCallback(this.OnGetWebOperationCompleted);
            }
            this.InvokeAsync("GetWeb", new object[] { webUrl }, this.GetWebOperationCompleted, userState);
        }

        public event GetWebCompletedEventHandler GetWebCompleted;

        private void OnGetWebOperationCompleted(object arg)
        {
            if (this.GetWebCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetWebCompleted(this, new GetWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetWebCollection", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetWebCollection()
        {
            object[] results = this.Invoke("GetWebCollection", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetWebCollectionAsync()
        {
            this.GetWebCollectionAsync(null);
        }

        public void GetWebCollectionAsync(object userState)
        {
            if (this.GetWebCollectionOperationCompleted == null)
            {
                this.GetWebCollectionOperationCompleted = new SendOrPostCallback(this.OnGetWebCollectionOperationCompleted);
            }
            this.InvokeAsync("GetWebCollection", new object[] {  }, this.GetWebCollectionOperationCompleted, userState);
        }

        public event GetWebCollectionCompletedEventHandler GetWebCollectionCompleted;

        private void OnGetWebCollectionOperationCompleted(object arg)
        {
            if (this.GetWebCollectionCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetWebCollectionCompleted(this, new GetWebCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetContentTypes", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetContentTypes()
        {
            object[] results = this.Invoke("GetContentTypes", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetContentTypesAsync()
        {
            this.GetContentTypesAsync(null);
        }

        public void GetContentTypesAsync(object userState)
        {
            if (this.GetContentTypesOperationCompleted == null)
            {
                this.GetContentTypesOperationCompleted = new SendOrPostCallback(this.OnGetContentTypesOperationCompleted);
            }
            this.InvokeAsync("GetContentTypes", new object[] {  }, this.GetContentTypesOperationCompleted, userState);
        }

        public event GetContentTypesCompletedEventHandler GetContentTypesCompleted;

        private void OnGetContentTypesOperationCompleted(object arg)
        {
            if (this.GetContentTypesCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetContentTypesCompleted(this, new GetContentTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetContentType", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetContentType(string contentTypeId)
        {
            object[] results = this.Invoke("GetContentType", new object[] { contentTypeId });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetContentTypeAsync(string contentTypeId)
        {
            this.GetContentTypeAsync(contentTypeId, null);
        }

        public void GetContentTypeAsync(string contentTypeId, object userState)
        {
            if (this.GetContentTypeOperationCompleted == null)
            {
                this.GetContentTypeOperationCompleted = new SendOrPostCallback(this.OnGetContentTypeOperationCompleted);
            }
            this.InvokeAsync("GetContentType", new object[] { contentTypeId }, this.GetContentTypeOperationCompleted, userState);
        }

        public event GetContentTypeCompletedEventHandler GetContentTypeCompleted;

        private void OnGetContentTypeOperationCompleted(object arg)
        {
            if (this.GetContentTypeCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetContentTypeCompleted(this, new GetContentTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetObjectIdFromUrl", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetObjectIdFromUrl(string objectUrl)
        {
            object[] results = this.Invoke("GetObjectIdFromUrl", new object[] { objectUrl });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetObjectIdFromUrlAsync(string objectUrl)
        {
            this.GetObjectIdFromUrlAsync(objectUrl, null);
        }

        public void GetObjectIdFromUrlAsync(string objectUrl, object userState)
        {
            if (this.GetObjectIdFromUrlOperationCompleted == null)
            {
                this.GetObjectIdFromUrlOperationCompleted = new SendOrPostCallback(this.OnGetObjectIdFromUrlOperationCompleted);
            }
            this.InvokeAsync("GetObjectIdFromUrl", new object[] { objectUrl }, this.GetObjectIdFromUrlOperationCompleted, userState);
        }

        public event GetObjectIdFromUrlCompletedEventHandler GetObjectIdFromUrlCompleted;

        private void OnGetObjectIdFromUrlOperationCompleted(object arg)
        {
            if (this.GetObjectIdFromUrlCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetObjectIdFromUrlCompleted(this, new GetObjectIdFromUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetColumns", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetColumns()
        {
            object[] results = this.Invoke("GetColumns", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetColumnsAsync()
        {
            this.GetColumnsAsync(null);
        }

        public void GetColumnsAsync(object userState)
        {
            if (this.GetColumnsOperationCompleted == null)
            {
                this.GetColumnsOperationCompleted = new SendOrPostCallback(this.OnGetColumnsOperationCompleted);
            }
            this.InvokeAsync("GetColumns", new object[] {  }, this.GetColumnsOperationCompleted, userState);
        }

        public event GetColumnsCompletedEventHandler GetColumnsCompleted;

        private void OnGetColumnsOperationCompleted(object arg)
        {
            if (this.GetColumnsCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetColumnsCompleted(this, new GetColumnsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetWebCompletedEventHandler(object sender, GetWebCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetWebCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetWebCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetWebCollectionCompletedEventHandler(object sender, GetWebCollectionCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetWebCollectionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetWebCollectionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetContentTypesCompletedEventHandler(object sender, GetContentTypesCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetContentTypesCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetContentTypesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetContentTypeCompletedEventHandler(object sender, GetContentTypeCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetContentTypeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetContentTypeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetObjectIdFromUrlCompletedEventHandler(object sender, GetObjectIdFromUrlCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetObjectIdFromUrlCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetObjectIdFromUrlCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetColumnsCompletedEventHandler(object sender, GetColumnsCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetColumnsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetColumnsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
