/*
 * Checks whether a site offers the remote service that can update system metadata. It returns the
 * answer as a bool and the host name through an out parameter. An SPMetadataRemoteUpdater is
 * created for the URLs and version, queried, and disposed in the finally block whether or not an
 * exception occurred.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;

using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.Windows.Application.Text;
using Pelvera.DMS;

using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.SPInfo;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica;
using WF.RaltaTix.Cloud.Exporting.Source;

using XL15 = WF.RaltaTix.Cloud.Exporting.Source;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public static class SPFeatureVerifier
    {
        public static bool VerifyXPlicaServicesExistence(string url, string siteUrl, RequestManager requestManager, SPVersion version, out string hostName)
        {
            XPlica.Exporting.SOM.SPMetadataRemoteUpdater spMetadataRemoteUpdater = null;
            bool isStsExport = false;
            // Assigned before the try, so the out parameter holds an empty string on every path
            // where no host name is fetched.
            hostName = string.Empty;
            try
            {
                spMetadataRemoteUpdater = new XPlica.Exporting.SOM.SPMetadataRemoteUpdater(url, siteUrl, requestManager,version);
                isStsExport = spMetadataRemoteUpdater.CanUpdateSystemMetadata;
                // The host name is requested only when system metadata can be updated.
                if (spMetadataRemoteUpdater.CanUpdateSystemMetadata)
                {
                    hostName = spMetadataRemoteUpdater.GetHostName();
                }

                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiConstants.ErrorLogTitle, Pelvera.XPlica.Exporting.Constants.XPlicaServicesExistence, url, "Have any STS XPlica Service: " + isStsExport);
            }
            catch (ApplicationException excep)
            {
                isStsExport = false;
                throw excep;
            }
            catch (Exception excep)
            {
                isStsExport = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiConstants.ErrorLogTitle, Constants.XPlicaServicesExistenceErrors, excep.Message);
            }
            finally
            {
                if (spMetadataRemoteUpdater != null)
                {
                    spMetadataRemoteUpdater.Dispose();
                    spMetadataRemoteUpdater = null;
                }
            }

            return isStsExport;
        }
    }
}
