// Completed-event arguments of the importer's UserGroupManagement web-service proxy, in the generated-proxy style of its
// delegates beside this file (the proxy's result types follow the same service's proxy in 032).
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;

namespace Pelvera.Dockit.Importing.UserGroupManagement
{








    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class GetAllUserCollectionFromWebCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetAllUserCollectionFromWebCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
    public class GetGroupCollectionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetGroupCollectionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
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
