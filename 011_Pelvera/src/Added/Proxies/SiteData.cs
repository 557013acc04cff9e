// SOAP proxy of SharePoint's SiteData web service (/_vti_bin/SiteData.asmx), the client side that the files of this part
// call and do not hold, in the form of a generated web-service proxy. Built from a configurator (the
// connected context), it points at that context's web; callers may set Url themselves.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.SharePoint.Core.SiteDataManagement
{
    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "SiteDataSoap", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class SiteData : SoapHttpClientProtocol, IHttpWebRequestConfiguration
    {
        private SendOrPostCallback GetSiteAndWebOperationCompleted;
        private SendOrPostCallback GetURLSegmentsOperationCompleted;
        private SendOrPostCallback GetSiteUrlOperationCompleted;
        private SendOrPostCallback GetListOperationCompleted;
        private SendOrPostCallback GetWebOperationCompleted;
        private SendOrPostCallback EnumerateFolderOperationCompleted;
        private SendOrPostCallback GetAttachmentsOperationCompleted;
        private SendOrPostCallback GetChangesExOperationCompleted;

        public SiteData()
        {
        }

        public SiteData(ISoapRequestConfigurator configurator)
        {
            this.Configurator = configurator;
            this.Url = SoapEndpoint.GetServiceUrl(configurator, "SiteData.asmx");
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

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetSiteAndWeb", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public uint GetSiteAndWeb(string strUrl, out string strSite, out string strWeb)
        {
            object[] results = this.Invoke("GetSiteAndWeb", new object[] { strUrl });
            strSite = (string)results[1];
            strWeb = (string)results[2];
            return (uint)results[0];
        }

        public void GetSiteAndWebAsync(string strUrl)
        {
            this.GetSiteAndWebAsync(strUrl, null);
        }

        public void GetSiteAndWebAsync(string strUrl, object userState)
        {
            if (this.GetSiteAndWebOperationCompleted == null)
            {
                this.GetSiteAndWebOperationCompleted = new SendOrPostCallback(this.OnGetSiteAndWebOperationCompleted);
            }
            this.InvokeAsync("GetSiteAndWeb", new object[] { strUrl }, this.GetSiteAndWebOperationCompleted, userState);
        }

        public event GetSiteAndWebCompletedEventHandler GetSiteAndWebCompleted;

        private void OnGetSiteAndWebOperationCompleted(object arg)
        {
            if (this.GetSiteAndWebCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetSiteAndWebCompleted(this, new GetSiteAndWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetURLSegments", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool GetURLSegments(string strURL, out string strWebID, out string strBucketID, out string strListID, out string strItemID)
        {
            object[] results = this.Invoke("GetURLSegments", new object[] { strURL });
            strWebID = (string)results[1];
            strBucketID = (string)results[2];
            strListID = (string)results[3];
            strItemID = (string)results[4];
            return (bool)results[0];
        }

        public void GetURLSegmentsAsync(string strURL)
        {
            this.GetURLSegmentsAsync(strURL, null);
        }

        public void GetURLSegmentsAsync(string strURL, object userState)
        {
            if (this.GetURLSegmentsOperationCompleted == null)
            {
                this.GetURLSegmentsOperationCompleted = new SendOrPostCallback(this.OnGetURLSegmentsOperationCompleted);
            }
            this.InvokeAsync("GetURLSegments", new object[] { strURL }, this.GetURLSegmentsOperationCompleted, userState);
        }

        public event GetURLSegmentsCompletedEventHandler GetURLSegmentsCompleted;

        private void OnGetURLSegmentsOperationCompleted(object arg)
        {
            if (this.GetURLSegmentsCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetURLSegmentsCompleted(this, new GetURLSegmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetSiteUrl", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public uint GetSiteUrl(string Url, out string siteUrl, out string siteId)
        {
            object[] results = this.Invoke("GetSiteUrl", new object[] { Url });
            siteUrl = (string)results[1];
            siteId = (string)results[2];
            return (uint)results[0];
        }

        public void GetSiteUrlAsync(string Url)
        {
            this.GetSiteUrlAsync(Url, null);
        }

        public void GetSiteUrlAsync(string Url, object userState)
        {
            if (this.GetSiteUrlOperationCompleted == null)
            {
                this.GetSiteUrlOperationCompleted = new SendOrPostCallback(this.OnGetSiteUrlOperationCompleted);
            }
            this.InvokeAsync("GetSiteUrl", new object[] { Url }, this.GetSiteUrlOperationCompleted, userState);
        }

        public event GetSiteUrlCompletedEventHandler GetSiteUrlCompleted;

        private void OnGetSiteUrlOperationCompleted(object arg)
        {
            if (this.GetSiteUrlCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetSiteUrlCompleted(this, new GetSiteUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetList", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public uint GetList(string strListName, out _sListMetadata sListMetadata, out _sProperty[] vProperties)
        {
            object[] results = this.Invoke("GetList", new object[] { strListName });
            sListMetadata = (_sListMetadata)results[1];
            vProperties = (_sProperty[])results[2];
            return (uint)results[0];
        }

        public void GetListAsync(string strListName)
        {
            this.GetListAsync(strListName, null);
        }

        public void GetListAsync(string strListName, object userState)
        {
            if (this.GetListOperationCompleted == null)
            {
                this.GetListOperationCompleted = new SendOrPostCallback(this.OnGetListOperationCompleted);
            }
            this.InvokeAsync("GetList", new object[] { strListName }, this.GetListOperationCompleted, userState);
        }

        public event GetListCompletedEventHandler GetListCompleted;

        private void OnGetListOperationCompleted(object arg)
        {
            if (this.GetListCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetListCompleted(this, new GetListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetWeb", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public uint GetWeb(out _sWebMetadata sWebMetadata, out _sWebWithTime[] vWebs, out _sListWithTime[] vLists, out _sFPUrl[] vFPUrls, out string strRoles, out string[] vRolesUsers, out string[] vRolesGroups)
        {
            object[] results = this.Invoke("GetWeb", new object[] {  });
            sWebMetadata = (_sWebMetadata)results[1];
            vWebs = (_sWebWithTime[])results[2];
            vLists = (_sListWithTime[])results[3];
            vFPUrls = (_sFPUrl[])results[4];
            strRoles = (string)results[5];
            vRolesUsers = (string[])results[6];
            vRolesGroups = (string[])results[7];
            return (uint)results[0];
        }

        public void GetWebAsync()
        {
            this.GetWebAsync(null);
        }

        public void GetWebAsync(object userState)
        {
            if (this.GetWebOperationCompleted == null)
            {
                this.GetWebOperationCompleted = new SendOrPostCallback(this.OnGetWebOperationCompleted);
            }
            this.InvokeAsync("GetWeb", new object[] {  }, this.GetWebOperationCompleted, userState);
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

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/EnumerateFolder", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public uint EnumerateFolder(string strFolderUrl, out _sFPUrl[] vUrls)
        {
            object[] results = this.Invoke("EnumerateFolder", new object[] { strFolderUrl });
            vUrls = (_sFPUrl[])results[1];
            return (uint)results[0];
        }

        public void EnumerateFolderAsync(string strFolderUrl)
        {
            this.EnumerateFolderAsync(strFolderUrl, null);
        }

        public void EnumerateFolderAsync(string strFolderUrl, object userState)
        {
            if (this.EnumerateFolderOperationCompleted == null)
            {
                this.EnumerateFolderOperationCompleted = new SendOrPostCallback(this.OnEnumerateFolderOperationCompleted);
            }
            this.InvokeAsync("EnumerateFolder", new object[] { strFolderUrl }, this.EnumerateFolderOperationCompleted, userState);
        }

        public event EnumerateFolderCompletedEventHandler EnumerateFolderCompleted;

        private void OnEnumerateFolderOperationCompleted(object arg)
        {
            if (this.EnumerateFolderCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.EnumerateFolderCompleted(this, new EnumerateFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetAttachments", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public uint GetAttachments(string strListName, string strItemId, out string[] vAttachments)
        {
            object[] results = this.Invoke("GetAttachments", new object[] { strListName, strItemId });
            vAttachments = (string[])results[1];
            return (uint)results[0];
        }

        public void GetAttachmentsAsync(string strListName, string strItemId)
        {
            this.GetAttachmentsAsync(strListName, strItemId, null);
        }

        public void GetAttachmentsAsync(string strListName, string strItemId, object userState)
        {
            if (this.GetAttachmentsOperationCompleted == null)
            {
                this.GetAttachmentsOperationCompleted = new SendOrPostCallback(this.OnGetAttachmentsOperationCompleted);
            }
            this.InvokeAsync("GetAttachments", new object[] { strListName, strItemId }, this.GetAttachmentsOperationCompleted, userState);
        }

        public event GetAttachmentsCompletedEventHandler GetAttachmentsCompleted;

        private void OnGetAttachmentsOperationCompleted(object arg)
        {
            if (this.GetAttachmentsCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetAttachmentsCompleted(this, new GetAttachmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetChangesEx", RequestNamespace = "http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetChangesEx(int version, string xmlInput)
        {
            object[] results = this.Invoke("GetChangesEx", new object[] { version, xmlInput });
            return (string)results[0];
        }

        public void GetChangesExAsync(int version, string xmlInput)
        {
            this.GetChangesExAsync(version, xmlInput, null);
        }

        public void GetChangesExAsync(int version, string xmlInput, object userState)
        {
            if (this.GetChangesExOperationCompleted == null)
            {
                this.GetChangesExOperationCompleted = new SendOrPostCallback(this.OnGetChangesExOperationCompleted);
            }
            this.InvokeAsync("GetChangesEx", new object[] { version, xmlInput }, this.GetChangesExOperationCompleted, userState);
        }

        public event GetChangesExCompletedEventHandler GetChangesExCompleted;

        private void OnGetChangesExOperationCompleted(object arg)
        {
            if (this.GetChangesExCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.GetChangesExCompleted(this, new GetChangesExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetSiteAndWebCompletedEventHandler(object sender, GetSiteAndWebCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetSiteAndWebCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetSiteAndWebCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public uint Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (uint)this.results[0];
            }
        }

        public string strSite
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[1];
            }
        }

        public string strWeb
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[2];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetURLSegmentsCompletedEventHandler(object sender, GetURLSegmentsCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetURLSegmentsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetURLSegmentsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public bool Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (bool)this.results[0];
            }
        }

        public string strWebID
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[1];
            }
        }

        public string strBucketID
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[2];
            }
        }

        public string strListID
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[3];
            }
        }

        public string strItemID
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[4];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetSiteUrlCompletedEventHandler(object sender, GetSiteUrlCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetSiteUrlCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetSiteUrlCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public uint Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (uint)this.results[0];
            }
        }

        public string siteUrl
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[1];
            }
        }

        public string siteId
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[2];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public delegate void GetListCompletedEventHandler(object sender, GetListCompletedEventArgs e);

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetListCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public uint Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (uint)this.results[0];
            }
        }

        public _sListMetadata sListMetadata
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (_sListMetadata)this.results[1];
            }
        }

        public _sProperty[] vProperties
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (_sProperty[])this.results[2];
            }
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

        public uint Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (uint)this.results[0];
            }
        }

        public _sWebMetadata sWebMetadata
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (_sWebMetadata)this.results[1];
            }
        }

        public _sWebWithTime[] vWebs
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (_sWebWithTime[])this.results[2];
            }
        }

        public _sListWithTime[] vLists
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (_sListWithTime[])this.results[3];
            }
        }

        public _sFPUrl[] vFPUrls
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (_sFPUrl[])this.results[4];
            }
        }

        public string strRoles
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[5];
            }
        }

        public string[] vRolesUsers
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string[])this.results[6];
            }
        }

        public string[] vRolesGroups
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string[])this.results[7];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class EnumerateFolderCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal EnumerateFolderCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public uint Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (uint)this.results[0];
            }
        }

        public _sFPUrl[] vUrls
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (_sFPUrl[])this.results[1];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetAttachmentsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetAttachmentsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public uint Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (uint)this.results[0];
            }
        }

        public string[] vAttachments
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string[])this.results[1];
            }
        }

    }

    [System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3752.0")]
    public partial class GetChangesExCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal GetChangesExCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
