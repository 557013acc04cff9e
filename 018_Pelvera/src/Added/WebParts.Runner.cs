// The web part copy of a list form page or of a page file (part 032's SPList.CreateWebPart and SPFile.CreateWebPart)
// under the names TaskRunnerCore.ListWebParts calls it by: missing from the first commit. 032 copies the web parts and points a
// source list's references at the target list of the same title itself; the runner reads what could not be copied as
// one remark a line (the messages 032 returns), and the GUID pairs and term set ids it keeps by ref stay as they are.
using System;
using System.Collections.Generic;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.ProcessManagement;

namespace Pelvera.XPlica.Exporting
{
    internal static class WebPartsRunnerMembers
    {
        /// <summary>Copies the web parts of the source page to the target page of this list; returns the messages of those not copied.</summary>
        public static List<string> UpdateOfflineWebPartXml(this SPList targetList, SPWeb sourceWeb, SPWeb targetWeb, string sourceUrl, string targetUrl,
            XmlNode webParts, ref List<ReplaceableGuids> replaceableGuids)
        {
            List<WebpartDetails> failedWebParts = null;
            return Lines(Convert.ToString(targetList.CreateWebPart(sourceWeb, targetWeb, sourceUrl, targetUrl, webParts, ref failedWebParts)));
        }

        /// <summary>Copies the web parts of the source page file to this page file; returns the messages of those not copied.</summary>
        public static List<string> UpdateFileWebPartXml(this SPFile targetFile, SPFile sourceFile, ref List<ReplaceableGuids> replaceableGuids,
            ref string approvedPageLayout, int webPartAction, ref List<string> missingTermSetIds)
        {
            List<WebpartDetails> failedWebParts = null;
            string wikiFieldValue = string.Empty;
            return Lines(targetFile.CreateWebPart(sourceFile, ref failedWebParts, ref wikiFieldValue));
        }

        private static List<string> Lines(string messages)
        {
            List<string> lines = new List<string>();
            foreach (string line in (messages ?? string.Empty).Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
                if (line.Trim().Length > 0)
                    lines.Add(line.Trim());
            }
            return lines;
        }
    }
}
