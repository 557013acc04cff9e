namespace Pelvera.XPlica.Exporting.XPlicaListManagement15 {
    using System.CodeDom.Compiler;
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Web.Services;

    [SerializableAttribute()]
    [GeneratedCodeAttribute("System.Xml", "4.0.30319.17929")]
    [XmlTypeAttribute(Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class ViewDetails {
        
        private string[] viewFieldsField;
        
        private string titleField;
        
        private string contentTypeIDField;
        
        private string viewDataField;
        
        private string viewQueryField;
        
        private uint rowLimitField;
        
        private bool pagedField;
        
        private bool defaultViewField;
        
        private bool scopeField;

        private bool personalViewField;

        private bool mobileViewField;

        private bool mobileDefaultViewField;

        private string viewTypeField;
        
        public string[] ViewFields {
            get {
                return this.viewFieldsField;
            }
            set {
                this.viewFieldsField = value;
            }
        }
        
        public string Title {
            get {
                return this.titleField;
            }
            set {
                this.titleField = value;
            }
        }
        
        public string ContentTypeID {
            get {
                return this.contentTypeIDField;
            }
            set {
                this.contentTypeIDField = value;
            }
        }
        
        public string ViewData {
            get {
                return this.viewDataField;
            }
            set {
                this.viewDataField = value;
            }
        }
        
        public string ViewQuery {
            get {
                return this.viewQueryField;
            }
            set {
                this.viewQueryField = value;
            }
        }
        
        public uint RowLimit {
            get {
                return this.rowLimitField;
            }
            set {
                this.rowLimitField = value;
            }
        }
        
        public bool Paged {
            get {
                return this.pagedField;
            }
            set {
                this.pagedField = value;
            }
        }
        
        public bool DefaultView {
            get {
                return this.defaultViewField;
            }
            set {
                this.defaultViewField = value;
            }
        }
        
        public bool Scope {
            get {
                return this.scopeField;
            }
            set {
                this.scopeField = value;
            }
        }

        public bool PersonalView {
            get {
                return this.personalViewField;
            }
            set {
                this.personalViewField = value;
            }
        }

        public bool MobileView {
            get {
                return this.mobileViewField;
            }
            set {
                this.mobileViewField = value;
            }
        }

        public bool MobileDefaultView {
            get {
                return this.mobileDefaultViewField;
            }
            set {
                this.mobileDefaultViewField = value;
            }
        }

        public string ViewType {
            get {
                return this.viewTypeField;
            }
            set {
                this.viewTypeField = value;
            }
        }
    }
    
    [SerializableAttribute()]
    [GeneratedCodeAttribute("System.Xml", "4.0.30319.17929")]
    [XmlTypeAttribute(Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class SiteCreationDetails {
        
        private string siteNameField;
        
        private string siteUrlField;
        
        private string siteDescriptionField;
        
        private bool quickLaunchEnabledField;
        
        private bool addToTopParentNavField;
        
        private bool useParentTopNavField;
        
        private string templateField;
        
        private int languageField;
        
        private bool uniquePermissionsField;
        
        [XmlAttributeAttribute()]
        public string SiteName {
            get {
                return this.siteNameField;
            }
            set {
                this.siteNameField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public string SiteUrl {
            get {
                return this.siteUrlField;
            }
            set {
                this.siteUrlField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public string SiteDescription {
            get {
                return this.siteDescriptionField;
            }
            set {
                this.siteDescriptionField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool QuickLaunchEnabled {
            get {
                return this.quickLaunchEnabledField;
            }
            set {
                this.quickLaunchEnabledField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool AddToTopParentNav {
            get {
                return this.addToTopParentNavField;
            }
            set {
                this.addToTopParentNavField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool UseParentTopNav {
            get {
                return this.useParentTopNavField;
            }
            set {
                this.useParentTopNavField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public string Template {
            get {
                return this.templateField;
            }
            set {
                this.templateField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public int Language {
            get {
                return this.languageField;
            }
            set {
                this.languageField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool UniquePermissions {
            get {
                return this.uniquePermissionsField;
            }
            set {
                this.uniquePermissionsField = value;
            }
        }
    }
    
    [SerializableAttribute()]
    [GeneratedCodeAttribute("System.Xml", "4.0.30319.17929")]
    [XmlTypeAttribute(Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class ListCreationDetails {
        
        private string descriptionField;
        
        private int templateIDField;
        
        private bool quickLaunchField;
        
        private bool showUserField;
        
        private bool allowMultiResponsesField;
        
        [XmlAttributeAttribute()]
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public int TemplateID {
            get {
                return this.templateIDField;
            }
            set {
                this.templateIDField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool QuickLaunch {
            get {
                return this.quickLaunchField;
            }
            set {
                this.quickLaunchField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool ShowUser {
            get {
                return this.showUserField;
            }
            set {
                this.showUserField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool AllowMultiResponses {
            get {
                return this.allowMultiResponsesField;
            }
            set {
                this.allowMultiResponsesField = value;
            }
        }
        
        private bool enablePeopleSelectorField;
        
        private bool enableVersioningField;
        
        private bool requireModerationField;
        
        private bool enableMinorVersionField;
        
        private bool forceCheckoutField;
        
        private bool enableContentTypesField;
        
        private bool enableFolderCreationField;
        
        private bool excludeFromOfflineClientField;
        
        private int draftVersionVisibilityField;
        
        private int majorVersionLimitField;
        
        private int draftMajorVersionsLimitField;
        
        private string templateFeatureIDField;
        
        private string listUrlField;
        
        private string externalDataSourceNameField;
        
        private string documentTemplateIDField;
        
        [XmlAttributeAttribute()]
        public bool EnablePeopleSelector {
            get {
                return this.enablePeopleSelectorField;
            }
            set {
                this.enablePeopleSelectorField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool EnableVersioning {
            get {
                return this.enableVersioningField;
            }
            set {
                this.enableVersioningField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool RequireModeration {
            get {
                return this.requireModerationField;
            }
            set {
                this.requireModerationField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool EnableMinorVersion {
            get {
                return this.enableMinorVersionField;
            }
            set {
                this.enableMinorVersionField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool ForceCheckout {
            get {
                return this.forceCheckoutField;
            }
            set {
                this.forceCheckoutField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool EnableContentTypes {
            get {
                return this.enableContentTypesField;
            }
            set {
                this.enableContentTypesField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool EnableFolderCreation {
            get {
                return this.enableFolderCreationField;
            }
            set {
                this.enableFolderCreationField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public bool ExcludeFromOfflineClient {
            get {
                return this.excludeFromOfflineClientField;
            }
            set {
                this.excludeFromOfflineClientField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public int DraftVersionVisibility {
            get {
                return this.draftVersionVisibilityField;
            }
            set {
                this.draftVersionVisibilityField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public int MajorVersionLimit {
            get {
                return this.majorVersionLimitField;
            }
            set {
                this.majorVersionLimitField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public int DraftMajorVersionsLimit {
            get {
                return this.draftMajorVersionsLimitField;
            }
            set {
                this.draftMajorVersionsLimitField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public string TemplateFeatureID {
            get {
                return this.templateFeatureIDField;
            }
            set {
                this.templateFeatureIDField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public string ListUrl {
            get {
                return this.listUrlField;
            }
            set {
                this.listUrlField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public string ExternalDataSourceName {
            get {
                return this.externalDataSourceNameField;
            }
            set {
                this.externalDataSourceNameField = value;
            }
        }
        
        [XmlAttributeAttribute()]
        public string DocumentTemplateID {
            get {
                return this.documentTemplateIDField;
            }
            set {
                this.documentTemplateIDField = value;
            }
        }
    }
    
    [SerializableAttribute()]
    [GeneratedCodeAttribute("System.Xml", "4.0.30319.17929")]
    [XmlTypeAttribute(Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class ColumnDetails {
        
        private System.Xml.XmlElement fieldSchemaField;
        
        private string defaultViewField;
        
        private string contentTypeField;
        
        public System.Xml.XmlElement FieldSchema {
            get {
                return this.fieldSchemaField;
            }
            set {
                this.fieldSchemaField = value;
            }
        }
        
        public string DefaultView {
            get {
                return this.defaultViewField;
            }
            set {
                this.defaultViewField = value;
            }
        }
        
        public string ContentType {
            get {
                return this.contentTypeField;
            }
            set {
                this.contentTypeField = value;
            }
        }
    }
    
    [SerializableAttribute()]
    [GeneratedCodeAttribute("System.Xml", "4.0.30319.17929")]
    [XmlTypeAttribute(Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class TermSetDetails {
        
        private string termSetNameField;
        
        private string termSetGUIDField;
        
        private string parentGroupNameField;
        
        private string parentGroupGUIDField;
        
        private string parentTermStoreNameField;
        
        private string parentTermStoreGUIDField;
        
        public string TermSetName {
            get {
                return this.termSetNameField;
            }
            set {
                this.termSetNameField = value;
            }
        }
        
        public string TermSetGUID {
            get {
                return this.termSetGUIDField;
            }
            set {
                this.termSetGUIDField = value;
            }
        }
        
        public string ParentGroupName {
            get {
                return this.parentGroupNameField;
            }
            set {
                this.parentGroupNameField = value;
            }
        }
        
        public string ParentGroupGUID {
            get {
                return this.parentGroupGUIDField;
            }
            set {
                this.parentGroupGUIDField = value;
            }
        }
        
        public string ParentTermStoreName {
            get {
                return this.parentTermStoreNameField;
            }
            set {
                this.parentTermStoreNameField = value;
            }
        }
        
        public string ParentTermStoreGUID {
            get {
                return this.parentTermStoreGUIDField;
            }
            set {
                this.parentTermStoreGUIDField = value;
            }
        }
    }

    [GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class GetTermSetInformationCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;

        internal GetTermSetInformationCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public TermSetDetails[] Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((TermSetDetails[])(this.results[0]));
            }
        }
    }
    
    [GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class AssociateContentTypesCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;

        internal AssociateContentTypesCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string[] Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }
    
    [GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class CreateContentTypesCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;

        internal CreateContentTypesCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class CreateContentTypeSOMCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;

        internal CreateContentTypeSOMCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string[] Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }
    
    [GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class CreateListColumnCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;

        internal CreateListColumnCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string[] Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }
    
    [GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class CreateSiteColumnCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;

        internal CreateSiteColumnCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string[] Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }
    
    [GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class AssociateSiteColumnsCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;

        internal AssociateSiteColumnsCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string[] Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string[])(this.results[0]));
            }
        }
    }
}
