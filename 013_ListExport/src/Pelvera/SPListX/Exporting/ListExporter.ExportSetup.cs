/*
 * Sets up and runs the export of one list or library folder. ExportListItem works out whether the
 * source is a folder or a list, evaluates the filter rules into rulesValid, derives the target
 * folder from the last segment of the list URL, and resets the per-item result and progress fields
 * that the other ListExporter parts read. Depending on the folder options it creates folders,
 * records a filter failure or a packaging or skip outcome, and then hands the item to qj. A
 * finally block stamps the retained created and modified dates on a folder it created and on the
 * paths queued in folderTimestamps.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.Search;
using Pelvera.SharePoint.Remoting.UI;
using Pelvera.SPListX.Exporting.Model;
namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    {
        /// <summary>
        /// Returns false only when qj returns false or when the parent view check below rejects the
        /// item. Exceptions are logged, not thrown, so a failed item still returns true. The
        /// finally block runs on every path, including both early returns.
        /// </summary>
        private bool ExportListItem(string sourceUrl, string exportPath, bool createListFolder, double progressValue, object source, RemoteSiteModel.ListViewInfo parentItem, ListExporter.ah context)
        {
            bool filterFailed = false;
            bool folderCreated = false;
            bool exportFileOnly = false;
            // An empty Guid stands for no parent item and is what nw and pl then receive.
            System.Guid parentId = ((parentItem != null) ? parentItem.GetObjectId() : System.Guid.Empty);
            RemoteSiteModel.LibraryFolder location = null;
            // Both dates default to now and are replaced only for a LibraryFolder source. The
            // finally block stamps folderPath with them.
            System.DateTime createdDate = System.DateTime.Now;
            System.DateTime modifiedDate = System.DateTime.Now;
            string folderName;
            string folderPath = exportPath;
            string listUrl = sourceUrl;
            string itemUrl = sourceUrl;
            RemoteSiteModel.SiteList itemMetadata = null;
            bool isItemMetadata = false;
            bool includeFiles = true;
            bool includeItem = true;
            // These instance fields carry per-item state between the partial class's methods. They
            // are cleared before each item, or values from the previous item would remain.
            this.clImz = string.Empty;
            this.lr = 0;
            this.lq = 0;
            this.lo = false;
            this.MB3y8Z = context.ug;
            if (this.hw.PermissionOptions.ExportPermission)
            {
                this.ky = currentWeb.GetObjectVersion().GetServerFamily().ToString();
            }
            try
            {
                try
                {
                    // The type comparison is exact, so a subclass of either type matches neither
                    // branch. In that case location stays null, the later location.GetFullUrl call
                    // throws, the outer catch logs it, and the method returns true.
                    if (typeof(RemoteSiteModel.LibraryFolder).Equals(source.GetType()))
                    {
                        location = (RemoteSiteModel.LibraryFolder)source;

                        createdDate = location.GetTimeCreated();
                        modifiedDate = location.GetTimeModified();
                        exportFileOnly = false;
                        // Only a folder source passes includeItem and includeFiles by ref to qh.
                        // For a list source both stay true on their way to qj.
                        qh(location, ref includeItem, ref includeFiles);

                    }
                    else if (typeof(RemoteSiteModel.SiteList).Equals(source.GetType()))
                    {
                        itemMetadata = (RemoteSiteModel.SiteList)source;
                        location = itemMetadata.RootFolder();
                        createdDate = System.DateTime.Now;
                        modifiedDate = System.DateTime.Now;
                        // exportFileOnly is true when the metadata type is View. It is also true
                        // when physical files are exported with no metadata file and the view
                        // option is anything but DoNotExportView. It later decides whether a
                        // parent with view fields ends the item, and z4tyKZ receives it.
                        exportFileOnly = (hw.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View) || (hw.FileOptions.ExportPhysicalFile && (!hw.Metadata.CreateMetadataFile) && (hw.ViewOptions.ViewOptionType != Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption.DoNotExportView));
                        isItemMetadata = true;
                    }
                    // rulesValid is computed only when hl is empty. A non-empty hl forces it to false,
                    // which sends the flow to the branch that reports a filter failure.
                    if (string.IsNullOrEmpty(hl))
                    {
                        if (isItemMetadata)
                        {
                            this.rulesValid = nv(itemMetadata);
                        }
                        else
                        {
                            this.rulesValid = nw(location, exportPath, 1, parentId);
                        }

                    }
                    else
                    {
                        this.rulesValid = false;
                    }
                    itemUrl = location.GetFullUrl(); //location.ItemUrl;
                    listUrl = sourceUrl;
                    // One trailing separator is removed so the folder name below is not empty. A
                    // URL made of A, separator, B, separator then yields B as the folder name
                    // rather than an empty string.
                    if (listUrl.EndsWith(bg.җ()))
                    {
                        listUrl = listUrl.Substring(0, listUrl.LastIndexOf(bg.җ()));
                    }
                    // Takes the last path segment of the list URL as the folder name, after CleanFolderName
                    // has cleaned it. If the name is empty, no list folder is added, even when
                    // createListFolder is set.
                    folderName = listUrl.Substring(listUrl.LastIndexOf(bg.җ()) + 1);
                    folderName = CleanFolderName(folderName);
                    folderPath = exportPath;
                    if (createListFolder && (folderName.Length > 0)) folderPath = System.IO.Path.Combine(folderPath, folderName);
                    this.kr = bg.aov();
                    this.ks = bg.aow();
                    this.kt = location.GetFullUrl(); //location.ItemUrl;
                    this.LoggedObjectPath = itemUrl + bg.җ();

                    this.ku = folderPath;
                    this.lf = location.BYp5WZ();
                    //Set the default progress values
                    this.OOkLy = 1;
                    this.ResultRemarks = "";
                    this.ResultNumber = 0;
                    this.kw = "";
                    this.kx = "";
                    this.lc = bg.aek();
                    this.ld = bg.aek();
                    this.la = System.DateTime.Now;
                    oy();
                    Lrplb();
                    try
                    {
                        filterFailed = false;
                        // Folder handling runs only when either folder import option is set.
                        // Otherwise the else branch sets both folderPath and ku to exportPath.
                        if (this.hw.FolderOptions.ImportTopLevelOnly || this.hw.FolderOptions.ImportWithFolderStructure)
                        {
                            if (!isItemMetadata)
                            {
                                // For a folder source, pl is skipped only when all three hold:
                                // empty items get no top-level folder, physical files are
                                // exported, and __n44743630dc4ac83e8f128480 returns 1.
                                if (this.hw.FolderOptions.CreateTopLevelFolderForEmptyListItems || !this.hw.FileOptions.ExportPhysicalFile || currentList.__n44743630dc4ac83e8f128480() != 1)
                                {
                                    pl(location, folderPath, itemUrl, parentId);
                                }
                            }
                            // A list whose template id is 108 never takes this branch, even with
                            // valid rules. It goes to the else branch, which trims ku around the
                            // CZZm0Z call.
                            if (this.rulesValid && location.GetList().GetListTemplateId() != 108)
                            {
                                // This is the same test as in the finally block. qi runs when
                                // top-level folders for empty items are allowed or the count call
                                // is not 1, and for a list source it runs in every case.
                                if (this.hw.FolderOptions.CreateTopLevelFolderForEmptyListItems || (currentList.__n44743630dc4ac83e8f128480() != 1))
                                {
                                    qi(location, isItemMetadata, createListFolder, folderPath, folderName, context, ref folderCreated);

                                }
                                else if (isItemMetadata)
                                {
                                    qi(location, isItemMetadata, createListFolder, folderPath, folderName, context, ref folderCreated);
                                }

                                // The item ends before z4tyKZ when the parent reports view fields
                                // XML and the item is not file-only. The log entry carries
                                // parentItem.BYp5WZ(), and the finally block still runs.
                                if (parentItem != null && parentItem.GetViewFieldsXml() && !exportFileOnly)
                                {
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                                        bg.aox(),
                                        bg.ә(), String.Format(bg.aoy(), parentItem.BYp5WZ()));
                                    return false;
                                }

                                // folderPath is passed by ref, so any change made here is what qj
                                // receives and what the finally block stamps with dates.
                                z4tyKZ(exportFileOnly, parentItem, ref folderPath, context, ref folderCreated);
                            }
                            else
                            {
                                if (location.GetList().GetListTemplateId() == 108)
                                {
                                    //Trim for Document set folder
                                    string currentPath = ku;
                                    // ku is cut at its last bg.acq() only while CZZm0Z runs and is
                                    // restored afterwards. If ku has no bg.acq(), LastIndexOf
                                    // gives -1, Substring throws before ku is changed, and the
                                    // inner catch logs it.
                                    ku = currentPath.Substring(0, currentPath.LastIndexOf(bg.acq()));
                                    //Set Export Directory
                                    CZZm0Z(location.GetList().GetFullUrl());
                                    ku = currentPath;
                                }
                                // A non-empty hl is the case where rulesValid was forced false.
                                // The item is then marked as a filter failure with ResultNumber -4
                                // and lw set to 0.
                                if (!string.IsNullOrEmpty(hl))
                                {
                                    filterFailed = true;
                                    ResultNumber = -4;
                                    kx = bg.aoz();
                                    ResultRemarks = JoinPath(bg.apa(), hl);
                                    this.lj = string.Concat(bg.apb(), location.GetList().GetFullUrl(), bg.apc());
                                    lw = 0;
                                }

                                // This runs only while kx is still empty, so a filter failure
                                // recorded above is not overwritten by the packaging or skip
                                // outcome.
                                if (string.IsNullOrEmpty(kx))
                                {
                                    //Checks if a document set can be packaged
                                    if (hw.CompressionSettings.EnablePackaging &&
                                        hw.CompressionSettings.EnableDocumentSetPackaging && iy.StartsWith(bg.apd(), System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // This is reached only with both packaging settings
                                        // enabled and an iy that starts with bg.apd(), compared
                                        // case-insensitively. OOkLy becomes 0 and a row with all
                                        // counts at zero is recorded for the location. Any other
                                        // case clears ku and sets kx to bg.ape().
                                        OOkLy = 0;
                                        kx = bg.adg();
                                        AddOrUpdateItemRow(location.GetFullUrl(), ku, 0, 0, 0, 0);
                                    }
                                    else
                                    {
                                        ResultNumber = 0;
                                        ku = "";
                                        kx = bg.ape();
                                    }
                                }
                            }
                        }
                        else
                        {
                            folderPath = exportPath;
                            ku = exportPath;
                        }

                    }
                    catch (System.Exception ex)
                    {
                        // A failure in folder setup is only logged. Execution still goes on to qj
                        // with whatever folderPath and flags were set so far.
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                            bg.apf(), bg.apg(), ex.Message);
                    }

                    // A false from qj is passed straight up to the caller, after the finally block
                    // runs.
                    if (!qj(location, filterFailed, includeFiles, includeItem, itemUrl, folderPath, listUrl, parentItem, progressValue, context))
                    {
                        return false; //next
                    }
                }
                catch (System.Exception ex)
                {
                    // This also catches a failure inside qj and logs the web URL, list URL and
                    // folder path with the message.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                        bg.aen(), bg.aph(), new object[] { ex.Message, currentList.GetWeb().GetObjectUrl(), listUrl, folderPath });
                }
            }
            finally
            {
                //if the folder name of the last item contains created and modified date, this should be reset
                try
                {
                    // folderCreated becomes true only through the ref arguments of qi and z4tyKZ.
                    if (folderCreated)
                    {
                        if (hw.FolderOptions.CreateTopLevelFolderForEmptyListItems || (currentList.__n44743630dc4ac83e8f128480() != 1))
                        {
                            if (this.hw.FileOptions.RetainCreatedDate)
                            {
                                a.l.dv(folderPath, createdDate);
                            }
                            if (this.hw.FileOptions.RetainModifiedDate)
                            {
                                a.l.dw(folderPath, modifiedDate);
                            }
                        }
                    }
                    // folderTimestamps keeps a list for each folder path, with the created date at index 0
                    // and the modified date at index 1. It is emptied after use so that the dates
                    // are not applied again for the next list.
                    if (!this.hw.FolderOptions.CreateTopLevelFolderForEmptyListItems && folderTimestamps != null && folderTimestamps.Count() > 0)
                    {
                        foreach (KeyValuePair<string, List<System.DateTime>> entry in folderTimestamps)
                        {

                            if (this.hw.FileOptions.RetainCreatedDate)
                            {
                                // Each entry's list needs at least two dates. A shorter list
                                // throws, the catch below logs it, and the remaining entries and
                                // the dictionary reset are skipped.
                                a.l.dv(entry.Key, entry.Value[0]);
                            }
                            if (this.hw.FileOptions.RetainModifiedDate)
                            {
                                a.l.dw(entry.Key, entry.Value[1]);
                            }
                        }
                        folderTimestamps = new Dictionary<string, List<System.DateTime>>();
                    }
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                        bg.aen(), bg.api(), new object[] { ex.Message, currentList.GetWeb().GetObjectUrl(), listUrl, folderPath });

                }
            }
            return true;
        }
    }
}
