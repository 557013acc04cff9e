using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Security;

namespace Pelvera.SandBox.Features.Feature1
{
    /// <summary>
    /// This class handles events raised during feature activation, deactivation, installation, uninstallation, and upgrade.
    /// </summary>
    /// <remarks>
    /// The GUID attached to this class may be used during packaging and should not be modified.
    /// </remarks>

    [Guid("724ce29a-c992-412e-806c-9d702c5a5422")]
    public class Feature1EventReceiver : SPFeatureReceiver
    {
        public override void FeatureActivated(SPFeatureReceiverProperties properties)
        {
        }
     

        public override void FeatureDeactivating(SPFeatureReceiverProperties properties)
        {
            //For Deleting Page files
            SPSite oSPSite = properties.Feature.Parent as SPSite;
            // OpenWeb with no arguments opens the web at the site's root URL; this receiver never
            // disposes it.
            SPWeb oSPWeb = oSPSite.OpenWeb();
            // The path is built from the site URL, so the folder is looked up under the root web
            // and must be named exactly PelveraPages.
            SPFolder oFolder = oSPWeb.GetFolder(oSPSite.Url + "/PelveraPages");
            // Deleting the folder also removes every page inside it; if the folder does not exist
            // this call fails and deactivation stops.
            oFolder.Delete();
        }


        public override void FeatureInstalled(SPFeatureReceiverProperties properties)
        {
        }


        public override void FeatureUninstalling(SPFeatureReceiverProperties properties)
        {
        }
    }
}
