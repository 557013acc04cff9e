using System;

namespace MetadataImport
{
    /// <summary>
    /// This class holds the document metadata table and its values for the process to be executed.
    /// </summary>
    public partial class ImportDocument
    {
        #region MEMBERS
        
        /// <summary>
        /// Holds the SharePoint server client access object.
        /// </summary>
        private SourceConnector sourceHandler;

        #endregion MEMBERS

        #region PROPERTIES

        /// <summary>
        /// Holds the SharePoint server client access object.
        /// </summary>
        public SourceConnector SourceHandler
        {
            get
            {
                if (sourceHandler == null)
                {
                    CreateSourceHandler();
                }

                return sourceHandler;
            }
        }

        #endregion PROPERTIES

        #region METHODS

        /// <summary>
        /// Creates an instance of the SharePoint access object with the settings of the current working mode
        /// and reads the configured details unless they are already loaded.
        /// </summary>
        public void CreateSourceHandler()
        {
            // Each early return below leaves the handler without a server and without loaded
            // details.
            sourceHandler = new SourceConnector(GetWorkingMode());

            String workingMode = GetWorkingMode();

            if (workingMode == ResourceStrings.Uploader())
            {
                // Without a stored job file there is no storage server to read, so no details are
                // loaded.
                if (GetSelfPath() == "")
                {
                    return;
                }

                sourceHandler.ProductionServer = GetDocumentStorageServer();
            }
            else if (workingMode == ResourceStrings.Integrator())
            {
                if (destination.ProductionServer == "")
                {
                    return;
                }

                sourceHandler.ProductionServer = destination.ProductionServer;
                sourceHandler.ProductionServerUser = destination.ProductionServerUser;

                // Clearing IsDirty forces the details to load below, even after FillTable has set
                // it.
                IsDirty = false;
            }
            else if (workingMode == ResourceStrings.ContentMigrator())
            {
                // The URL is logged before the empty check, so an empty value is logged too.
                Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.TargetServer(), ResourceStrings.TargetServerProduction(), source.EnvironmentServerUrl);

                if (source.EnvironmentServerUrl == "")
                {                     
                    return;
                }

                sourceHandler.ProductionServer = source.EnvironmentServerUrl;
                sourceHandler.ProductionServerUser = source.EnvironmentServerUser;
            }

            // IsDirty set by FillTable skips loading, so paging does not reload the configured
            // details.
            if (!IsDirty)
            {
                sourceHandler.LoadConfiguredDetails();
            }
        }

        /// <summary>
        /// This method creates the export file handler and reads the configured destination details.
        /// </summary>
        public void CreateExportHandler()
        {
            exportHandler = new ExportFileHandler(GetWorkingMode());

            // When copying files, the site and details are not loaded here; Save sets the site
            // afterwards.
            if (!CopyFiles)
            {
                exportHandler.DestinationSite = GetDestinationSharePointObjectName();
                Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.TargetServer(), ResourceStrings.DestinationSiteName(), GetDestinationSharePointObjectName());
                
                exportHandler.LoadConfiguredDetails();
            }            
        }

        /// <summary>
        /// This method creates the data writer and reads the configured source path details.
        /// </summary>
        public void CreateTableHandler()
        {
            tableHandler = new DataWriter(GetWorkingMode());

            // When copying files, the source path and details are not loaded here; Save sets the
            // path afterwards.
            if (!CopyFiles)
            {
                tableHandler.SourceSitePhysicalPath = GetSourceSite();
                Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.TargetServer(), ResourceStrings.ServerFileSystemPath(), GetSourceSite());
                
                tableHandler.LoadConfiguredDetails();
            }
        }

        #endregion METHODS
    }
}
