// What the runner's file steps ask of the target library, missing from the first commit and written from their callers
// (TaskRunner.FileImportProcess FileImportProcess, CaptureVideoSet, FileUpdateProcess, DropOffLibraryImportProcess): whether items
// wait for approval, whether it is an external or a large list, whether it is the drop-off library, the check-in
// comment left on its files, and the folder a dropped file is routed to (TargetWeb.GetFolder) with the file made there.
using System;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class List
    {
        /// <summary>The list template of an external list (its items are held by an outside data source).</summary>
        private const int ExternalListTemplate = 600;

        /// <summary>The number of items above which the server refuses queries that read the whole list (its default
        /// list view threshold).</summary>
        private const int ListViewThreshold = 5000;

        /// <summary>Whether an item's approval status is decided in the library (content approval).</summary>
        public bool IsVPListDespositionEnabled()
        {
            return IsContentApprovalEnabled;
        }

        /// <summary>Whether the list's items come from an outside data source (an external list).</summary>
        public bool HasExternalDataStream()
        {
            return _list.BaseTemplate == ExternalListTemplate;
        }

        /// <summary>Whether the list holds more items than the server's list view threshold.</summary>
        public bool IsLargeList()
        {
            return _list.ItemCount > ListViewThreshold;
        }

        /// <summary>Whether the library is the web's drop-off library (the runner bypasses its caches for it:
        /// TaskRunner.TargetConnectAndMigration).</summary>
        public bool IsDropOffLibrary()
        {
            return IsCacheBypassed;
        }

        /// <summary>The check-in comment on the library's most recently changed file (empty when it has none).</summary>
        public string GetItemCheckInComment()
        {
            SP.ListItemCollection items = _list.GetItems(new SP.CamlQuery
            {
                ViewXml = "<View Scope=\"Recursive\"><Query><OrderBy><FieldRef Name=\"Modified\" Ascending=\"FALSE\" /></OrderBy></Query><RowLimit>1</RowLimit></View>"
            });
            ClientContext.Load(items);
            ClientContext.ExecuteQuery();
            foreach (SP.ListItem item in items)
            {
                SP.File file = item.File;
                ClientContext.Load(file);
                ClientContext.ExecuteQuery();
                return file.CheckInComment ?? string.Empty;
            }
            return string.Empty;
        }

        private string _destinationUrl;

        /// <summary>The full URL of the folder files are made in: a folder that TargetWeb.GetFolder found, else the
        /// library's root.</summary>
        public string DestinationURL => _destinationUrl ?? GetUrl();

        /// <summary>The library under its folder at <paramref name="folderUrl"/> (full URL).</summary>
        internal List AtFolder(string folderUrl)
        {
            return new List(_list, TaskLibraryId) { Web = Web, _destinationUrl = folderUrl.TrimEnd('/') };
        }

        /// <summary>The file named <paramref name="fileName"/> in the folder (DestinationURL); the upload that follows
        /// makes it. Only the name's last segment is taken, whichever separator the caller joined it with.</summary>
        /// <param name="fileUrl">The caller's join of DestinationURL and the name.</param>
        public RemoteFile GetOrCreateFile(string fileName, string fileUrl, bool checkExistence)
        {
            string name = fileName.Substring(fileName.LastIndexOfAny(new[] { '/', '\\' }) + 1);
            string folder = Uri.UnescapeDataString(new Uri(DestinationURL).AbsolutePath).TrimEnd('/');
            RemoteFile file = new RemoteFile(this, folder + "/" + name);
            if (checkExistence)
                file.ResetStatus();
            return file;
        }

        /// <summary>The date and time formats of the date values written to the library's items (SetDateFormat,
        /// SetTimeFormat).</summary>
        public string NotifyDateCustomFormat
        {
            get { return DateFormat; }
            set { SetDateFormat(value); }
        }

        public string NotifyTimeCustomFormat
        {
            get { return TimeFormat; }
            set { SetTimeFormat(value); }
        }
    }

    public partial class TargetWeb
    {
        /// <summary>The library that holds the folder at <paramref name="folderUrl"/> (full or server-relative), under
        /// that folder (its DestinationURL); the folder a drop-off library's file is routed to.</summary>
        public List GetFolder(string folderUrl)
        {
            string path = folderUrl.Replace('\\', '/');
            if (path.StartsWith(TargetWebURL, StringComparison.OrdinalIgnoreCase))
                path = path.Substring(TargetWebURL.Length);
            else if (path.StartsWith(ServerRelativeUrl.TrimEnd('/') + "/", StringComparison.OrdinalIgnoreCase))
                path = path.Substring(ServerRelativeUrl.TrimEnd('/').Length);
            return RetrieveListReference(path.Trim('/')).AtFolder(TargetWebURL + "/" + path.Trim('/'));
        }
    }
}
