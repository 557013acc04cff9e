// SOAP proxy of SharePoint's QueryService web service (/_vti_bin/search.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.EnterpriseSearchManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "QueryServiceSoap", Namespace = "urn:Microsoft.Search")]
    public partial class QueryService : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback QueryOperationCompleted;
        private SendOrPostCallback QueryExOperationCompleted;
        private SendOrPostCallback RegistrationOperationCompleted;
        private SendOrPostCallback StatusOperationCompleted;
        private SendOrPostCallback GetPortalSearchInfoOperationCompleted;
        private SendOrPostCallback GetSearchMetadataOperationCompleted;
        private SendOrPostCallback RecordClickOperationCompleted;
        private SendOrPostCallback GetQuerySuggestionsOperationCompleted;

        public QueryService()
        {
        }

        public QueryService(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "search.asmx");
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

        [SoapDocumentMethod("urn:Microsoft.SearchQuery", RequestNamespace = "urn:Microsoft.Search", ResponseNamespace = "urn:Microsoft.Search", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string Query(string queryXml)
        {
            object[] results = this.Invoke("Query", new object[] { queryXml });
            return (string)results[0];
        }

        public void QueryAsync(string queryXml)
        {
            this.QueryAsync(queryXml, null);
        }

        public void QueryAsync(string queryXml, object userState)
        {
            if (this.QueryOperationCompleted == null)
            {
                this.QueryOperationCompleted = new SendOrPostCallback(this.OnQueryOperationCompleted);
            }
            this.InvokeAsync("Query", new object[] { queryXml }, this.QueryOperationCompleted, userState);
        }

        public event QueryCompletedEventHandler QueryCompleted;

        private void OnQueryOperationCompleted(object arg)
        {
            if (this.QueryCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.QueryCompleted(this, new QueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("urn:Microsoft.SearchQueryEx", RequestNamespace = "urn:Microsoft.Search", ResponseNamespace = "urn:Microsoft.Search", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Data.DataSet QueryEx(string queryXml)
        {
            object[] results = this.Invoke("QueryEx", new object[] { queryXml });
            return (System.Data.DataSet)results[0];
        }

        public void QueryExAsync(string queryXml)
        {
            this.QueryExAsync(queryXml, null);
        }

        public void QueryExAsync(string queryXml, object userState)
        {
            if (this.QueryExOperationCompleted == null)
            {
                this.QueryExOperationCompleted = new SendOrPostCallback(this.OnQueryExOperationCompleted);
            }
            this.InvokeAsync("QueryEx", new object[] { queryXml }, this.QueryExOperationCompleted, userState);
        }

        public event QueryExCompletedEventHandler QueryExCompleted;

        private void OnQueryExOperationCompleted(object arg)
        {
            if (this.QueryExCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.QueryExCompleted(this, new QueryExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("urn:Microsoft.SearchRegistration", RequestNamespace = "urn:Microsoft.Search", ResponseNamespace = "urn:Microsoft.Search", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string Registration(string registrationXml)
        {
            object[] results = this.Invoke("Registration", new object[] { registrationXml });
            return (string)results[0];
        }

        public void RegistrationAsync(string registrationXml)
        {
            this.RegistrationAsync(registrationXml, null);
        }

        public void RegistrationAsync(string registrationXml, object userState)
        {
            if (this.RegistrationOperationCompleted == null)
            {
                this.RegistrationOperationCompleted = new SendOrPostCallback(this.OnRegistrationOperationCompleted);
            }
            this.InvokeAsync("Registration", new object[] { registrationXml }, this.RegistrationOperationCompleted, userState);
        }

        public event RegistrationCompletedEventHandler RegistrationCompleted;

        private void OnRegistrationOperationCompleted(object arg)
        {
            if (this.RegistrationCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.RegistrationCompleted(this, new RegistrationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("urn:Microsoft.SearchStatus", RequestNamespace = "urn:Microsoft.Search", ResponseNamespace = "urn:Microsoft.Search", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string Status()
        {
            object[] results = this.Invoke("Status", new object[] {  });
            return (string)results[0];
        }

        public void StatusAsync()
        {
            this.StatusAsync(null);
        }

        public void StatusAsync(object userState)
        {
            if (this.StatusOperationCompleted == null)
            {
                this.StatusOperationCompleted = new SendOrPostCallback(this.OnStatusOperationCompleted);
            }
            this.InvokeAsync("Status", new object[] {  }, this.StatusOperationCompleted, userState);
        }

        public event StatusCompletedEventHandler StatusCompleted;

        private void OnStatusOperationCompleted(object arg)
        {
            if (this.StatusCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.StatusCompleted(this, new StatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("urn:Microsoft.SearchGetPortalSearchInfo", RequestNamespace = "urn:Microsoft.Search", ResponseNamespace = "urn:Microsoft.Search", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetPortalSearchInfo()
        {
            object[] results = this.Invoke("GetPortalSearchInfo", new object[] {  });
            return (string)results[0];
        }

        public void GetPortalSearchInfoAsync()
        {
            this.GetPortalSearchInfoAsync(null);
        }

        public void GetPortalSearchInfoAsync(object userState)
        {
            if (this.GetPortalSearchInfoOperationCompleted == null)
            {
                this.GetPortalSearchInfoOperationCompleted = new SendOrPostCallback(this.OnGetPortalSearchInfoOperationCompleted);
            }
            this.InvokeAsync("GetPortalSearchInfo", new object[] {  }, this.GetPortalSearchInfoOperationCompleted, userState);
        }

        public event GetPortalSearchInfoCompletedEventHandler GetPortalSearchInfoCompleted;

        private void OnGetPortalSearchInfoOperationCompleted(object arg)
        {
            if (this.GetPortalSearchInfoCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetPortalSearchInfoCompleted(this, new GetPortalSearchInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("urn:Microsoft.SearchGetSearchMetadata", RequestNamespace = "urn:Microsoft.Search", ResponseNamespace = "urn:Microsoft.Search", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Data.DataSet GetSearchMetadata()
        {
            object[] results = this.Invoke("GetSearchMetadata", new object[] {  });
            return (System.Data.DataSet)results[0];
        }

        public void GetSearchMetadataAsync()
        {
            this.GetSearchMetadataAsync(null);
        }

        public void GetSearchMetadataAsync(object userState)
        {
            if (this.GetSearchMetadataOperationCompleted == null)
            {
                this.GetSearchMetadataOperationCompleted = new SendOrPostCallback(this.OnGetSearchMetadataOperationCompleted);
            }
            this.InvokeAsync("GetSearchMetadata", new object[] {  }, this.GetSearchMetadataOperationCompleted, userState);
        }

        public event GetSearchMetadataCompletedEventHandler GetSearchMetadataCompleted;

        private void OnGetSearchMetadataOperationCompleted(object arg)
        {
            if (this.GetSearchMetadataCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetSearchMetadataCompleted(this, new GetSearchMetadataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("urn:Microsoft.SearchRecordClick", RequestNamespace = "urn:Microsoft.Search", ResponseNamespace = "urn:Microsoft.Search", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void RecordClick(string clickInfoXml)
        {
            object[] results = this.Invoke("RecordClick", new object[] { clickInfoXml });
        }

        public void RecordClickAsync(string clickInfoXml)
        {
            this.RecordClickAsync(clickInfoXml, null);
        }

        public void RecordClickAsync(string clickInfoXml, object userState)
        {
            if (this.RecordClickOperationCompleted == null)
            {
                this.RecordClickOperationCompleted = new SendOrPostCallback(this.OnRecordClickOperationCompleted);
            }
            this.InvokeAsync("RecordClick", new object[] { clickInfoXml }, this.RecordClickOperationCompleted, userState);
        }

        public event RecordClickCompletedEventHandler RecordClickCompleted;

        private void OnRecordClickOperationCompleted(object arg)
        {
            if (this.RecordClickCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.RecordClickCompleted(this, new AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("urn:Microsoft.SearchGetQuerySuggestions", RequestNamespace = "urn:Microsoft.Search", ResponseNamespace = "urn:Microsoft.Search", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] GetQuerySuggestions(string queryXml)
        {
            object[] results = this.Invoke("GetQuerySuggestions", new object[] { queryXml });
            return (string[])results[0];
        }

        public void GetQuerySuggestionsAsync(string queryXml)
        {
            this.GetQuerySuggestionsAsync(queryXml, null);
        }

        public void GetQuerySuggestionsAsync(string queryXml, object userState)
        {
            if (this.GetQuerySuggestionsOperationCompleted == null)
            {
                this.GetQuerySuggestionsOperationCompleted = new SendOrPostCallback(this.OnGetQuerySuggestionsOperationCompleted);
            }
            this.InvokeAsync("GetQuerySuggestions", new object[] { queryXml }, this.GetQuerySuggestionsOperationCompleted, userState);
        }

        public event GetQuerySuggestionsCompletedEventHandler GetQuerySuggestionsCompleted;

        private void OnGetQuerySuggestionsOperationCompleted(object arg)
        {
            if (this.GetQuerySuggestionsCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetQuerySuggestionsCompleted(this, new GetQuerySuggestionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class QueryCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal QueryCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class QueryExCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal QueryExCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Data.DataSet Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (System.Data.DataSet)this.results[0];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class RegistrationCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal RegistrationCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class StatusCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal StatusCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetPortalSearchInfoCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetPortalSearchInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetSearchMetadataCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetSearchMetadataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Data.DataSet Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (System.Data.DataSet)this.results[0];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetQuerySuggestionsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetQuerySuggestionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string[] Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string[])this.results[0];
            }
        }

    }

}
