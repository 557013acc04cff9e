// Completed-event arguments of the importer's AuthenticationManagement web-service proxy, in the generated-proxy style of its
// delegates beside this file (the proxy's result types follow the same service's proxy in 032).
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;

namespace Pelvera.Dockit.Importing.AuthenticationManagement
{

    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class ModeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ModeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public AuthenticationMode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (AuthenticationMode)this.results[0];
            }
        }
    }
}
