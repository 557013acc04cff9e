// Base of the migrator's task runner (missing from the first commit), written from TaskRunnerCore's constructors: it keeps
// the server connection settings, credentials and authentication modes that the runner is built with.
using System.Net;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public abstract class TaskRunnerBase
    {
        protected string serverUrl;
        protected string token;
        protected bool useDefaultCredentials;
        protected bool encrypt;
        protected bool compress;
        protected ICredentials sourceCredentials;
        protected ICredentials destinationCredentials;
        protected bool useWebApplicationPolicy;
        protected SPAuthenticationMode sourceAuthenticationMode;
        protected SPAuthenticationMode destinationAuthenticationMode;
        protected CookieContainer sourceCookieContainer;
        protected CookieContainer destinationCookieContainer;

        protected TaskRunnerBase()
        {
        }

        protected TaskRunnerBase(string serverUrl, string token, bool useDefaultCredentials, bool encrypt, bool compress,
            ICredentials sourceCredentials, ICredentials destinationCredentials, SPAuthenticationMode sourceAuthenticationMode,
            SPAuthenticationMode destinationAuthenticationMode, CookieContainer sourceContainer, CookieContainer destinationContainer)
        {
            this.serverUrl = serverUrl;
            this.token = token;
            this.useDefaultCredentials = useDefaultCredentials;
            this.encrypt = encrypt;
            this.compress = compress;
            this.sourceCredentials = sourceCredentials;
            this.destinationCredentials = destinationCredentials;
            this.sourceAuthenticationMode = sourceAuthenticationMode;
            this.destinationAuthenticationMode = destinationAuthenticationMode;
            this.sourceCookieContainer = sourceContainer;
            this.destinationCookieContainer = destinationContainer;
        }

        // The steps of an export run, which the runner overrides (TaskRunnerCore .Initialization: Initialize, PrepareExportProcess;
        // .BeginExportProcess: BeginExportProcess; .ExportProcess: ExportProcess; .RunTask: EndExportProcess). A runner that overrides none exports nothing.
        internal virtual void Initialize()
        {
        }

        internal virtual bool PrepareExportProcess()
        {
            return false;
        }

        internal virtual bool BeginExportProcess()
        {
            return false;
        }

        internal virtual void ExportProcess()
        {
        }

        internal virtual void EndExportProcess()
        {
        }
    }
}
