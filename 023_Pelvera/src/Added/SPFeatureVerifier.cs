// The updater's probe for the program's own server service, which no file holds: written from its caller, the
// quick-update wizard's site page (022 QuickUpdateViews/UrlSelectionView), which keeps the answer as the task's
// HasDocKITServices. It asks the service as the updater's runner does (TaskRunnerCore: SPMetadataRemoteUpdater and its
// CanUpdateSystemMetadata), after 018's SPFeatureVerifier of the migrator.
using System;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public static class SPFeatureVerifier
    {
        /// <summary>True when the server service under url answers and can update system metadata.</summary>
        public static bool VerifyDockitServicesExistence(string url, HttpRequestManager requestManager, SPVersion version)
        {
            bool hasServices = false;
            Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater updater = null;
            try
            {
                updater = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(url, string.Empty, requestManager, version);
                hasServices = updater.CanUpdateSystemMetadata;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(SPFeatureVerifier), nameof(VerifyDockitServicesExistence), url, hasServices.ToString());
            }
            catch (Exception exception)
            {
                hasServices = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(SPFeatureVerifier), nameof(VerifyDockitServicesExistence), exception.Message);
            }
            finally
            {
                if (updater != null)
                {
                    updater.Dispose();
                }
            }
            return hasServices;
        }
    }
}
