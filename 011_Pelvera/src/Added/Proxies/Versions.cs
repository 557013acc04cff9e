// SOAP proxy of SharePoint's Versions web service (/_vti_bin/Versions.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.VersionManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "VersionsSoap", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class Versions : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback GetVersionsOperationCompleted;

        public Versions()
        {
        }

        public Versions(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "Versions.asmx");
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

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetVersions", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetVersions(string fileName)
        {
            object[] results = this.Invoke("GetVersions", new object[] { fileName });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetVersionsAsync(string fileName)
        {
            this.GetVersionsAsync(fileName, null);
        }

        public void GetVersionsAsync(string fileName, object userState)
        {
            if (this.GetVersionsOperationCompleted == null)
            {
                this.GetVersionsOperationCompleted = new SendOrPostCallback(this.OnGetVersionsOperationCompleted);
            }
            this.InvokeAsync("GetVersions", new object[] { fileName }, this.GetVersionsOperationCompleted, userState);
        }

        public event GetVersionsCompletedEventHandler GetVersionsCompleted;

        private void OnGetVersionsOperationCompleted(object arg)
        {
            if (this.GetVersionsCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetVersionsCompleted(this, new GetVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetVersionsCompletedEventHandler(object sender, GetVersionsCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetVersionsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetVersionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
