// SOAP proxy of SharePoint's Authentication web service (/_vti_bin/Authentication.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.AuthenticationManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "AuthenticationSoap", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class Authentication : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback ModeOperationCompleted;
        private SendOrPostCallback LoginOperationCompleted;

        public Authentication()
        {
        }

        public Authentication(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "Authentication.asmx");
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

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/Mode", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public AuthenticationMode Mode()
        {
            object[] results = this.Invoke("Mode", new object[] {  });
            return (AuthenticationMode)results[0];
        }

        public void ModeAsync()
        {
            this.ModeAsync(null);
        }

        public void ModeAsync(object userState)
        {
            if (this.ModeOperationCompleted == null)
            {
                this.ModeOperationCompleted = new SendOrPostCallback(this.OnModeOperationCompleted);
            }
            this.InvokeAsync("Mode", new object[] {  }, this.ModeOperationCompleted, userState);
        }

        public event ModeCompletedEventHandler ModeCompleted;

        private void OnModeOperationCompleted(object arg)
        {
            if (this.ModeCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.ModeCompleted(this, new ModeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/Login", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public LoginResult Login(string username, string password)
        {
            object[] results = this.Invoke("Login", new object[] { username, password });
            return (LoginResult)results[0];
        }

        public void LoginAsync(string username, string password)
        {
            this.LoginAsync(username, password, null);
        }

        public void LoginAsync(string username, string password, object userState)
        {
            if (this.LoginOperationCompleted == null)
            {
                this.LoginOperationCompleted = new SendOrPostCallback(this.OnLoginOperationCompleted);
            }
            this.InvokeAsync("Login", new object[] { username, password }, this.LoginOperationCompleted, userState);
        }

        public event LoginCompletedEventHandler LoginCompleted;

        private void OnLoginOperationCompleted(object arg)
        {
            if (this.LoginCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.LoginCompleted(this, new LoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void ModeCompletedEventHandler(object sender, ModeCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class ModeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal ModeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public AuthenticationMode Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (AuthenticationMode)this.results[0];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void LoginCompletedEventHandler(object sender, LoginCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class LoginCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal LoginCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public LoginResult Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (LoginResult)this.results[0];
            }
        }

    }

}
