// The web part retry of TaskRunnerCore.EnumerateList (the web parts queued in _webPartsToRetry are added again to their pages on
// the destination web once both webs are known, and the ID the destination gives a list form web part is handed to the
// other queued parts of that page). Missing from the first commit: 032's SPWebPart and SPWeb hold no such members. The
// part is added through the destination web's web part pages service (032's WebPartPagesWebService, as 032's
// SPList.CreateWebPart adds parts), from the definition 032's SPWebPart.ExportWebPart gives.
using System;
using System.Runtime.CompilerServices;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.WebPartPagesManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class WebPartRetryMembers
    {
        // The ID the destination assigned, recorded for a queued part of the same page (SetID).
        private static readonly ConditionalWeakTable<SPWebPart, string> _assignedIds = new ConditionalWeakTable<SPWebPart, string>();

        /// <summary>True for a list form web part (its definition names the list form web part type).</summary>
        public static bool IsFormWebPart(this SPWebPart webPart)
        {
            XmlNode definition = webPart.ExportWebPart();
            return definition != null && definition.OuterXml.IndexOf("ListFormWebPart", StringComparison.OrdinalIgnoreCase) >= 0;
        }

        /// <summary>Records the ID the destination gave the page's form web part; ProcessWebPart writes it into the part's
        /// definition when it adds the part.</summary>
        public static void SetID(this SPWebPart webPart, string id)
        {
            _assignedIds.Remove(webPart);
            if (!string.IsNullOrEmpty(id))
            {
                _assignedIds.Add(webPart, id);
            }
        }

        /// <summary>
        /// Adds the web part to the page at pageUrl on this (destination) web; webPartId is the ID the page gives it. The
        /// source web is where the part was read (its definition already names lists by title). False when the part
        /// could not be added.
        /// </summary>
        public static bool ProcessWebPart(this SPWeb web, string pageUrl, SPWebPart webPart, SPWeb sourceWeb, ref string webPartId)
        {
            XmlNode definition = webPart != null ? webPart.ExportWebPart() : null;
            if (definition == null || string.IsNullOrEmpty(pageUrl))
            {
                return false;
            }
            string assignedId;
            if (_assignedIds.TryGetValue(webPart, out assignedId))
            {
                XmlElement root = definition as XmlElement ?? (definition as XmlDocument)?.DocumentElement;
                if (root != null && root.HasAttribute("ID"))
                {
                    root.SetAttribute("ID", assignedId);
                }
                else if (root != null && root["ID"] != null)
                {
                    root["ID"].InnerText = assignedId;
                }
            }
            using (WebPartPagesWebService service = new WebPartPagesWebService())
            {
                service.Url = web.Url.TrimEnd('/') + "/_vti_bin/WebPartPages.asmx";
                service.Credentials = web.RequestManager.Credentials;
                web.RequestManager.AssociateCredentialConfiguration(service, service.Url);
                Guid id = service.AddWebPart(pageUrl, definition.OuterXml, Storage.Shared);
                webPartId = id.ToString();
                return true;
            }
        }
    }
}
