// Folder, list and column members the main version's TaskRunnerCore partials call and no file of the first commit holds
// (missing from it): .ExportFolder (SPFolder.HasUniqueRoleAssignments - the source folder's own permissions decide how the
// destination folder's inheritance is broken, as .WriteFile passes SPFile.HasUniqueRoleAssignments; SPList.GetPageHtml - the
// list page whose linked root pages are migrated), .CreateSiteAndFolders (a column's source header and source internal name). Each
// hands on to what 032's SPFolder/SPList/SPWeb and the list cache's column class already do.
using System;
using System.IO;
using System.Text;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class FolderListColumnMembers
    {
        extension(SPFolder folder)
        {
            /// <summary>True when the folder holds its own role assignments (not inherited from its list).</summary>
            public bool HasUniqueRoleAssignments
            {
                get
                {
                    bool hasUniqueRole = false;
                    folder.GetAssociatedPermission(ref hasUniqueRole);
                    return hasUniqueRole;
                }
            }
        }

        /// <summary>
        /// The HTML of the list's page (its default view), read through the web's own connection as the root pages it
        /// links to are (UrlCacheManager.CachedUrlRequestHandler); empty when there is no list or no page.
        /// </summary>
        public static string GetPageHtml(this SPList list)
        {
            if (list == null || string.IsNullOrEmpty(list.DefaultViewUrl) || list.ParentWeb == null)
            {
                return string.Empty;
            }
            string pageUrl = new Uri(new Uri(list.ParentWeb.Url), list.DefaultViewUrl).AbsoluteUri;
            SPFile page = list.ParentWeb.GetFile(pageUrl);
            if (page == null)
            {
                return string.Empty;
            }
            using (Stream content = page.OpenBinary())
            {
                if (content == null)
                {
                    return string.Empty;
                }
                using (StreamReader reader = new StreamReader(content, Encoding.UTF8, true))
                {
                    return reader.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// Changes the web's template (.ExportProcess, when the destination web's template differs from the source's): true when it
        /// was changed. SharePoint applies a template only to a web being created, and neither 032's web nor its services
        /// offer a change in place, so the template stands as it is (false: .ExportProcess then records no change).
        /// </summary>
        public static bool UpdateTemplate(this SPWeb web, string templateName, string title) => false;

        /// <summary>
        /// The header a metadata source names the column by (.CreateSiteAndFolders: a required column with none, and no value from the
        /// list cache, gets its default). The one model reads columns from SharePoint only; no source header stands
        /// behind them, so it is empty.
        /// </summary>
        public static string SourceColumnHeader(this RemoteSiteModel.RemoteListField remoteField) => string.Empty;

        /// <summary>The internal name of the source column that fills this column (.CreateSiteAndFolders): the list cache registers the
        /// destination column itself under its own internal name.</summary>
        public static string SourceInternalColumnName(this RemoteSiteModel.RemoteListField remoteField) => remoteField.Field.InternalName;
    }
}
