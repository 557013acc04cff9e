/*
 * Exports a list's folder structure during a list export, keeping the export's row and counter
 * state in shared instance fields rather than passing it between calls. ExportListRootFolder opens
 * the row for the list, creates the list's own folder and extends the caller's path.
 * ExportParentFolders rebuilds the chain of folders above an item from the top down, and calls
 * ExportFolder and then ExportFolderItem for each of them. ExportListContents sends the item
 * request and then the subfolder request for one folder. The counters mb, G5S1RZ, lt and ls build
 * up until ps() reports them and are then set back to zero, and packageFolderCreated passes from
 * ExportParentFolders to the next ExportFolder call.
 */
namespace Pelvera.SPListX.Exporting {
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.SharePoint.Client;
    using Pelvera.SPListX;
    using System.IO;
    using Pelvera.SPListX.Exporting.Model;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SPListX.Exporting;
    using System.Windows.Forms;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    public partial class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker {
        /// <summary>
        /// Recreates the folders between the list root and an item's folder, parents first, so each
        /// one gets a local folder, a row and metadata before the item itself. folderPath is the
        /// item's local folder path and relativeUrl is its path below the list, split on
        /// backslashes; both are expected to have one segment per collected parent folder. Nothing
        /// happens unless CreateTopLevelFolderForEmptyListItems is off and
        /// currentList.__n44743630dc4ac83e8f128480() returns 1.
        /// </summary>
        private void ExportParentFolders(RemoteSiteModel.DocumentRecord listItem, string folderPath, string relativeUrl, System.Guid listId) {
            OOkLy = 1;
            if (!hw.FolderOptions.CreateTopLevelFolderForEmptyListItems && currentList.__n44743630dc4ac83e8f128480() == 1) {
                System.Collections.Generic.List<RemoteSiteModel.LibraryFolder> parentFolders = new System.Collections.Generic.List<RemoteSiteModel.LibraryFolder>();
                System.Collections.Generic.Dictionary<string, RemoteSiteModel.LibraryFolder> folderMap = new System.Collections.Generic.Dictionary<string, RemoteSiteModel.LibraryFolder>();
                string currentPath = string.Empty;
                RemoteSiteModel.LibraryFolder parentFolder, currentFolder;
                int index;
                string timestampPath;
                System.Collections.Generic.List<System.DateTime> timestamps;
                int remaining, processed;
                string targetUrl;
                string[] urlParts;
                int partIndex;
                bool folderCreated;
                string contentTypeName;
                RemoteSiteModel.LibraryFolder pendingParent, pendingFolder;
                int pendingIndex, parentCount, pendingRemaining, pendingProcessed;
                string pendingTargetUrl;
                string[] pendingUrlParts;
                int pendingPartIndex;
                bool pendingCreated;
                string pendingContentType;
                // There are two cases. When a.l.dt(folderPath) is false, the whole chain is
                // exported, with timestamps and package folders. Otherwise only the part of the
                // chain whose paths are not yet in jq is exported.
                if (!a.l.dt(folderPath)) {
                    // folderTimestamps is replaced on every call, so it only holds timestamps for the chain
                    // being built now.
                    folderTimestamps = new System.Collections.Generic.Dictionary<string, System.Collections.Generic.List<System.DateTime>>();
                    // Walks up from the item through __nd8854e557838932bfe799d76(), collecting
                    // each folder until it reaches the one whose full URL equals the list's full
                    // URL (case-insensitive). That root is not collected. Index 0 of parentFolders
                    // is therefore the item's direct parent, and the folders above it follow in
                    // order.
                    parentFolder = listItem.__nd8854e557838932bfe799d76();
                    currentFolder = parentFolder;
                    while (parentFolder != null) {
                        if (string.Equals(listItem.GetList().GetFullUrl(), parentFolder.GetFullUrl(), System.StringComparison.InvariantCultureIgnoreCase)) {
                            break;
                        }
                        parentFolders.Add(currentFolder);
                        parentFolder = currentFolder.__nd8854e557838932bfe799d76();
                        currentFolder = parentFolder;
                    }
                    // Pairs each path prefix with a folder, cutting off the last
                    // bg.acq()-delimited segment on each step. Example: if the path ends in
                    // segments A then B, the full path maps to parentFolders[0] (B) and the path
                    // cut before B maps to parentFolders[1] (A). The loop ends once a.l.dt returns
                    // true for the shortened path.
                    index = 0;
                    currentPath = folderPath;
                    while (!a.l.dt(currentPath)) {
                        folderMap.Add(currentPath, parentFolders[index]);
                        currentPath = currentPath.Substring(0, currentPath.LastIndexOf(bg.acq()));
                        index++;
                    }
                    // Fills folderTimestamps with the created and modified times of each folder,
                    // paired with its path prefix in the same deepest-first order as folderMap.
                    // The index check stops the loop early when the path has more separators than
                    // there are collected folders. Any exception is only logged, so the folders
                    // are still exported, just without times.
                    timestampPath = folderPath;
                    index = 0;
                    try {
                        while (timestampPath.Contains(bg.acq())) {
                            timestamps = new System.Collections.Generic.List<System.DateTime>();
                            if (index >= parentFolders.Count) {
                                break;
                            }
                            timestamps.Add(parentFolders[index].GetTimeCreated());
                            timestamps.Add(parentFolders[index].GetTimeModified());
                            folderTimestamps.Add(timestampPath, timestamps);
                            timestampPath = timestampPath.Substring(0, timestampPath.LastIndexOf(bg.acq()));
                            index++;
                        }
                    } catch (System.Exception timestampError) {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.apf(), bg.aqc(), timestampError.Message);
                    }
                    remaining = 0;
                    processed = 0;
                    // folderMap was filled from the deepest folder upward, so the reversed order
                    // handles the topmost folder first and each parent is created before its
                    // children. processed counts the folders already handled, and remaining is how
                    // many are left, this one included.
                    foreach (System.Collections.Generic.KeyValuePair<string, RemoteSiteModel.LibraryFolder> entry in System.Linq.Enumerable.Reverse(folderMap)) {
                        targetUrl = string.Empty;
                        urlParts = relativeUrl.Split(new char[]{'\\'});
                        remaining = folderMap.Count - processed;
                        partIndex = 1;
                        // The loop stops when partIndex reaches Count(urlParts) - remaining + 1,
                        // so targetUrl keeps Count(urlParts) - remaining non-empty segments, each
                        // prefixed with bg.acq(). Example: relativeUrl \A\B\C splits into four
                        // parts, the first of them empty. With three folders, the passes keep A,
                        // then A and B, then A, B and C. Empty parts count in Count(urlParts) but
                        // do not advance partIndex.
                        foreach (string urlPart in urlParts) {
                            if (partIndex == System.Linq.Enumerable.Count(urlParts) - remaining + 1) {
                                break;
                            }
                            if (!string.IsNullOrEmpty(urlPart.Trim())) {
                                targetUrl = string.Concat(targetUrl, bg.acq(), urlPart);
                                partIndex++;
                            }
                        }
                        // processed is incremented before the try, so a folder that fails still
                        // moves the segment count on for the next, deeper folder.
                        processed++;
                        try {
                            folderCreated = false;
                            contentTypeName = string.Empty;
                            // contentTypeName receives the content type's Id. When the folder has
                            // no content type, it stays empty.
                            if (entry.Value.GetContentType() != null) {
                                contentTypeName = entry.Value.GetContentType().Id;
                            }
                            // Folders whose content type name starts with the bg.apd() prefix get
                            // the extra document-set handling: an optional package folder and a
                            // metadata file. This is done before ExportFolder runs, because packageFolderCreated
                            // tells ExportFolder which status text to report.
                            if (contentTypeName.StartsWith(bg.apd(), System.StringComparison.InvariantCultureIgnoreCase)) {
                                // The package folder is only made when both packaging switches are
                                // on and the path is not there yet. packageFolderCreated stays set until the
                                // finally block in ExportFolder clears it.
                                if (hw.CompressionSettings.EnablePackaging && hw.CompressionSettings.EnableDocumentSetPackaging && !a.l.dt(entry.Key)) {
                                    a.l.lDpGfZ(entry.Key);
                                    packageFolderCreated = true;
                                }
                                if (hw.Metadata.CreateMetadataFile) {
                                    ob(entry.Value, listId, entry.Key);
                                }
                            }
                            // ExportFolder is called with useItemStatus off and createFolder on.
                            // The folder name is the part of entry.Key after the last bg.acq(),
                            // and ah wraps the targetUrl built above.
                            ExportFolder(entry.Value, false, true, entry.Key, entry.Key.Substring(entry.Key.LastIndexOf(bg.acq()) + 1), new ListExporter.ah(targetUrl), ref folderCreated);
                            ExportFolderItem(entry.Value, entry.Key, entry.Value.GetFullUrl(), listId);
                            // The paths added to jq here are the ones that the else branch's
                            // jq.Contains checks use to skip folders already exported by an
                            // earlier call.
                            jq.Add(entry.Key);
                        } catch (System.Exception error) {
                            // A failure is logged under bg.aqd(), and the loop goes on with the
                            // next, deeper folder.
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.apf(), bg.aqd(), error.Message);
                        }
                    }
                } else if (!jq.Contains(folderPath)) {
                    // Uses the same upward walk as the first branch. It runs when
                    // a.l.dt(folderPath) is true and folderPath itself is not yet in jq.
                    pendingParent = listItem.__nd8854e557838932bfe799d76();
                    pendingFolder = pendingParent;
                    while (pendingParent != null) {
                        if (string.Equals(listItem.GetList().GetFullUrl(), pendingParent.GetFullUrl(), System.StringComparison.InvariantCultureIgnoreCase)) {
                            break;
                        }
                        parentFolders.Add(pendingFolder);
                        pendingParent = pendingFolder.__nd8854e557838932bfe799d76();
                        pendingFolder = pendingParent;
                    }
                    pendingIndex = 0;
                    parentCount = System.Linq.Enumerable.Count(parentFolders);
                    currentPath = folderPath;
                    // Maps prefixes starting from the deepest one, and stops at the first prefix
                    // already in jq or when parentFolders runs out. Only the chain's unexported
                    // tail goes into folderMap. Example: if the paths ending in A and B are in jq
                    // and the item sits under A, B, C, D, only the paths ending in D and C are
                    // mapped.
                    for (; !jq.Contains(currentPath) && parentCount > pendingIndex; currentPath = currentPath.Substring(0, currentPath.LastIndexOf(bg.acq())), pendingIndex++) {
                        folderMap.Add(currentPath, parentFolders[pendingIndex]);
                    }
                    pendingRemaining = 0;
                    pendingProcessed = 0;
                    // Builds targetUrl the same way as the first branch. Because remaining counts
                    // only this shorter map, each targetUrl keeps more leading segments. Example:
                    // \A\B\C\D gives five parts, so with two folders the first pass keeps A, B and
                    // C and the second keeps all four.
                    foreach (System.Collections.Generic.KeyValuePair<string, RemoteSiteModel.LibraryFolder> pendingEntry in System.Linq.Enumerable.Reverse(folderMap)) {
                        pendingTargetUrl = string.Empty;
                        pendingUrlParts = relativeUrl.Split(new char[]{'\\'});
                        pendingRemaining = folderMap.Count - pendingProcessed;
                        pendingPartIndex = 1;
                        foreach (string pendingPart in pendingUrlParts) {
                            if (pendingPartIndex == System.Linq.Enumerable.Count(pendingUrlParts) - pendingRemaining + 1) {
                                break;
                            }
                            if (!string.IsNullOrEmpty(pendingPart.Trim())) {
                                pendingTargetUrl = string.Concat(pendingTargetUrl, bg.acq(), pendingPart);
                                pendingPartIndex++;
                            }
                        }
                        pendingProcessed++;
                        try {
                            pendingCreated = false;
                            pendingContentType = string.Empty;
                            if (pendingEntry.Value.GetContentType() != null) {
                                pendingContentType = pendingEntry.Value.GetContentType().Id;
                            }
                            // Unlike the first branch, no package folder is made and
                            // packageFolderCreated is not set. Only the ob() call runs, for
                            // content types with the bg.apd() prefix.
                            if (pendingContentType.StartsWith(bg.apd(), System.StringComparison.InvariantCultureIgnoreCase) && hw.Metadata.CreateMetadataFile) {
                                ob(pendingEntry.Value, listId, pendingEntry.Key);
                            }
                            ExportFolder(pendingEntry.Value, false, true, pendingEntry.Key, pendingEntry.Key.Substring(pendingEntry.Key.LastIndexOf(bg.acq()) + 1), new ListExporter.ah(pendingTargetUrl), ref pendingCreated);
                            ExportFolderItem(pendingEntry.Value, pendingEntry.Key, pendingEntry.Value.GetFullUrl(), listId);
                            jq.Add(pendingEntry.Key);
                        } catch (System.Exception pendingError) {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.apf(), bg.aqd(), pendingError.Message);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Creates the local folder for one list folder and reports its row through ps(). The ref
        /// folderCreated starts from packageFolderCreated, so a package folder made just before
        /// counts as created even if nothing is made here. useItemStatus and packageFolderCreated
        /// choose the status text kx. When createFolder or ExportPhysicalFile is off, a row is
        /// reported only if CreateRootFolder is off.
        /// </summary>
        private bool ExportFolder(RemoteSiteModel.LibraryFolder folder, bool useItemStatus, bool createFolder, string folderPath, string folderName, ListExporter.ah location, ref bool folderCreated) {
            bool succeeded = true;
            try {
                string errorMessage = string.Empty;
                bool pendingReport = true;
                // lf is set from the folder's BYp5WZ() before any branch runs, so it changes even
                // when no row is reported.
                lf = folder.BYp5WZ();
                if (createFolder && hw.FileOptions.ExportPhysicalFile) {
                    ld = "";
                    folderCreated = false;
                    errorMessage = string.Empty;
                    pendingReport = true;
                    folderCreated = packageFolderCreated;
                    try {
                        try {
                            // The folder is only created when it is missing and rulesValid allows it.
                            // Because of this, the counters count only folders made here.
                            if (!a.l.dt(folderPath) && rulesValid) {
                                // Every folder made here raises mb, lz, ma and G5S1RZ. mb and
                                // G5S1RZ go to ps() below and are reset there. lz and ma are not
                                // reset in this method, so they keep growing across folders.
                                mb++;
                                lz++;
                                ma++;
                                G5S1RZ++;
                                a.l.lDpGfZ(folderPath, folderName);
                                folderCreated = true;
                                pendingReport = true;
                                UpsertFileRow(folder.GetFullUrl(), la, kb, bg.aps());
                                succeeded = true;
                            }
                        } catch (System.Exception ex) {
                            // On failure succeeded becomes false, so the finally block skips all
                            // status and reporting steps and only clears packageFolderCreated.
                            succeeded = false;
                            errorMessage = ex.Message;
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.apf(), bg.apg(), errorMessage);
                        }
                    } finally {
                        if (succeeded) {
                            ResultNumber = 1;
                            succeeded = false;
                            // A created folder reports bg.apx() when useItemStatus is set,
                            // bg.apy() for a package folder, and bg.afp() otherwise. A folder not
                            // created, where a.l.dt(folderPath) is false and
                            // CreateTopLevelFolderForEmptyListItems is off, reports bg.apu(). Any
                            // other case reports bg.apz() or bg.apv(), depending on
                            // packageFolderCreated.
                            if (folderCreated) {
                                if (useItemStatus) {
                                    kx = bg.apx();
                                } else if (packageFolderCreated) {
                                    kx = bg.apy();
                                } else {
                                    kx = bg.afp();
                                }
                                ld = "";
                                ku = folderPath;
                            } else if (!a.l.dt(folderPath) && !hw.FolderOptions.CreateTopLevelFolderForEmptyListItems) {
                                kx = bg.apu();
                                ku = folderPath;
                            } else {
                                if (packageFolderCreated) {
                                    kx = bg.apz();
                                } else {
                                    kx = bg.apv();
                                }
                                ku = folderPath;
                            }
                            OOkLy = 1;
                            // pendingReport is still true here on every successful path, so one of
                            // these two branches always runs. A created folder always calls rb()
                            // first; an existing folder calls it only when jj is set. Both then
                            // report with MB3y8Z taken from location.ug and set the counters to
                            // zero, so the next folder starts counting from zero.
                            if (pendingReport && folderCreated) {
                                pendingReport = false;
                                rb();
                                jj = false;
                                MB3y8Z = location.ug;
                                ps(folder.GetFullUrl(), ku, mb, G5S1RZ, lt, ls);
                                mb = 0;
                                G5S1RZ = 0;
                                lt = 0d;
                                ls = 0d;
                            } else if (pendingReport && !folderCreated) {
                                if (jj) {
                                    rb();
                                    jj = false;
                                }
                                pendingReport = false;
                                MB3y8Z = location.ug;
                                ps(folder.GetFullUrl(), ku, mb, G5S1RZ, lt, ls);
                                mb = 0;
                                G5S1RZ = 0;
                                lt = 0d;
                                ls = 0d;
                            }
                        }
                        // This runs even when creation failed, so a flag set by
                        // ExportParentFolders for one folder never carries over to the next
                        // ExportFolder call.
                        packageFolderCreated = false;
                    }
                } else if (!hw.FolderOptions.CreateRootFolder) {
                    MB3y8Z = location.ug;
                    kx = bg.aqa();
                    ps(folder.GetFullUrl(), ku, mb, G5S1RZ, lt, ls);
                    mb = 0;
                    G5S1RZ = 0;
                    lt = 0d;
                    ls = 0d;
                }
            } catch (System.Exception ex) {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.apf(), bg.aqb(), ex.Message);
            }
            return succeeded;
        }
        /// <summary>
        /// Opens the row for the list itself and, when ExportPhysicalFile is on, creates the list's
        /// own folder. folderPath is a ref that gets extended with x3HNg of the list's BYp5WZ(), so
        /// the caller carries on below the list folder. Setup needs
        /// currentList.__nca6afaa0bee23aa7b51b4e07() to be positive or
        /// CreateTopLevelFolderForEmptyListItems to be on, plus createFolder and a non-empty list
        /// id. When setup is skipped, the call still counts as success.
        /// </summary>
        private bool ExportListRootFolder(bool createFolder, RemoteSiteModel.ListViewInfo list, ref string folderPath, ListExporter.ah location, ref bool folderCreated) {
            bool succeeded = false;
            bool folderRequested = false;
            // A null list gives Guid.Empty, which the check below treats the same as createFolder
            // being off.
            System.Guid listId = list != null ? list.GetObjectId() : System.Guid.Empty;
            string errorMessage = string.Empty;
            try {
                try {
                    if (currentList.__nca6afaa0bee23aa7b51b4e07() > 0 || hw.FolderOptions.CreateTopLevelFolderForEmptyListItems) {
                        if (createFolder && listId != System.Guid.Empty) {
                            string folderName = x3HNg(list.BYp5WZ());
                            folderPath = System.IO.Path.Combine(folderPath, folderName);
                            errorMessage = string.Empty;
                            // Every row field is reset before oy() and Lrplb() run, so no status,
                            // remark or result left from the previous list ends up in this row.
                            kr = bg.aov();
                            ks = bg.apt();
                            kt = currentList.GetFullUrl();
                            // LoggedObjectPath is the list URL followed by bg.җ().
                            // ExportFolderItem builds the same form from a folder URL when it
                            // exports a folder as an item.
                            LoggedObjectPath = string.Concat(currentList.GetFullUrl(), bg.җ());
                            ku = folderPath;
                            lf = list.BYp5WZ();
                            OOkLy = 1;
                            ResultNumber = 0;
                            ResultRemarks = "";
                            kw = "";
                            kx = "";
                            lc = bg.aek();
                            ld = bg.aek();
                            // la is the start time for this folder's row. UpsertFileRow() uses it later for
                            // the child folders and items.
                            la = System.DateTime.Now;
                            oy();
                            Lrplb();
                            lz++;
                            // folderRequested records that a physical folder was asked for, and
                            // the finally block reports only in that case. When a.l.dt(folderPath)
                            // is true, folderCreated is set to false and the status falls to
                            // bg.apu() or bg.apv().
                            if (hw.FileOptions.ExportPhysicalFile) {
                                folderRequested = true;
                                if (!a.l.dt(folderPath)) {
                                    a.l.lDpGfZ(folderPath, folderName);
                                    folderCreated = true;
                                } else {
                                    folderCreated = false;
                                }
                            }
                        }
                    }
                    succeeded = true;
                } catch (System.Exception ex) {
                    succeeded = false;
                    errorMessage = ex.Message;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.apf(), bg.apg(), errorMessage);
                }
            } finally {
                // Unlike ExportFolder, this method raises mb, ma and G5S1RZ in the finally block,
                // and only when the folder was created. rb() runs in both reporting branches, and
                // MB3y8Z comes from location.g1ReX() rather than location.ug.
                if (succeeded) {
                    ResultNumber = 1;
                    if (folderCreated) {
                        kx = bg.afp();
                        ld = "";
                        ku = folderPath;
                    } else if (!a.l.dt(folderPath) && !hw.FolderOptions.CreateTopLevelFolderForEmptyListItems) {
                        kx = bg.apu();
                        ku = folderPath;
                    } else {
                        kx = bg.apv();
                        ku = folderPath;
                    }
                    if (folderRequested && folderCreated) {
                        folderRequested = false;
                        rb();
                        mb++;
                        ma++;
                        G5S1RZ++;
                        MB3y8Z = location.g1ReX();
                        ps(currentList.GetFullUrl(), ku, mb, G5S1RZ, lt, ls);
                        mb = 0;
                        G5S1RZ = 0;
                        lt = 0d;
                        ls = 0d;
                    } else if (folderRequested && !folderCreated) {
                        folderRequested = false;
                        rb();
                        MB3y8Z = location.g1ReX();
                        ps(currentList.GetFullUrl(), ku, mb, G5S1RZ, lt, ls);
                        mb = 0;
                        G5S1RZ = 0;
                        lt = 0d;
                        ls = 0d;
                    }
                } else {
                    // ResultNumber of -1 marks a failed row. The error text is merged into ResultRemarks through
                    // JoinPath() and does not overwrite it.
                    ResultNumber = -1;
                    kx = bg.apw();
                    if (errorMessage != string.Empty) {
                        ResultRemarks = JoinPath(errorMessage, ResultRemarks);
                    }
                }
            }
            return succeeded;
        }
        /// <summary>
        /// Handles the folder as a list entry once its local folder exists. It either exports the
        /// folder as an item with attachments, or calls pl() and writes the folder's row. The
        /// permission read runs on a background task through the closure object be, which carries
        /// the folder and this exporter. The task starts before the content type lookup. Nothing
        /// happens when ExportMetadataColumns is ExportAllUserDefined, exceptions are swallowed,
        /// and the method returns true on every path.
        /// </summary>
        private bool ExportFolderItem(RemoteSiteModel.LibraryFolder folder, string folderPath, string folderUrl, System.Guid listId) {
            bool exportAsItem;
            System.Threading.Tasks.Task<string> permissionTask;
            RemoteSiteModel.ContentTypeInfo contentType;
            string itemName;
            System.Func<string> permissionReader = null;
            ListExporter.be closure = new ListExporter.be();
            closure.folder = folder;
            closure.parentExporter = this;
            exportAsItem = false;
            permissionTask = null;
            try {
                try {
                    if (hw.Metadata.ExportMetadataColumns != Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefined) {
                        // The task starts only when both permission switches are on and
                        // currentWeb.__n3bb7b983834f2523ff7a01f9() returns true. Otherwise
                        // permissionTask stays null and jh is left unchanged.
                        if (hw.PermissionOptions.ExportPermission && hw.PermissionOptions.ExportItemPermissions && currentWeb.__n3bb7b983834f2523ff7a01f9()) {
                            System.Threading.Tasks.TaskFactory<string> factory = System.Threading.Tasks.Task<string>.Factory;
                            if (permissionReader == null) {
                                permissionReader = new System.Func<string>(closure.KZhQ4Z);
                            }
                            permissionTask = factory.StartNew(permissionReader);
                        }
                        // kt becomes the full URL of the folder's parent, taken through
                        // __nd8854e557838932bfe799d76().
                        kt = closure.folder.__nd8854e557838932bfe799d76().GetFullUrl();
                        contentType = currentList.GetContentTypes().GetByInternalNameOrTitle(closure.folder.__na9ab47c819acd40444456dc7());
                        // Only a currentList.__n44743630dc4ac83e8f128480() result of 0 turns
                        // exportAsItem on, which sends the folder down the item path.
                        if (currentList.__n44743630dc4ac83e8f128480() == 1) {
                            if (contentType != null && !contentType.Id.Equals(bg.apr(), System.StringComparison.InvariantCultureIgnoreCase) && currentList.__ne8c9393ff2519c6b3e0ef511()) {
                                exportAsItem = false;
                            }
                        } else if (currentList.__n44743630dc4ac83e8f128480() == 0) {
                            exportAsItem = true;
                        }
                        if (rulesValid) {
                            if (exportAsItem) {
                                // On the item path, the name from pj() and the folder's list items
                                // go to ExportItemAndAttachments with a progress share of 1. lq
                                // and lr are reset afterwards, so these counts do not add to the
                                // next folder's row.
                                itemName = pj(closure.folder.GetListItems());
                                ExportItemAndAttachments(folderPath, itemName, 1d, closure.folder.GetListItems(), true, listId);
                                CZZm0Z(folderUrl);
                                LoggedObjectPath = string.Concat(folderUrl, bg.җ());
                                OOkLy = 1;
                                lq = 0;
                                lr = 0;
                            } else {
                                // Result blocks until the permission task finishes, so jh is
                                // assigned before pl() runs. A failed task rethrows here, and the
                                // outer catch swallows the exception.
                                if (permissionTask != null) {
                                    jh = permissionTask.Result;
                                }
                                if (hw.Metadata.CreateMetadataFile) {
                                    pl(closure.folder.GetList(), closure.folder.GetListItemProperties(), closure.folder.GetItemProperties(), closure.folder.GetFullUrl(), folderPath, listId, true, (RemoteConnection.__n9d3725be7786878e408922eb)null);
                                }
                                UpsertFileRow(closure.folder.GetFullUrl(), la, kb, bg.aps());
                            }
                        }
                    }
                } catch (System.Exception) {
                }
            } finally {
                // The task is disposed only if it ran to completion. A task that is still running,
                // faulted or cancelled is left as it is.
                if (permissionTask != null && permissionTask.Status == System.Threading.Tasks.TaskStatus.RanToCompletion) {
                    permissionTask.Dispose();
                    permissionTask = null;
                }
            }
            return true;
        }
        /// <summary>
        /// Sends the item request for one folder, and then the subfolder request. Each request
        /// reports its own counters through UpdateItemRow(), or through the folder request handler. It returns
        /// false when content import is turned off or limited to the top level, and true otherwise.
        /// </summary>
        private bool ExportListContents(RemoteSiteModel.LibraryFolder folder, bool refreshWhenSkipped, bool exportSubFolders, bool exportItems, string displayName, string folderPath, string folderUrl, RemoteSiteModel.ListViewInfo list, double progressShare, ListExporter.ah location) {
            if (hw.FolderOptions.DoNotImportAnyContent) {
                return false;
            }
            // This is the item request for lists where currentList.__n44743630dc4ac83e8f128480()
            // is not 1. It uses ListCollector<ae> with an empty last argument. Both item branches
            // also need ImportFolderStructureOnly off, with bqj and rulesValid true.
            if (!hw.FolderOptions.ImportFolderStructureOnly && bqj && exportItems && currentList.__n44743630dc4ac83e8f128480() != 1 && rulesValid) {
                ListExporter.ListCollector<ListExporter.ae> itemRequest = null;
                kr = bg.apj();
                ks = bg.apk();
                LoggedObjectPath = displayName;
                ku = folderPath;
                Lrplb();
                // A single item rule forces ExportIfRuleSatisfied on in the shared hw settings.
                // The change stays in place for every later folder and list that reads hw.
                if (hw.ItemMetadataRules.Count == 1) {
                    hw.ItemRuleSettings.ExportIfRuleSatisfied = true;
                }
                // With rules active, ApplyFilterRules builds the filter into clImz; io then
                // discards it, and hi records whether a filter remains. Without rules, clImz gets
                // bg.abj() and hi is not touched.
                if (hw.ItemRuleSettings.ApplyExportCondition && hw.ItemMetadataRules.Count > 0 && hw.ItemRuleSettings.ExportIfRuleSatisfied) {
                    ApplyFilterRules(hw.ItemMetadataRules, hg, false);
                    if (io) {
                        clImz = string.Empty;
                    }
                    hi = !string.IsNullOrEmpty(clImz);
                } else {
                    clImz = bg.abj();
                }
                // On SharePoint 2007 servers, a list whose template id is not 101 gets no filter,
                // which overrides whatever was built above.
                if (currentList.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2007 && currentList.GetListTemplateId() != 101) {
                    clImz = string.Empty;
                    hi = false;
                }
                try {
                    try {
                        itemRequest = new ListExporter.ListCollector<ListExporter.ae>(this, currentList.GetWeb().GetObjectUrl(), folderUrl, folderPath, currentList.GetObjectId(), list, progressShare, string.Empty);
                        hv.SendRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.ListItems, itemRequest, false, "");
                    } catch (System.Exception ex) {
                        // Errors are logged under bg.aen() and not rethrown, so the subfolder
                        // request below is still sent.
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.apl(), ex.Message);
                    }
                } finally {
                    // Filter state is cleared after every request so it cannot leak into the next
                    // folder's query. UpdateItemRow() reports the item counts even if the request failed.
                    itemRequest = null;
                    clImz = string.Empty;
                    lg = false;
                    hi = false;
                    UpdateItemRow(folder.GetFullUrl(), folderPath, lq, lr, lt, ls);
                    lq = 0;
                    lr = 0;
                }
            } else if (!hw.FolderOptions.ImportFolderStructureOnly && bqj) {
                // This is the item request for lists where
                // currentList.__n44743630dc4ac83e8f128480() returns 1. It uses ListCollector<ab>,
                // and its last argument is location.g1ReX() in place of an empty string.
                if (exportItems && currentList.__n44743630dc4ac83e8f128480() == 1 && rulesValid) {
                    ListExporter.ListCollector<ListExporter.ab> rootItemRequest = null;
                    kr = bg.apm();
                    ks = bg.brf();
                    LoggedObjectPath = displayName;
                    ku = folderPath;
                    Lrplb();
                    if (hw.ItemMetadataRules.Count == 1) {
                        hw.ItemRuleSettings.ExportIfRuleSatisfied = true;
                    }
                    if (hw.ItemRuleSettings.ApplyExportCondition && hw.ItemMetadataRules.Count > 0 && hw.ItemRuleSettings.ExportIfRuleSatisfied) {
                        ApplyFilterRules(hw.ItemMetadataRules, hg, false);
                        if (io) {
                            clImz = string.Empty;
                        }
                        hi = !string.IsNullOrEmpty(clImz);
                    } else {
                        clImz = bg.abj();
                    }
                    if (currentList.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2007 && currentList.GetListTemplateId() != 101) {
                        clImz = string.Empty;
                        hi = false;
                    }
                    try {
                        try {
                            rootItemRequest = new ListExporter.ListCollector<ListExporter.ab>(this, currentList.GetWeb().GetObjectUrl(), folderUrl, folderPath, currentList.GetObjectId(), list, progressShare, location.g1ReX());
                            hv.SendRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.ListItems, rootItemRequest, false, "");
                        } catch (System.Web.Services.Protocols.SoapException soapEx) {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.apn(), new object[]{soapEx.Detail.InnerText, currentList.GetWeb().GetObjectUrl(), folderUrl, folderPath});
                        } catch (System.Exception ex) {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.apn(), new object[]{ex.Message, currentList.GetWeb().GetObjectUrl(), folderUrl, folderPath});
                        }
                    } finally {
                        rootItemRequest = null;
                        clImz = string.Empty;
                        lg = false;
                        hi = false;
                        UpdateItemRow(folder.GetFullUrl(), folderPath, lq, lr, lt, ls);
                        lq = 0;
                        lr = 0;
                    }
                }
            }
            // ImportTopLevelOnly returns after the item request. The folder's items are still
            // exported, but no subfolder request is sent and rb() is not called.
            if (hw.FolderOptions.ImportTopLevelOnly) {
                return false;
            }
            // The subfolder request uses the folder rules and fields (hf, hh) in place of the item
            // ones (hg, hi), the default filter bg.aed(), and the Folders request type.
            if (bqj && rulesValid && exportSubFolders) {
                ListExporter.ListCollector<ListExporter.FilesAndFoldersHandler> folderRequest = null;
                kr = bg.apo();
                ks = bg.app();
                LoggedObjectPath = displayName;
                ku = folderPath;
                Lrplb();
                // This check reads the folder rule count, and what it changes is the folder
                // setting.
                if (hw.FolderMetadataRules.Count == 1) {
                    hw.FolderRuleSettings.ExportIfRuleSatisfied = true;
                }
                if (hw.FolderRuleSettings.ApplyExportCondition && hw.FolderMetadataRules.Count > 0 && hw.FolderRuleSettings.ExportIfRuleSatisfied) {
                    ApplyFilterRules(hw.FolderMetadataRules, hf, true);
                    if (io) {
                        clImz = string.Empty;
                    }
                    hh = !string.IsNullOrEmpty(clImz);
                } else {
                    clImz = bg.aed();
                }
                if (currentList.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2007 && currentList.GetListTemplateId() != 101) {
                    clImz = string.Empty;
                    hh = false;
                }
                try {
                    try {
                        folderRequest = new ListExporter.ListCollector<ListExporter.FilesAndFoldersHandler>(this, currentList.GetWeb().GetObjectUrl(), folderUrl, folderPath, currentList.GetObjectId(), list, progressShare, location.g1ReX());
                        hv.SendRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.Folders, folderRequest, false, "");
                    } catch (System.Web.Services.Protocols.SoapException soapEx) {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.apq(), new object[]{soapEx.Detail.InnerText, currentList.GetWeb().GetObjectUrl(), folderUrl, folderPath});
                    } catch (System.Exception ex) {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.apq(), new object[]{ex.Message, currentList.GetWeb().GetObjectUrl(), folderUrl, folderPath});
                    }
                } finally {
                    // Only clImz is cleared here. hh keeps its value until it is next reassigned,
                    // and no UpdateItemRow call follows this request.
                    folderRequest = null;
                    clImz = string.Empty;
                }
            } else if (refreshWhenSkipped) {
                // When the subfolder request is skipped, rb() runs only if the caller passed
                // refreshWhenSkipped.
                rb();
            }
            return true;
        }
    }
}
