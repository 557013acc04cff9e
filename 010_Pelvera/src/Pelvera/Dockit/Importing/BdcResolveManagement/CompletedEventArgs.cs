// Completed-event arguments of the importer's BdcResolveManagement web-service proxy, in the generated-proxy style of its
// delegate beside this file; missing from the first commit. No file reads the call's result, so it is kept as it came.
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;

namespace Pelvera.Dockit.Importing.BdcResolveManagement
{
    [GeneratedCode("System.Web.Services", "4.7.2053.0"), DebuggerStepThrough, DesignerCategory("code")]
    public class ResolveCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal ResolveCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }
    }
}
