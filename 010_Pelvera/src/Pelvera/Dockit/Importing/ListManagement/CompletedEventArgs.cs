// Completed-event arguments of the importer's ListManagement web-service proxy, in the generated-proxy style of its
// delegates beside this file (the proxy's result types follow the same service's proxy in 032).
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;

namespace Pelvera.Dockit.Importing.ListManagement
{
    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class AddAttachmentCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal AddAttachmentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (string)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class AddDiscussionBoardItemCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal AddDiscussionBoardItemCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class AddListCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal AddListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class AddListFromFeatureCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal AddListFromFeatureCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class AddWikiPageCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal AddWikiPageCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class ApplyContentTypeToListCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ApplyContentTypeToListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class CheckInFileCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal CheckInFileCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public bool Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (bool)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class CheckOutFileCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal CheckOutFileCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public bool Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (bool)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class CreateContentTypeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal CreateContentTypeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (string)this.results[0];
            }
        }
    }


    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class DeleteContentTypeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal DeleteContentTypeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class DeleteContentTypeXmlDocumentCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal DeleteContentTypeXmlDocumentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }


    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetAttachmentCollectionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetAttachmentCollectionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListAndViewCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListAndViewCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListCollectionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListCollectionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListContentTypeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListContentTypeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListContentTypesAndPropertiesCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListContentTypesAndPropertiesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListContentTypesCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListContentTypesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListItemChangesCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListItemChangesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListItemChangesSinceTokenCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListItemChangesSinceTokenCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListItemChangesWithKnowledgeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListItemChangesWithKnowledgeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetListItemsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetListItemsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (string)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetVersionCollectionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetVersionCollectionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class UndoCheckOutCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal UndoCheckOutCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public bool Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (bool)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class UpdateContentTypeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal UpdateContentTypeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class UpdateContentTypeXmlDocumentCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal UpdateContentTypeXmlDocumentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class UpdateContentTypesXmlDocumentCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal UpdateContentTypesXmlDocumentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class UpdateListCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal UpdateListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public bool Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (bool)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class UpdateListItemsCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal UpdateListItemsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class UpdateListItemsWithKnowledgeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal UpdateListItemsWithKnowledgeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public System.Xml.XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (System.Xml.XmlNode)this.results[0];
            }
        }
    }
}
