// Members of the one model (032's SPWeb, SPList, SPFile) that the engine's main partials call under other versions' names
// and that no file of the first commit holds (missing from the first commit), written from their callers: .ExportWeb's web part
// passes (ModifyWebPartProperties on a list's pages and forms and on a file, ModifyPageWebParts on a web's home page, over
// 032's CreateWebPart) and its top-link gate (IsMasterPage), .DestinationAssociation's sub web creation (WebTemplateSampleWebURL,
// ConvertURLFromServerToDefault), .WriteFile's dropped page cache (DeleteCachedFile) and .WorkflowConfigFiles's workflow tracking (TrackWorkflow).
using System;
using System.Collections.Generic;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class RunnerModelMembers
    {
        extension(SPWeb web)
        {
            /// <summary>Whether the web takes its top link bar from its parent (shared navigation): such a web keeps no top
            /// links of its own (.ExportWeb gathers top links only for the others).</summary>
            public bool IsMasterPage => web.UseSharedNavigation;

            /// <summary>The URL of the sample web the web's template was made from. The one model records no such web for a
            /// web (032 reads a web's template by name only), so it is not known: empty, and .DestinationAssociation creates the sub web from the
            /// template alone.</summary>
            public string WebTemplateSampleWebURL => string.Empty;
        }

        /// <summary>Brings the web's URL to the server's default form before the updater is built on it (.DestinationAssociation). 032's web is
        /// addressed by the URL its connection was opened with, which is the form the updater takes: nothing to convert.</summary>
        public static void ConvertURLFromServerToDefault(this SPWeb web, Model.FillInFieldAppendType appendType)
        {
        }

        /// <summary>Drops the run's cached copy of a page that was just imported (.WriteFile, base template 117). The one model
        /// reads a web's files from the server on every request (CachedUrlRequestHandler keeps no copy): nothing to drop.</summary>
        public static void DeleteCachedFile(this SPWeb web, string fileUrl)
        {
        }

        /// <summary>Records the workflow definition (markup, rules and version) imported to the target file and hands back the
        /// record for .WorkflowConfigFiles's debug log. No service of the one model keeps such records on the server, so only the record is
        /// made.</summary>
        public static string TrackWorkflow(this SPWeb web, string sourceXoml, string targetXoml, string sourceRules, string targetFile, string version)
            => string.Format("{0}/{1}: {2}, markup {3} -> {4} characters, rules {5} characters", web.Url, targetFile, version,
                sourceXoml != null ? sourceXoml.Length : 0, targetXoml != null ? targetXoml.Length : 0, sourceRules != null ? sourceRules.Length : 0);

        /// <summary>Copies the web parts of a source page (its web part XML, node) to the target page of this list: the
        /// error messages (none when all were added) and, in importResults, the parts that were refused.</summary>
        public static List<string> ModifyWebPartProperties(this SPList list, SPWeb sourceWeb, SPWeb targetWeb, string sourcePageUrl, string targetPageUrl, XmlNode node, out List<WebpartDetails> importResults)
        {
            importResults = new List<WebpartDetails>();
            object errors = list.CreateWebPart(sourceWeb, targetWeb, sourcePageUrl, targetPageUrl, node, ref importResults);
            return SplitMessages(Convert.ToString(errors));
        }

        /// <summary>Copies the web parts of the source file's page to this (target) page: the error messages (none when all
        /// were added), the refused parts in importResults and the page's import notes in importStatus. The web part action
        /// and the list asset date values the caller hands over are kept as they are: 032's copy adds the parts to the
        /// zones the source gives.</summary>
        public static List<string> ModifyWebPartProperties(this SPFile file, SPFile sourceFile, out List<WebpartDetails> importResults, ref string listAssetDatetimeFieldsValue, int webPartAction, out List<string> importStatus)
        {
            importResults = new List<WebpartDetails>();
            importStatus = new List<string>();
            string wikiFieldValue = string.Empty;
            string errors = file.CreateWebPart(sourceFile, ref importResults, ref wikiFieldValue);
            if (!string.IsNullOrEmpty(wikiFieldValue))
            {
                importStatus.Add(wikiFieldValue);
            }
            return SplitMessages(errors);
        }

        /// <summary>Copies the web parts of a source web's page (by URL) to this web's page (by URL), as the file form does;
        /// nothing is done, with the reason as the message, when either page is missing.</summary>
        public static List<string> ModifyPageWebParts(this SPWeb web, SPWeb sourceWeb, string sourcePageUrl, string targetPageUrl, int webPartAction, out List<WebpartDetails> importResults, out List<string> importStatus)
        {
            importResults = new List<WebpartDetails>();
            importStatus = new List<string>();
            try
            {
                SPFile sourcePage = sourceWeb.GetFile(sourcePageUrl);
                SPFile targetPage = web.GetFile(targetPageUrl);
                if (sourcePage == null || targetPage == null)
                {
                    return new List<string> { "The page was not found: " + (sourcePage == null ? sourcePageUrl : targetPageUrl) };
                }
                string listAssetValue = string.Empty;
                return targetPage.ModifyWebPartProperties(sourcePage, out importResults, ref listAssetValue, webPartAction, out importStatus);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ModifyPageWebParts", targetPageUrl, ex.Message);
                return new List<string> { ex.Message };
            }
        }

        private static List<string> SplitMessages(string errors)
        {
            List<string> messages = new List<string>();
            if (!string.IsNullOrEmpty(errors))
            {
                foreach (string line in errors.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    if (line.Trim().Length > 0)
                    {
                        messages.Add(line.Trim());
                    }
                }
            }
            return messages;
        }
    }
}
