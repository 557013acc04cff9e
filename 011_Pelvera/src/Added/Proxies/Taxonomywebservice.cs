// SOAP proxy of SharePoint's Taxonomywebservice web service (/_vti_bin/TaxonomyClientService.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.TaxonomyManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "TaxonomywebserviceSoap", Namespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/")]
    public partial class Taxonomywebservice : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback GetTermSetsOperationCompleted;
        private SendOrPostCallback GetTermsByLabelOperationCompleted;

        public Taxonomywebservice()
        {
        }

        public Taxonomywebservice(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "TaxonomyClientService.asmx");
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

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetTermSets", RequestNamespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetTermSets(string sharedServiceIds, string termSetIds, int lcid, string clientTimeStamps, string clientVersions, out string serverTermSetTimeStampXml)
        {
            object[] results = this.Invoke("GetTermSets", new object[] { sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions });
            serverTermSetTimeStampXml = (string)results[1];
            return (string)results[0];
        }

        public void GetTermSetsAsync(string sharedServiceIds, string termSetIds, int lcid, string clientTimeStamps, string clientVersions)
        {
            this.GetTermSetsAsync(sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions, null);
        }

        public void GetTermSetsAsync(string sharedServiceIds, string termSetIds, int lcid, string clientTimeStamps, string clientVersions, object userState)
        {
            if (this.GetTermSetsOperationCompleted == null)
            {
                this.GetTermSetsOperationCompleted = new SendOrPostCallback(this.OnGetTermSetsOperationCompleted);
            }
            this.InvokeAsync("GetTermSets", new object[] { sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions }, this.GetTermSetsOperationCompleted, userState);
        }

        public event GetTermSetsCompletedEventHandler GetTermSetsCompleted;

        private void OnGetTermSetsOperationCompleted(object arg)
        {
            if (this.GetTermSetsCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetTermSetsCompleted(this, new GetTermSetsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetTermsByLabel", RequestNamespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetTermsByLabel(string label, int lcid, StringMatchOption matchOption, int resultCollectionSize, string termIds, bool addIfNotFound)
        {
            object[] results = this.Invoke("GetTermsByLabel", new object[] { label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound });
            return (string)results[0];
        }

        public void GetTermsByLabelAsync(string label, int lcid, StringMatchOption matchOption, int resultCollectionSize, string termIds, bool addIfNotFound)
        {
            this.GetTermsByLabelAsync(label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound, null);
        }

        public void GetTermsByLabelAsync(string label, int lcid, StringMatchOption matchOption, int resultCollectionSize, string termIds, bool addIfNotFound, object userState)
        {
            if (this.GetTermsByLabelOperationCompleted == null)
            {
                this.GetTermsByLabelOperationCompleted = new SendOrPostCallback(this.OnGetTermsByLabelOperationCompleted);
            }
            this.InvokeAsync("GetTermsByLabel", new object[] { label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound }, this.GetTermsByLabelOperationCompleted, userState);
        }

        public event GetTermsByLabelCompletedEventHandler GetTermsByLabelCompleted;

        private void OnGetTermsByLabelOperationCompleted(object arg)
        {
            if (this.GetTermsByLabelCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetTermsByLabelCompleted(this, new GetTermsByLabelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetTermSetsCompletedEventHandler(object sender, GetTermSetsCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetTermSetsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetTermSetsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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

        public string serverTermSetTimeStampXml
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[1];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetTermsByLabelCompletedEventHandler(object sender, GetTermsByLabelCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetTermsByLabelCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetTermsByLabelCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
