// Missing base of the engine ListExporter (its ExportJobBase half): the source the job was created for and the run of
// one export (beginExport). The class overrides the four steps of a run; the items of the run are exported by the
// class's ExportItems. Written from the class's calls and overrides.
using System.Net;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace ListExport
{
    public abstract class ExportJobBase
    {
        protected ExportJobBase(string siteUrl, string webUrl, string listId, ICredentials credentials, SPAuthenticationMode authenticationMode)
        {
            SiteUrl = siteUrl;
            WebUrl = webUrl;
            ListId = listId;
            Credentials = credentials;
            AuthenticationMode = authenticationMode;
        }

        /// <summary>The site collection the job exports from.</summary>
        public string SiteUrl { get; private set; }
        /// <summary>The site the job exports from.</summary>
        public string WebUrl { get; private set; }
        /// <summary>The list the job was created for.</summary>
        public string ListId { get; private set; }
        public ICredentials Credentials { get; private set; }
        public SPAuthenticationMode AuthenticationMode { get; private set; }

        /// <summary>Before anything of the run is prepared.</summary>
        internal virtual void OnBeforeExport()
        {
        }

        /// <summary>Resets the run's counters and files; false stops the run.</summary>
        internal virtual bool PrepareExport2()
        {
            return true;
        }

        /// <summary>Loads what the run exports with (rules, templates, output folders); false stops the run.</summary>
        internal virtual bool InitializeExport()
        {
            return true;
        }

        /// <summary>Exports the items selected in the task.</summary>
        internal abstract void ExportItems();

        /// <summary>Closes the writers and connections of the run.</summary>
        internal virtual void CloseExport()
        {
        }

        /// <summary>One export run: the preparation steps, the selected items, then the closing step (also after a failure).</summary>
        internal void beginExport()
        {
            try
            {
                OnBeforeExport();
                if (PrepareExport2() && InitializeExport())
                {
                    ExportItems();
                }
            }
            finally
            {
                CloseExport();
            }
        }
    }
}
