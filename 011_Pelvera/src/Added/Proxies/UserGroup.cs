// SOAP proxy of SharePoint's UserGroup web service (/_vti_bin/UserGroup.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.UserGroupManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "UserGroupSoap", Namespace = "http://schemas.microsoft.com/sharepoint/soap/directory/")]
    public partial class UserGroup : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback GetRolesAndPermissionsForSiteOperationCompleted;
        private SendOrPostCallback GetUserCollectionFromWebOperationCompleted;
        private SendOrPostCallback GetGroupCollectionFromWebOperationCompleted;
        private SendOrPostCallback GetUserCollectionFromSiteOperationCompleted;
        private SendOrPostCallback GetGroupCollectionFromSiteOperationCompleted;
        private SendOrPostCallback GetUserCollectionFromGroupOperationCompleted;
        private SendOrPostCallback GetCurrentUserInfoOperationCompleted;
        private SendOrPostCallback GetUserInfoOperationCompleted;
        private SendOrPostCallback GetRoleCollectionFromUserOperationCompleted;
        private SendOrPostCallback GetRoleCollectionFromGroupOperationCompleted;

        public UserGroup()
        {
        }

        public UserGroup(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "UserGroup.asmx");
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

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetRolesAndPermissionsForSite", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetRolesAndPermissionsForSite()
        {
            object[] results = this.Invoke("GetRolesAndPermissionsForSite", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetRolesAndPermissionsForSiteAsync()
        {
            this.GetRolesAndPermissionsForSiteAsync(null);
        }

        public void GetRolesAndPermissionsForSiteAsync(object userState)
        {
            if (this.GetRolesAndPermissionsForSiteOperationCompleted == null)
            {
                this.GetRolesAndPermissionsForSiteOperationCompleted = new SendOrPostCallback(this.OnGetRolesAndPermissionsForSiteOperationCompleted);
            }
            this.InvokeAsync("GetRolesAndPermissionsForSite", new object[] {  }, this.GetRolesAndPermissionsForSiteOperationCompleted, userState);
        }

        public event GetRolesAndPermissionsForSiteCompletedEventHandler GetRolesAndPermissionsForSiteCompleted;

        private void OnGetRolesAndPermissionsForSiteOperationCompleted(object arg)
        {
            if (this.GetRolesAndPermissionsForSiteCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetRolesAndPermissionsForSiteCompleted(this, new GetRolesAndPermissionsForSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromWeb", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetUserCollectionFromWeb()
        {
            object[] results = this.Invoke("GetUserCollectionFromWeb", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetUserCollectionFromWebAsync()
        {
            this.GetUserCollectionFromWebAsync(null);
        }

        public void GetUserCollectionFromWebAsync(object userState)
        {
            if (this.GetUserCollectionFromWebOperationCompleted == null)
            {
                this.GetUserCollectionFromWebOperationCompleted = new SendOrPostCallback(this.OnGetUserCollectionFromWebOperationCompleted);
            }
            this.InvokeAsync("GetUserCollectionFromWeb", new object[] {  }, this.GetUserCollectionFromWebOperationCompleted, userState);
        }

        public event GetUserCollectionFromWebCompletedEventHandler GetUserCollectionFromWebCompleted;

        private void OnGetUserCollectionFromWebOperationCompleted(object arg)
        {
            if (this.GetUserCollectionFromWebCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetUserCollectionFromWebCompleted(this, new GetUserCollectionFromWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromWeb", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetGroupCollectionFromWeb()
        {
            object[] results = this.Invoke("GetGroupCollectionFromWeb", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetGroupCollectionFromWebAsync()
        {
            this.GetGroupCollectionFromWebAsync(null);
        }

        public void GetGroupCollectionFromWebAsync(object userState)
        {
            if (this.GetGroupCollectionFromWebOperationCompleted == null)
            {
                this.GetGroupCollectionFromWebOperationCompleted = new SendOrPostCallback(this.OnGetGroupCollectionFromWebOperationCompleted);
            }
            this.InvokeAsync("GetGroupCollectionFromWeb", new object[] {  }, this.GetGroupCollectionFromWebOperationCompleted, userState);
        }

        public event GetGroupCollectionFromWebCompletedEventHandler GetGroupCollectionFromWebCompleted;

        private void OnGetGroupCollectionFromWebOperationCompleted(object arg)
        {
            if (this.GetGroupCollectionFromWebCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetGroupCollectionFromWebCompleted(this, new GetGroupCollectionFromWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromSite", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetUserCollectionFromSite()
        {
            object[] results = this.Invoke("GetUserCollectionFromSite", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetUserCollectionFromSiteAsync()
        {
            this.GetUserCollectionFromSiteAsync(null);
        }

        public void GetUserCollectionFromSiteAsync(object userState)
        {
            if (this.GetUserCollectionFromSiteOperationCompleted == null)
            {
                this.GetUserCollectionFromSiteOperationCompleted = new SendOrPostCallback(this.OnGetUserCollectionFromSiteOperationCompleted);
            }
            this.InvokeAsync("GetUserCollectionFromSite", new object[] {  }, this.GetUserCollectionFromSiteOperationCompleted, userState);
        }

        public event GetUserCollectionFromSiteCompletedEventHandler GetUserCollectionFromSiteCompleted;

        private void OnGetUserCollectionFromSiteOperationCompleted(object arg)
        {
            if (this.GetUserCollectionFromSiteCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetUserCollectionFromSiteCompleted(this, new GetUserCollectionFromSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromSite", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetGroupCollectionFromSite()
        {
            object[] results = this.Invoke("GetGroupCollectionFromSite", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetGroupCollectionFromSiteAsync()
        {
            this.GetGroupCollectionFromSiteAsync(null);
        }

        public void GetGroupCollectionFromSiteAsync(object userState)
        {
            if (this.GetGroupCollectionFromSiteOperationCompleted == null)
            {
                this.GetGroupCollectionFromSiteOperationCompleted = new SendOrPostCallback(this.OnGetGroupCollectionFromSiteOperationCompleted);
            }
            this.InvokeAsync("GetGroupCollectionFromSite", new object[] {  }, this.GetGroupCollectionFromSiteOperationCompleted, userState);
        }

        public event GetGroupCollectionFromSiteCompletedEventHandler GetGroupCollectionFromSiteCompleted;

        private void OnGetGroupCollectionFromSiteOperationCompleted(object arg)
        {
            if (this.GetGroupCollectionFromSiteCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetGroupCollectionFromSiteCompleted(this, new GetGroupCollectionFromSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromGroup", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetUserCollectionFromGroup(string groupName)
        {
            object[] results = this.Invoke("GetUserCollectionFromGroup", new object[] { groupName });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetUserCollectionFromGroupAsync(string groupName)
        {
            this.GetUserCollectionFromGroupAsync(groupName, null);
        }

        public void GetUserCollectionFromGroupAsync(string groupName, object userState)
        {
            if (this.GetUserCollectionFromGroupOperationCompleted == null)
            {
                this.GetUserCollectionFromGroupOperationCompleted = new SendOrPostCallback(this.OnGetUserCollectionFromGroupOperationCompleted);
            }
            this.InvokeAsync("GetUserCollectionFromGroup", new object[] { groupName }, this.GetUserCollectionFromGroupOperationCompleted, userState);
        }

        public event GetUserCollectionFromGroupCompletedEventHandler GetUserCollectionFromGroupCompleted;

        private void OnGetUserCollectionFromGroupOperationCompleted(object arg)
        {
            if (this.GetUserCollectionFromGroupCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetUserCollectionFromGroupCompleted(this, new GetUserCollectionFromGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetCurrentUserInfo", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetCurrentUserInfo()
        {
            object[] results = this.Invoke("GetCurrentUserInfo", new object[] {  });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetCurrentUserInfoAsync()
        {
            this.GetCurrentUserInfoAsync(null);
        }

        public void GetCurrentUserInfoAsync(object userState)
        {
            if (this.GetCurrentUserInfoOperationCompleted == null)
            {
                this.GetCurrentUserInfoOperationCompleted = new SendOrPostCallback(this.OnGetCurrentUserInfoOperationCompleted);
            }
            this.InvokeAsync("GetCurrentUserInfo", new object[] {  }, this.GetCurrentUserInfoOperationCompleted, userState);
        }

        public event GetCurrentUserInfoCompletedEventHandler GetCurrentUserInfoCompleted;

        private void OnGetCurrentUserInfoOperationCompleted(object arg)
        {
            if (this.GetCurrentUserInfoCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetCurrentUserInfoCompleted(this, new GetCurrentUserInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserInfo", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetUserInfo(string userLoginName)
        {
            object[] results = this.Invoke("GetUserInfo", new object[] { userLoginName });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetUserInfoAsync(string userLoginName)
        {
            this.GetUserInfoAsync(userLoginName, null);
        }

        public void GetUserInfoAsync(string userLoginName, object userState)
        {
            if (this.GetUserInfoOperationCompleted == null)
            {
                this.GetUserInfoOperationCompleted = new SendOrPostCallback(this.OnGetUserInfoOperationCompleted);
            }
            this.InvokeAsync("GetUserInfo", new object[] { userLoginName }, this.GetUserInfoOperationCompleted, userState);
        }

        public event GetUserInfoCompletedEventHandler GetUserInfoCompleted;

        private void OnGetUserInfoOperationCompleted(object arg)
        {
            if (this.GetUserInfoCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetUserInfoCompleted(this, new GetUserInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleCollectionFromUser", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetRoleCollectionFromUser(string userLoginName)
        {
            object[] results = this.Invoke("GetRoleCollectionFromUser", new object[] { userLoginName });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetRoleCollectionFromUserAsync(string userLoginName)
        {
            this.GetRoleCollectionFromUserAsync(userLoginName, null);
        }

        public void GetRoleCollectionFromUserAsync(string userLoginName, object userState)
        {
            if (this.GetRoleCollectionFromUserOperationCompleted == null)
            {
                this.GetRoleCollectionFromUserOperationCompleted = new SendOrPostCallback(this.OnGetRoleCollectionFromUserOperationCompleted);
            }
            this.InvokeAsync("GetRoleCollectionFromUser", new object[] { userLoginName }, this.GetRoleCollectionFromUserOperationCompleted, userState);
        }

        public event GetRoleCollectionFromUserCompletedEventHandler GetRoleCollectionFromUserCompleted;

        private void OnGetRoleCollectionFromUserOperationCompleted(object arg)
        {
            if (this.GetRoleCollectionFromUserCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetRoleCollectionFromUserCompleted(this, new GetRoleCollectionFromUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleCollectionFromGroup", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/directory/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public System.Xml.XmlNode GetRoleCollectionFromGroup(string groupName)
        {
            object[] results = this.Invoke("GetRoleCollectionFromGroup", new object[] { groupName });
            return (System.Xml.XmlNode)results[0];
        }

        public void GetRoleCollectionFromGroupAsync(string groupName)
        {
            this.GetRoleCollectionFromGroupAsync(groupName, null);
        }

        public void GetRoleCollectionFromGroupAsync(string groupName, object userState)
        {
            if (this.GetRoleCollectionFromGroupOperationCompleted == null)
            {
                this.GetRoleCollectionFromGroupOperationCompleted = new SendOrPostCallback(this.OnGetRoleCollectionFromGroupOperationCompleted);
            }
            this.InvokeAsync("GetRoleCollectionFromGroup", new object[] { groupName }, this.GetRoleCollectionFromGroupOperationCompleted, userState);
        }

        public event GetRoleCollectionFromGroupCompletedEventHandler GetRoleCollectionFromGroupCompleted;

        private void OnGetRoleCollectionFromGroupOperationCompleted(object arg)
        {
            if (this.GetRoleCollectionFromGroupCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetRoleCollectionFromGroupCompleted(this, new GetRoleCollectionFromGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetRolesAndPermissionsForSiteCompletedEventHandler(object sender, GetRolesAndPermissionsForSiteCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetRolesAndPermissionsForSiteCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetRolesAndPermissionsForSiteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetUserCollectionFromWebCompletedEventHandler(object sender, GetUserCollectionFromWebCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetUserCollectionFromWebCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetUserCollectionFromWebCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetGroupCollectionFromWebCompletedEventHandler(object sender, GetGroupCollectionFromWebCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetGroupCollectionFromWebCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetGroupCollectionFromWebCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetUserCollectionFromSiteCompletedEventHandler(object sender, GetUserCollectionFromSiteCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetUserCollectionFromSiteCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetUserCollectionFromSiteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetGroupCollectionFromSiteCompletedEventHandler(object sender, GetGroupCollectionFromSiteCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetGroupCollectionFromSiteCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetGroupCollectionFromSiteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetUserCollectionFromGroupCompletedEventHandler(object sender, GetUserCollectionFromGroupCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetUserCollectionFromGroupCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetUserCollectionFromGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetCurrentUserInfoCompletedEventHandler(object sender, GetCurrentUserInfoCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetCurrentUserInfoCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetCurrentUserInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetUserInfoCompletedEventHandler(object sender, GetUserInfoCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetUserInfoCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetUserInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetRoleCollectionFromUserCompletedEventHandler(object sender, GetRoleCollectionFromUserCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetRoleCollectionFromUserCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetRoleCollectionFromUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public delegate void GetRoleCollectionFromGroupCompletedEventHandler(object sender, GetRoleCollectionFromGroupCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetRoleCollectionFromGroupCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetRoleCollectionFromGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
