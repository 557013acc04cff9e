/*
 * Exports one list folder or list object to a local directory, then queues the requests that
 * export its items and subfolders. ExportListItem takes either a RemoteSiteModel.LibraryFolder or
 * a RemoteSiteModel.SiteList, and for a SiteList it works on that list's root folder. It checks
 * the export rules through ki or kj, derives the target directory from the URL, creates the item
 * folder and an optional view subfolder, and records each outcome through the shared result fields
 * and the ll, lh and li calls. It then fills clImz through BuildRuleQuery, which uses
 * ExpandMultiValueRules to split multi-value rules, and hands ListCollector instances to
 * hb.SendRequest for items and folders. Much of the state lives in instance fields such as clImz,
 * ga, fz, hn, gr, packageFolderCreated and the counters ex, G5S1RZ, ep, eo, em and en, which are
 * reset, filled and cleared in a fixed order around each step.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Model = Pelvera.SPListX.Exporting.Model;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : j, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        /// <summary>
        /// Returns false in three cases: the view subfolder step threw, DoNotImportAnyContent or
        /// ImportTopLevelOnly stops the run, or view fields are present outside a view export.
        /// Every other path returns true, including paths where an exception was caught and logged.
        /// createFolderStructureAction supplies MB3y8Z through nw or g1ReX, and its g1ReX() value
        /// is also passed to the folders request.
        /// </summary>
        private bool ExportListItem(string folderUrl, string exportDirectory, bool createItemFolder, double folderLevel, object obj, RemoteSiteModel.ListViewInfo listItemHasFolderStructureInformationFlag, l createFolderStructureAction)
        {
            // Either folder step's catch sets status false. The view subfolder step sets it true
            // again when it succeeds, so a failure in the item folder step alone does not stop the
            // item requests.
            bool status = true;
            // Set true right after a.aj.lDpGfZ runs in either folder step, or seeded from
            // packageFolderCreated. The outer finally reads it to decide whether the retained
            // created and modified dates are applied to saveDirectory.
            bool isFileExceptionOccurred = false;
            string exceptionMessage = string.Empty;
            // Several steps set this true. The result branches clear it once they have called ll,
            // and if it is still true when no folders request is sent, jn is called at the end.
            bool fileCreationReponse = false;
            // True only for a SiteList argument. It selects ki instead of kj and skips the
            // metadata and permission block below.
            bool alreadyExportedVersionFound = false;
            Guid id = listItemHasFolderStructureInformationFlag != null ? listItemHasFolderStructureInformationFlag.GetObjectId() : Guid.Empty;
            RemoteSiteModel.LibraryFolder listItem = null;
            DateTime createdDate, modifiedDate;
            // Both dates start at the current time and are replaced by the folder's own times only
            // for a LibraryFolder. They are later applied to saveDirectory when RetainCreatedDate
            // or RetainModifiedDate is set.
            createdDate = DateTime.Now;
            modifiedDate = DateTime.Now;
            // These start from the arguments, so the catch blocks and the outer finally have
            // values to log even if an exception occurs before they are recomputed.
            string saveDirectory = exportDirectory;
            string listRootFolderPath = folderUrl;
            string tempList = folderUrl;
            RemoteSiteModel.SiteList previousVersionInfo = null;
            bool isViewItemsExport = false;
            // Both are passed by ref to ly for a LibraryFolder and stay true for a SiteList.
            // checkFolderPermissions gates both item requests, and itemsHavePermissions gates the
            // folders request.
            bool checkFolderPermissions = true;
            bool itemsHavePermissions = true;
            // Per-call state in shared fields is reset first: clImz, the en and em counters and
            // ek. MB3y8Z takes createFolderStructureAction.nw until the view subfolder step
            // switches it to g1ReX().
            clImz = string.Empty;
            en = 0;
            em = 0;
            ek = false;
            MB3y8Z = createFolderStructureAction.nw;
            // du is refreshed only when ExportPermission is set; otherwise it keeps the value from
            // an earlier call.
            if (hc.PermissionOptions.ExportPermission)
            {
                du = currentWeb.GetObjectVersion().GetServerFamily().ToString();
            }
            try
            {
                try
                {
                    // The type test is exact, so a subclass of either type matches neither branch.
                    // Any other type, or a null obj, raises an exception no later than the first
                    // listItem.GetFullUrl() call. The outer catch logs it and the method still
                    // returns true.
                    if (typeof(RemoteSiteModel.LibraryFolder).Equals(obj.GetType()))
                    {
                        listItem = (RemoteSiteModel.LibraryFolder)obj;
                        createdDate = listItem.GetTimeCreated();
                        modifiedDate = listItem.GetTimeModified();
                        isViewItemsExport = false;
                        // A false createItemFolder argument is never turned on here; it can only
                        // be narrowed. It stays true when the folder's
                        // __n65654c40500017ff5c31e1be() check passes or
                        // CreateTopLevelFolderForEmptyListItems is set.
                        createItemFolder = createItemFolder && (listItem.__n65654c40500017ff5c31e1be() || hc.FolderOptions.CreateTopLevelFolderForEmptyListItems);
                        // ly may change both permission flags through ref. They are read only
                        // later, when deciding which requests to send.
                        ly(listItem, ref checkFolderPermissions, ref itemsHavePermissions);
                    }
                    else if (typeof(RemoteSiteModel.SiteList).Equals(obj.GetType()))
                    {
                        previousVersionInfo = (RemoteSiteModel.SiteList)obj;
                        // A SiteList is exported through its root folder, so listItem is non-null
                        // in both branches from here on.
                        listItem = previousVersionInfo.GetRootFolder();
                        createdDate = DateTime.Now;
                        modifiedDate = DateTime.Now;
                        // View-based export is chosen for a list in two cases: the metadata type
                        // is View, or physical files are exported without a metadata file and the
                        // view option is not DoNotExportView. Together with a non-empty id, it
                        // decides whether the view subfolder is created and whether present view
                        // fields are allowed.
                        isViewItemsExport = (hc.Metadata.MetadataType == Model.MetadataOptions.ExportMetadataType.View || (hc.FileOptions.ExportPhysicalFile && !hc.Metadata.CreateMetadataFile && hc.ViewOptions.ViewOptionType != Model.ViewOptions.ExportViewOption.DoNotExportView));
                        alreadyExportedVersionFound = true;
                        // For a list, the value of __nca6afaa0bee23aa7b51b4e07() must be above
                        // zero unless CreateTopLevelFolderForEmptyListItems is set.
                        createItemFolder = createItemFolder && (previousVersionInfo.__nca6afaa0bee23aa7b51b4e07() > 0 || hc.FolderOptions.CreateTopLevelFolderForEmptyListItems);
                    }

                    // A non-empty gd forces rulesValid to false. That skips the whole export branch
                    // and leads to the else branch further down, which records the gd message with
                    // status -4.
                    if (string.IsNullOrEmpty(gd))
                    {
                        // A SiteList is checked with ki. A folder is checked with kj, which also
                        // receives the export directory, level 1 and id.
                        if (alreadyExportedVersionFound)
                        {
                            rulesValid = ki(previousVersionInfo);
                        }
                        else
                        {
                            rulesValid = kj(listItem, exportDirectory, 1, id);
                        }
                    }
                    else { rulesValid = false; }

                    // tempList becomes the folder's own URL, while listRootFolderPath is taken
                    // again from folderUrl for the name and for the requests below.
                    tempList = listItem.GetFullUrl();
                    listRootFolderPath = folderUrl;
                    // With S standing for the be.afq() value, a folderUrl of aSbScS first loses
                    // its trailing S, and the text after the last remaining S, c, becomes the
                    // folder name. Without any S, LastIndexOf returns -1, so the whole URL is
                    // taken as the name.
                    if (listRootFolderPath.EndsWith(be.afq())) { listRootFolderPath = listRootFolderPath.Substring(0, listRootFolderPath.LastIndexOf(be.afq())); }
                    string folderNameExportItem = listRootFolderPath.Substring(listRootFolderPath.LastIndexOf(be.afq()) + 1);
                    folderNameExportItem = CleanFolderName(folderNameExportItem);
                    saveDirectory = exportDirectory;
                    // The item folder is appended only when it is wanted and the cleaned name is
                    // not empty. An empty name leaves saveDirectory equal to exportDirectory.
                    if (createItemFolder && folderNameExportItem.Length > 0)
                    {
                        saveDirectory = System.IO.Path.Combine(saveDirectory, folderNameExportItem);
                    }

                    // These result fields are filled for the item before kr and Lrplb are called.
                    // The view subfolder step repeats the same block with its own dn value and the
                    // subfolder's name.
                    dm = be.ats();
                    dn = be.att();
                    dp = listItem.GetFullUrl();
                    // LoggedObjectPath always ends with the be.afq() value appended to the folder
                    // URL.
                    LoggedObjectPath = tempList + be.afq();
                    dq = saveDirectory;
                    eb = listItem.BYp5WZ();
                    OOkLy = 1;
                    ResultNumber = 0;
                    ResultRemarks = "";
                    ds = "";
                    dt = "";
                    dy = be.ґ();
                    dz = be.ґ();
                    dw = DateTime.Now;
                    kr();
                    Lrplb();

                    // When started, the task runs ihrTeZ in parallel with the folder steps. Its
                    // result is read, through the blocking Result property, only in the branch
                    // that does not call ExportItemAndAttachments.
                    Task<string> tskNextOccurrence = null;
                    try
                    {
                        fileCreationReponse = false;
                        bool status1 = false;
                        // If neither ImportTopLevelOnly nor ImportWithFolderStructure is set,
                        // every folder step is skipped and only saveDirectory and dq are pointed
                        // back at exportDirectory.
                        if (hc.FolderOptions.ImportTopLevelOnly || hc.FolderOptions.ImportWithFolderStructure)
                        {
                            // Runs only for a LibraryFolder, and only when the metadata column
                            // option is not NoneColumns.
                            if (hc.Metadata.ExportMetadataColumns != Model.MetadataOptions.ExportMetadataColumn.NoneColumns && !alreadyExportedVersionFound)
                            {
                                // The background call starts only when both permission options are
                                // on and currentWeb's __n3bb7b983834f2523ff7a01f9() check passes.
                                // Otherwise the task stays null and gj is left unchanged.
                                if (hc.PermissionOptions.ExportPermission && hc.PermissionOptions.ExportItemPermissions && currentWeb.__n3bb7b983834f2523ff7a01f9())
                                {
                                    tskNextOccurrence = Task<string>.Factory.StartNew(() =>
                                    {
                                        string nextOccurrence = string.Empty;
                                        // Any exception inside the task is swallowed and the empty
                                        // string is returned, so the task completes rather than
                                        // faulting and Result does not rethrow an ihrTeZ
                                        // exception.
                                        try
                                        {
                                            return arbqyZ.ihrTeZ
                                            (
                                                LvXWP1.j11KO(),
                                                listItem.__nec31e2e846f4e2cb86c22a5f(),
                                                listItem.__ned76a147cf16d62b2203956f(),
                                                currentList.__n44743630dc4ac83e8f128480(),
                                                listItem.__nd8854e557838932bfe799d76().BUxcp3().__n6d0352feec1cf4c654fa2ad2(),
                                                0
                                            );
                                        }
                                        catch { }
                                        return nextOccurrence;
                                    });
                                }

                                fileCreationReponse = true;
                                // dp is replaced here by the URL of __nd8854e557838932bfe799d76().
                                // The content type is then looked up from the list by the value of
                                // __na9ab47c819acd40444456dc7(), and it is only read in the case
                                // where the list value is 1.
                                dp = listItem.__nd8854e557838932bfe799d76().GetFullUrl();
                                RemoteSiteModel.ContentTypeInfo recurrenceData = currentList.GetContentTypes().GetByInternalNameOrTitle(listItem.__na9ab47c819acd40444456dc7());
                                // status1 starts false, and only a value of 0 here sets it to
                                // true. A value of 1, in either sub-case, and any other value
                                // leave it false, so those items take the metadata-file path
                                // instead of ExportItemAndAttachments.
                                if (currentList.__n44743630dc4ac83e8f128480() == 1)
                                {
                                    if (recurrenceData != null && !recurrenceData.Id.Equals(be.atu(), StringComparison.InvariantCultureIgnoreCase) && currentList.__ne8c9393ff2519c6b3e0ef511())
                                    {
                                        status1 = false;
                                    }
                                }
                                else if (currentList.__n44743630dc4ac83e8f128480() == 0)
                                {
                                    status1 = true;
                                }

                                // When the rules fail, nothing in this block is exported, although
                                // the background task may already be running.
                                if (rulesValid)
                                {
                                    if (status1)
                                    {
                                        // The lc result is passed as the folder path.
                                        // ExportItemAndAttachments writes the list items at level
                                        // 1 with id, and CZZm0Z then runs for tempList before the
                                        // logged path and the em and en counters are reset.
                                        string folderPath = lc(listItem.GetListItems());
                                        ExportItemAndAttachments(saveDirectory, folderPath, 1, listItem.GetListItems(), true, id);
                                        CZZm0Z(tempList);

                                        LoggedObjectPath = tempList + be.afq();
                                        OOkLy = 1;
                                        em = 0;
                                        en = 0;
                                    }
                                    else
                                    {
                                        // Waits for the background task if one was started, and
                                        // stores its string in gj before le and lh run.
                                        if (tskNextOccurrence != null)
                                        {
                                            gj = tskNextOccurrence.Result;
                                        }

                                        if (hc.Metadata.CreateMetadataFile)
                                        {
                                            // le runs only when the folder passes the same check
                                            // used for createItemFolder, or
                                            // CreateTopLevelFolderForEmptyListItems is set.
                                            if (listItem.__n65654c40500017ff5c31e1be() || hc.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                                            {
                                                le(listItem.GetList(), listItem.GetListItemProperties(), listItem.GetItemProperties(), listItem.GetFullUrl(), saveDirectory, id, true);
                                            }
                                        }

                                        // lh runs in this branch whether or not the metadata file
                                        // was written.
                                        lh(listItem.GetFullUrl(), dw, cw, be.ћ());
                                    }
                                }
                            }

                            // Items whose GetList type value is 108 never create a folder here.
                            // They go to the else branch, which calls CZZm0Z with dq temporarily
                            // cut back by one path segment.
                            if (rulesValid == true && listItem.GetList().GetListTemplateId() != 108)
                            {
                                // The item folder step needs both the folder option and physical
                                // file export. Without them, ll is still called with be.aua()
                                // unless CreateRootFolder is set.
                                if (createItemFolder && hc.FileOptions.ExportPhysicalFile)
                                {
                                    dz = "";
                                    isFileExceptionOccurred = false;
                                    exceptionMessage = string.Empty;
                                    fileCreationReponse = true;
                                    // Seeds the flag from packageFolderCreated. It is then set true only when a
                                    // new directory is actually created, so an existing directory
                                    // leaves the packageFolderCreated value in place. packageFolderCreated is cleared in the
                                    // finally, which makes it apply to one item only.
                                    isFileExceptionOccurred = packageFolderCreated;
                                    try
                                    {
                                        // ex, ev, ew and G5S1RZ each rise by one before
                                        // a.aj.lDpGfZ is called for saveDirectory. ll below
                                        // receives ex and G5S1RZ, and both are then zeroed.
                                        if (!a.aj.wa(saveDirectory) && rulesValid == true)
                                        {
                                            ex++;
                                            ev++;
                                            ew++;
                                            G5S1RZ++;
                                            a.aj.lDpGfZ(saveDirectory, folderNameExportItem);
                                            isFileExceptionOccurred = true;
                                            fileCreationReponse = true;
                                            lh(listItem.GetFullUrl(), dw, cw, be.ћ());
                                            status = true;
                                        }
                                    }
                                    catch (Exception exc)
                                    {
                                        // On an exception no ResultNumber is set and no ll call is
                                        // made for this folder; the finally only clears
                                        // packageFolderCreated.
                                        status = false;
                                        exceptionMessage = exc.Message;
                                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.atv(), be.atw(), exceptionMessage);
                                    }
                                    finally
                                    {
                                        if (status)
                                        {
                                            // status is reset to false once the result is
                                            // recorded. The view subfolder step below sets it
                                            // again, and that value is what the check before the
                                            // item requests sees.
                                            ResultNumber = 1;
                                            status = false;

                                            if (isFileExceptionOccurred)
                                            {
                                                // The dt text depends on the source: a SiteList gets
                                                // be.atx(), and a LibraryFolder gets be.aty() or
                                                // be.aib() depending on packageFolderCreated.
                                                if (typeof(RemoteSiteModel.SiteList).Equals(obj.GetType()))
                                                {
                                                    dt = be.atx();
                                                }
                                                else if (typeof(RemoteSiteModel.LibraryFolder).Equals(obj.GetType()))
                                                {
                                                    if (packageFolderCreated)
                                                    {
                                                        dt = be.aty();
                                                    }
                                                    else
                                                    {
                                                        dt = be.aib();
                                                    }
                                                }

                                                dz = "";
                                                dq = saveDirectory;

                                                // Dates are applied right after creation. The outer
                                                // finally applies them again to whatever
                                                // saveDirectory holds by then, which may be the view
                                                // subfolder.
                                                if (hc.FileOptions.RetainCreatedDate)
                                                {
                                                    a.aj.wc(saveDirectory, createdDate);
                                                }

                                                if (hc.FileOptions.RetainModifiedDate)
                                                {
                                                    a.aj.wd(saveDirectory, modifiedDate);
                                                }
                                            }
                                            else if (a.aj.wa(saveDirectory) == false && !hc.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                                            {
                                                dt = be.are();
                                                dq = saveDirectory;
                                            }
                                            else
                                            {
                                                if (packageFolderCreated)
                                                {
                                                    dt = be.atz();
                                                }
                                                else
                                                {
                                                    dt = be.arf();
                                                }

                                                dq = saveDirectory;
                                            }

                                            // fileCreationReponse is always true here, because it
                                            // is set before the try and only cleared in these
                                            // branches, so exactly one of them runs. Both call ll
                                            // with the counters and then zero them. The first
                                            // always calls jn, the second only when gl is set.
                                            if (fileCreationReponse == true && isFileExceptionOccurred == true)
                                            {
                                                fileCreationReponse = false;
                                                jn();
                                                gl = false;
                                                MB3y8Z = createFolderStructureAction.nw;
                                                ll(listItem.GetFullUrl(), dq, ex, G5S1RZ, ep, eo);
                                                ex = 0;
                                                G5S1RZ = 0;
                                                ep = 0;
                                                eo = 0;
                                            }
                                            else if (fileCreationReponse == true && isFileExceptionOccurred == false)
                                            {
                                                if (gl)
                                                {
                                                    jn();
                                                    gl = false;
                                                }

                                                fileCreationReponse = false;
                                                MB3y8Z = createFolderStructureAction.nw;
                                                ll(listItem.GetFullUrl(), dq, ex, G5S1RZ, ep, eo);
                                                ex = 0;
                                                G5S1RZ = 0;
                                                ep = 0;
                                                eo = 0;
                                            }
                                        }

                                        // Clears packageFolderCreated whatever the outcome, so the next item does
                                        // not inherit it.
                                        packageFolderCreated = false;
                                    }
                                }
                                else if (!hc.FolderOptions.CreateRootFolder)
                                {
                                    MB3y8Z = createFolderStructureAction.nw;
                                    dt = be.aua();
                                    ll(listItem.GetFullUrl(), dq, ex, G5S1RZ, ep, eo);
                                    ex = 0;
                                    G5S1RZ = 0;
                                    ep = 0;
                                    eo = 0;
                                }

                                // A folder whose flag reports view fields is refused outside a
                                // view export. The condition is logged and false is returned,
                                // which skips the item and folder requests; the outer finally
                                // still runs.
                                if (listItemHasFolderStructureInformationFlag != null && listItemHasFolderStructureInformationFlag.GetViewFieldsXml() && (!isViewItemsExport))
                                {
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.aub(), be.als(), string.Format(be.auc(), listItemHasFolderStructureInformationFlag.BYp5WZ()));
                                    return false;
                                }

                                try
                                {
                                    fileCreationReponse = false;
                                    // The subfolder branch needs the list count from currentList to be
                                    // above zero, or CreateTopLevelFolderForEmptyListItems. It
                                    // also needs a view export of a version with a non-empty id.
                                    // Otherwise status is simply set true and saveDirectory is
                                    // left unchanged.
                                    if (currentList.__nca6afaa0bee23aa7b51b4e07() > 0 || hc.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                                    {
                                        // The subfolder is named by passing the flag's BYp5WZ()
                                        // through x3HNg. It gets its own set of result fields,
                                        // with dn set to be.aud() and eb set to the flag's
                                        // BYp5WZ().
                                        if (isViewItemsExport && id != Guid.Empty)
                                        {
                                            string folderName = x3HNg(listItemHasFolderStructureInformationFlag.BYp5WZ());
                                            saveDirectory = System.IO.Path.Combine(saveDirectory, folderName);

                                            exceptionMessage = string.Empty;
                                            dm = be.ats();
                                            dn = be.aud();
                                            dp = listItem.GetFullUrl();
                                            LoggedObjectPath = tempList + be.afq();
                                            dq = saveDirectory;
                                            eb = listItemHasFolderStructureInformationFlag.BYp5WZ();
                                            OOkLy = 1;
                                            ResultNumber = 0;
                                            ResultRemarks = "";
                                            ds = "";
                                            dt = "";
                                            dy = be.ґ();
                                            dz = be.ґ();
                                            dw = DateTime.Now;
                                            kr();
                                            Lrplb();

                                            // ev is counted for every subfolder step, even when
                                            // physical files are not exported.
                                            ev++;

                                            if (hc.FileOptions.ExportPhysicalFile)
                                            {
                                                fileCreationReponse = true;

                                                // When a.aj.wa returns true, lDpGfZ is skipped and
                                                // isFileExceptionOccurred is set false, so the
                                                // result below falls to the be.are() or be.arf()
                                                // branch.
                                                if (!a.aj.wa(saveDirectory))
                                                {
                                                    a.aj.lDpGfZ(saveDirectory, folderName);
                                                    isFileExceptionOccurred = true;
                                                }
                                                else
                                                {
                                                    isFileExceptionOccurred = false;
                                                }
                                            }
                                        }
                                    }

                                    // Also reached when no subfolder step applies, so status is
                                    // true unless the try threw.
                                    status = true;
                                }
                                catch (Exception exc)
                                {
                                    status = false;
                                    exceptionMessage = exc.Message;
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.atv(), be.atw(), exceptionMessage);
                                }
                                finally
                                {
                                    if (status)
                                    {
                                        // ResultNumber 1 is set even when no subfolder was
                                        // handled. The ll calls below need fileCreationReponse, so
                                        // they run only when a subfolder step exported physical
                                        // files.
                                        ResultNumber = 1;

                                        if (isFileExceptionOccurred)
                                        {
                                            dt = be.aib();
                                            dz = "";
                                            dq = saveDirectory;
                                        }
                                        else if (a.aj.wa(saveDirectory) == false && !hc.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                                        {
                                            dt = be.are();
                                            dq = saveDirectory;
                                        }
                                        else
                                        {
                                            dt = be.arf();
                                            dq = saveDirectory;
                                        }

                                        // Unlike the item folder step, the counters are raised
                                        // after creation here, MB3y8Z takes
                                        // createFolderStructureAction.g1ReX(), and jn is called in
                                        // both branches.
                                        if (fileCreationReponse == true && isFileExceptionOccurred == true)
                                        {
                                            fileCreationReponse = false;
                                            jn();
                                            ex++;
                                            ew++;
                                            G5S1RZ++;
                                            MB3y8Z = createFolderStructureAction.g1ReX();
                                            ll(listItem.GetFullUrl(), dq, ex, G5S1RZ, ep, eo);
                                            ex = 0;
                                            G5S1RZ = 0;
                                            ep = 0;
                                            eo = 0;
                                        }
                                        else if (fileCreationReponse == true && isFileExceptionOccurred == false)
                                        {
                                            fileCreationReponse = false;
                                            jn();
                                            MB3y8Z = createFolderStructureAction.g1ReX();
                                            ll(listItem.GetFullUrl(), dq, ex, G5S1RZ, ep, eo);
                                            ex = 0;
                                            G5S1RZ = 0;
                                            ep = 0;
                                            eo = 0;
                                        }
                                    }
                                    else
                                    {
                                        // -1 marks a failed folder step. The message is merged
                                        // into ResultRemarks only when an exception text was captured.
                                        ResultNumber = -1;
                                        dt = be.arx();
                                        if (exceptionMessage != String.Empty)
                                        {
                                            ResultRemarks = mr(exceptionMessage, ResultRemarks);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // dq must contain the be.ζ() value. The text before its last
                                // occurrence is used as dq for the CZZm0Z call on the list URL,
                                // and dq is then restored. Without that value Substring receives
                                // -1 and throws, and the catch below logs it.
                                if (listItem.GetList().GetListTemplateId() == 108)
                                {
                                    string listRootFolder = dq;
                                    dq = listRootFolder.Substring(0, listRootFolder.LastIndexOf(be.ζ()));
                                    CZZm0Z(listItem.GetList().GetFullUrl());
                                    dq = listRootFolder;
                                }

                                // A non-empty gd gives ResultNumber -4, with be.auf() merged with
                                // gd in ResultRemarks. ef is built around the list URL and es is
                                // set to 0. dt is filled, so the default below is skipped.
                                if (!string.IsNullOrEmpty(gd))
                                {
                                    fileCreationReponse = true;
                                    dt = be.aue();
                                    ResultRemarks = mr(be.auf(), gd);
                                    ResultNumber = -4;
                                    ef = be.aug() + listItem.GetList().GetFullUrl() + be.auh();
                                    es = 0;
                                }

                                // dt is still empty only when no branch above recorded a result. A
                                // packaging run whose hw starts with be.aui() records through lj
                                // with zero counters. Any other case clears dq and sets
                                // ResultNumber 0.
                                if (string.IsNullOrEmpty(dt))
                                {
                                    if (hc.CompressionSettings.EnablePackaging && hc.CompressionSettings.EnableDocumentSetPackaging && hw.StartsWith(be.aui(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        OOkLy = 0;
                                        dt = be.aii();
                                        lj(listItem.GetFullUrl(), dq, 0, 0, 0, 0);
                                    }
                                    else
                                    {
                                        ResultNumber = 0;
                                        dq = "";
                                        dt = be.aqp();
                                    }
                                }
                            }
                        }
                        else
                        {
                            // saveDirectory reverts to exportDirectory, so the items and folders
                            // requested below go straight into it.
                            saveDirectory = exportDirectory;
                            dq = exportDirectory;
                        }
                    }
                    catch (Exception exc)
                    {
                        // Exceptions from the folder steps are logged and the method continues;
                        // status keeps the value it had when the exception occurred.
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.atv(), be.atw(), exc.Message);
                    }
                    finally
                    {
                        // The task is disposed only when it ran to completion. A task still
                        // running is left to finish on its own, and its result is not read.
                        if (tskNextOccurrence != null && tskNextOccurrence.Status == TaskStatus.RanToCompletion)
                        {
                            tskNextOccurrence.Dispose();
                            tskNextOccurrence = null;
                        }
                    }

                    // A failed subfolder step or DoNotImportAnyContent stops here, after any
                    // folders were made but before any item or folder request.
                    if (!status || hc.FolderOptions.DoNotImportAnyContent)
                    {
                        return false;
                    }

                    // Item requests need bnl and must not be limited to the folder structure. At
                    // most one of the two request blocks runs for a given item.
                    if (!hc.FolderOptions.ImportFolderStructureOnly && bnl)
                    {
                        // Two item-request blocks follow with the same steps. They differ only in
                        // the request type parameter, t here and p below, and in which currentList
                        // value (not 1 versus exactly 1) selects them.
                        if (checkFolderPermissions && currentList.__n44743630dc4ac83e8f128480() != 1 && rulesValid == true)
                        {
                            ListCollector<t> itemsRequest = null;
                            dm = be.auj();
                            dn = be.auk();
                            LoggedObjectPath = tempList;
                            dq = saveDirectory;
                            Lrplb();
                            // With exactly one item rule, ExportIfRuleSatisfied is forced on in
                            // the shared settings. The change persists into later calls.
                            if (hc.ItemMetadataRules.Count == 1)
                            {
                                hc.ItemRuleSettings.ExportIfRuleSatisfied = true;
                            }
                            // The rule query is built only when export conditions apply, at least
                            // one rule exists and ExportIfRuleSatisfied is on. If BuildRuleQuery
                            // sets hn, the query is emptied, and ga records whether a filter
                            // remains. Otherwise clImz takes be.ajz().
                            if (hc.ItemRuleSettings.ApplyExportCondition && hc.ItemMetadataRules.Count > 0
                                && hc.ItemRuleSettings.ExportIfRuleSatisfied)
                            {
                                BuildRuleQuery(hc.ItemMetadataRules, fy, false);
                                if (hn)
                                {
                                    clImz = string.Empty;
                                }

                                ga = !string.IsNullOrEmpty(clImz);
                            }
                            else
                            {
                                clImz = be.ajz();
                            }

                            // On an SP2007 site the rule query is dropped unless the currentList type
                            // value is 101, so every item is requested unfiltered.
                            if (currentList.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SP2007
                                && currentList.GetListTemplateId() != 101)
                            {
                                clImz = String.Empty;
                                ga = false;
                            }
                            try
                            {
                                // itemsRequest is created only after clImz and ga are settled, and
                                // it is sent with false as the last argument.
                                itemsRequest = new ListCollector<t>(this, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory,
                                    currentList.GetObjectId(), listItemHasFolderStructureInformationFlag, folderLevel, string.Empty);
                                hb.SendRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.ListItems, itemsRequest, false);
                            }
                            catch (Exception exc)
                            {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.aul(), exc.Message);
                            }
                            finally
                            {
                                // The finally always clears clImz, ec and ga and reports em, en,
                                // ep and eo through li, even after a failed request. Only em and
                                // en are zeroed here.
                                clImz = string.Empty;
                                ec = false;
                                ga = false;
                                li(listItem.GetFullUrl(), saveDirectory, em, en, ep, eo);
                                em = 0;
                                en = 0;
                            }
                        }
                    }
                    if (!hc.FolderOptions.ImportFolderStructureOnly && bnl)
                    {
                        if (checkFolderPermissions && currentList.__n44743630dc4ac83e8f128480() == 1 && rulesValid == true)
                        {
                            // Runs the same steps as the block above with ListCollector<p>. Here a
                            // SoapException is logged with its detail text, separately from other
                            // exceptions.
                            ListCollector<p> userItemsRequest = null;
                            dm = be.aum();
                            dn = be.aun();
                            LoggedObjectPath = tempList;
                            dq = saveDirectory;
                            Lrplb();
                            if (hc.ItemMetadataRules.Count == 1)
                            {
                                hc.ItemRuleSettings.ExportIfRuleSatisfied = true;
                            }
                            if (hc.ItemRuleSettings.ApplyExportCondition && hc.ItemMetadataRules.Count > 0
                                && hc.ItemRuleSettings.ExportIfRuleSatisfied)
                            {
                                BuildRuleQuery(hc.ItemMetadataRules, fy, false);
                                if (hn)
                                {
                                    clImz = string.Empty;
                                }

                                ga = !string.IsNullOrEmpty(clImz);
                            }
                            else
                            {
                                clImz = be.ajz();
                            }

                            if (currentList.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SP2007
                                && currentList.GetListTemplateId() != 101)
                            {
                                clImz = String.Empty;
                                ga = false;
                            }
                            try
                            {
                                userItemsRequest = new ListCollector<p>(this, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory,
                                    currentList.GetObjectId(), listItemHasFolderStructureInformationFlag, folderLevel, string.Empty);
                                hb.SendRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.ListItems, userItemsRequest, false);
                            }
                            catch (System.Web.Services.Protocols.SoapException e)
                            {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.auo(), new object[] { e.Detail.InnerText, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory });
                            }
                            catch (Exception exc)
                            {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.auo(), new object[] { exc.Message, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory });
                            }
                            finally
                            {
                                clImz = string.Empty;
                                ec = false;
                                ga = false;
                                li(listItem.GetFullUrl(), saveDirectory, em, en, ep, eo);
                                em = 0;
                                en = 0;
                            }
                        }
                    }

                    // ImportTopLevelOnly returns false after the item requests, so no subfolders
                    // are requested; the outer finally still runs.
                    if (hc.FolderOptions.ImportTopLevelOnly)
                    {
                        return false;
                    }

                    // Folders are requested only when ly left itemsHavePermissions true. The
                    // folder rules use FolderMetadataRules, fx and isFolderRule true, with fz as
                    // the flag and be.ajl() as the default query.
                    if (bnl && rulesValid == true && itemsHavePermissions)
                    {
                        ListCollector<FilesAndFoldersHandler> foldersRequest = null;
                        dm = be.aup();
                        dn = be.auq();
                        LoggedObjectPath = tempList;
                        dq = saveDirectory;
                        Lrplb();
                        if (hc.FolderMetadataRules.Count == 1)
                        {
                            hc.FolderRuleSettings.ExportIfRuleSatisfied = true;
                        }
                        if (hc.FolderRuleSettings.ApplyExportCondition && hc.FolderMetadataRules.Count > 0
                            && hc.FolderRuleSettings.ExportIfRuleSatisfied)
                        {
                            BuildRuleQuery(hc.FolderMetadataRules, fx, true);
                            if (hn)
                            {
                                clImz = string.Empty;
                            }

                            fz = !string.IsNullOrEmpty(clImz);
                        }
                        else
                        {
                            clImz = be.ajl();
                        }

                        if (currentList.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SP2007
                            && currentList.GetListTemplateId() != 101)
                        {
                            clImz = String.Empty;
                            fz = false;
                        }
                        try
                        {
                            // Unlike the item requests, the last argument is
                            // createFolderStructureAction.g1ReX() and the request type is Folders.
                            foldersRequest = new ListCollector<FilesAndFoldersHandler>(this, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory,
                                currentList.GetObjectId(), listItemHasFolderStructureInformationFlag, folderLevel, createFolderStructureAction.g1ReX());
                            hb.SendRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.Folders, foldersRequest, false);
                        }
                        catch (System.Web.Services.Protocols.SoapException e)
                        {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.aur(), new object[] { e.Detail.InnerText, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory });
                        }
                        catch (Exception exc)
                        {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.aur(), new object[] { exc.Message, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory });
                        }
                        finally
                        {
                            // Only clImz is cleared in this finally, and no li call is made for
                            // folders.
                            clImz = string.Empty;
                        }
                    }
                    else if (fileCreationReponse)
                    {
                        jn();
                    }
                }
                catch (Exception exc)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.aus(), new object[] { exc.Message, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory });
                }
            }
            finally
            {
                // Runs on every exit, including the early returns. It reapplies the retained dates
                // to saveDirectory if a folder was created, and any exception here is logged
                // without changing the result.
                try
                {
                    if (isFileExceptionOccurred)
                    {
                        if (hc.FileOptions.RetainCreatedDate)
                        {
                            a.aj.wc(saveDirectory, createdDate);
                        }

                        if (hc.FileOptions.RetainModifiedDate)
                        {
                            a.aj.wd(saveDirectory, modifiedDate);
                        }
                    }
                }
                catch (Exception exc)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.aut(), new object[] { exc.Message, currentList.GetWeb().GetObjectUrl(), listRootFolderPath, saveDirectory });
                }
            }

            // Reached whether or not exceptions were caught above.
            return true;
        }

        /// <summary>
        /// Fills clImz with a filter built from rules and may set hn, which the callers read to
        /// drop the filter. When hc.isBasicFilterType is false and ruleExpression holds one of
        /// three marker values, the filter is built from rule operators and converted with ToCaml.
        /// Otherwise the saved folder or item filter query is taken and its placeholders are
        /// replaced. Any exception is logged, and clImz keeps whatever it held at that point.
        /// </summary>
        private void BuildRuleQuery(List<Model.ExportRules> rules, string ruleExpression, bool isFolderRule)
        {
            try
            {
                if (hc.isBasicFilterType == false)
                {
                    if (ruleExpression.Contains(be.atk()) == true || ruleExpression.Contains(be.atl()) == true
                        || ruleExpression.Contains(be.atm()) == true)
                    {
                        char[] splitChars = new char[] { ')', '(', ' ' };
                        b.qrUBcZ andOperater = null;
                        b.f joinOperater = null;
                        // andOperater and joinOperater are passed by ref to b.ae.tq for each rule
                        // and are reset to null when a new group begins.
                        int orCount = 0;

                        // Multi-value rules are split first, so the be.abq() count and the group
                        // walk below see one rule per value.
                        rules = ExpandMultiValueRules(rules);
                        foreach (Model.ExportRules rule in rules)
                        {
                            if (rule.DisplayRule.Contains(be.abq()))
                            {
                                orCount++;
                            }
                        }

                        // With two or more rules containing be.abq(), no combined filter is built:
                        // hn is set and clImz gets a fixed value for folders or items. A single
                        // such rule is still handled normally.
                        if (orCount > 1)
                        {
                            hn = true;
                            if (isFolderRule == true)
                            {
                                clImz = be.atn();
                            }
                            else
                            {
                                clImz = be.ato();
                            }

                            return;
                        }

                        if (ruleExpression.Contains(b.ae.tl(ruleExpression)))
                        {
                            // andArray holds the groups of ruleExpression, split on b.ae.buUAz()
                            // with empty entries removed. Rules are walked in order: a rule whose
                            // InternalRule, with trailing ')', '(' and spaces trimmed, appears in
                            // the current group joins it. Any other rule closes the group and
                            // moves counter to the next one. If counter passes the last group,
                            // andArray[counter] throws and the catch logs it.
                            string[] andArray = ruleExpression.Split(b.ae.buUAz(), StringSplitOptions.RemoveEmptyEntries);
                            int counter = 0;
                            foreach (Model.ExportRules rule in rules)
                            {
                                if (andArray[counter].Contains(rule.InternalRule.TrimEnd(splitChars)))
                                {
                                    b.ae.tq(rule, ref andOperater, ref joinOperater, ref clImz, listColumns, ref hn);
                                }
                                else
                                {
                                    counter++;
                                    // gr is replaced with a new list holding the operator of the
                                    // group just closed: joinOperater if set, else andOperater.
                                    gr = new List<b.f>();
                                    if (joinOperater != null)
                                    {
                                        gr.Add(joinOperater);
                                    }
                                    else
                                    {
                                        gr.Add(andOperater);
                                    }
                                    andOperater = null;
                                    joinOperater = null;
                                    b.ae.tq(rule, ref andOperater, ref joinOperater, ref clImz, listColumns, ref hn);
                                }
                            }
                            // The last group's joinOperater, when set, is added after the loop.
                            if (joinOperater != null)
                            {
                                gr.Add(joinOperater);
                            }
                            // Only gr[0] and gr[1] are joined. b.ae.TrimmedMatch compared with be.Ш()
                            // picks bm over bl, and bz over JoinOr in the single-group case.
                            if (gr.Count > 1)
                            {
                                if (string.Equals(b.ae.TrimmedMatch, be.Ш()))
                                {
                                    joinOperater = b.f.bm(gr[0], gr[1]);
                                }
                                else
                                {
                                    joinOperater = b.f.bl(gr[0], gr[1]);
                                }

                                // The joined CAML is wrapped between be.abo() and be.abp().
                                clImz = be.abo() + joinOperater.ToCaml() + be.abp();
                            }
                            else
                            {
                                // Here gr[0] is combined with andOperater, the last group's
                                // operator, rather than with a second gr entry.
                                if (string.Equals(b.ae.TrimmedMatch, be.Ш()))
                                {
                                    joinOperater = b.g.bz(new b.f[] { gr[0], andOperater });
                                }
                                else
                                {
                                    joinOperater = b.g.JoinOr(new b.f[] { gr[0], andOperater });
                                }

                                clImz = be.abo() + joinOperater.ToCaml() + be.abp();
                            }
                        }
                        else
                        {
                            // Without the grouping marker, gr is emptied and b.ae.ty builds clImz
                            // from all rules at once.
                            gr = new List<b.f>();
                            b.ae.ty(rules, ref clImz, listColumns, ref hn);
                        }

                        return;
                    }
                }

                // Basic filters, and expressions with none of the markers, use the saved filter
                // query text.
                if (isFolderRule == true)
                {
                    clImz = hc.FolderRuleSettings.FolderFilterQuery;
                }
                else
                {
                    clImz = hc.ItemRuleSettings.ItemFilterQuery;
                }

                // Every be.atp() and be.atq() occurrence is replaced by be.adm() before the
                // placeholders are filled.
                if (clImz.Contains(be.atp()) || clImz.Contains(be.atq()))
                {
                    clImz = clImz.Replace(be.atp(), be.adm()).Replace(be.atq(), be.adm());
                }

                foreach (Model.ExportRules rule in rules)
                {
                    av ruleFilter = new av();
                    ruleFilter.yt = string.Empty;
                    string eventValue = string.Empty;
                    // b.ae.tu parses the display rule into the placeholder yt and eventValue.
                    b.ae.tu(rule.DisplayRule, ref ruleFilter.yt, ref eventValue);
                    // Each rule's placeholder yt is replaced by the matching field's GetInternalName()
                    // value when a field matches. Otherwise it is replaced by the eventValue
                    // parsed from the rule.
                    IEnumerable<RemoteSiteModel.RemoteListField> field = listColumns.Cast<RemoteSiteModel.RemoteListField>().Where(ruleFilter.ZJmZmZ);
                    // The field query is enumerated twice, by Count and by FirstOrDefault, and the
                    // first matching field's internal name is used.
                    if (field.Count() > 0)
                    {
                        clImz = clImz.Replace(ruleFilter.yt, field.FirstOrDefault().GetInternalName());
                    }
                    else
                    {
                        clImz = clImz.Replace(ruleFilter.yt, eventValue);
                    }

                    // A rule containing be.abq() stops the loop after its own replacement and sets
                    // hn, so the callers drop the whole query.
                    if (rule.DisplayRule.Contains(be.abq()))
                    {
                        hn = true;
                        break;
                    }
                }
            }
            catch (Exception exc)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.atr(), exc.Message);
            }
        }

        /// <summary>
        /// Returns a new list in the original order. A rule of one of six SubRules types whose
        /// Value contains be.aop() is replaced by one rule per non-empty ';'-separated value, and
        /// all other rules are copied as they are. For example, a Value of x;;y yields two rules,
        /// for x and y. If an exception occurs, it is logged and only the rules added before it are
        /// returned.
        /// </summary>
        private List<Model.ExportRules> ExpandMultiValueRules(List<Model.ExportRules> rules)
        {
            List<Model.ExportRules> expandedRules = new List<Model.ExportRules>();
            try
            {
                foreach (Model.ExportRules rule in rules)
                {
                    if (rule.SubRules != null)
                    {
                        string ruleType = rule.SubRules.Type;
                        if (ruleType != null
                            && (ruleType == be.amy() || ruleType == be.atg() || ruleType == be.amz()
                                || ruleType == be.amg() || ruleType == be.ame() || ruleType == be.Җ()))
                        {
                            // The check uses be.aop(), but the split is always on ';'.
                            if (rule.SubRules.Value.Contains(be.aop()))
                            {
                                var splitValue = rule.SubRules.Value.Split(';');
                                int counter = 0;
                                // firstPart is the display text before be.д(), and endPart is the
                                // text up to and including the first be.zo(). If be.zo() is
                                // absent, IndexOf gives -1 and endPart is empty. A missing be.д()
                                // makes Substring throw, and the catch logs it.
                                var indexValue = rule.DisplayRule.IndexOf(be.д());
                                var firstPart = rule.DisplayRule.Substring(0, indexValue);
                                var endPart = rule.DisplayRule.Substring(0, rule.DisplayRule.IndexOf(be.zo()) + 1);
                                foreach (string value in splitValue)
                                {
                                    if (!string.IsNullOrEmpty(value))
                                    {
                                        counter++;
                                        // Each new definition is endPart followed by the operator
                                        // and the single value, placed between fixed parts.
                                        string RuleDefinition = endPart + be.Ь() + rule.SubRules.Operator + be.ath() + value + be.ф();
                                        // firstPart is empty when be.д() starts DisplayRule. In
                                        // that case every value after the first gets the be.ati()
                                        // prefix, so only the first split rule has none.
                                        if (counter > 1 && string.IsNullOrEmpty(firstPart))
                                        {
                                            RuleDefinition = be.ati() + RuleDefinition;
                                        }

                                        Model.ExportRules metadataRule = new Model.ExportRules(RuleDefinition, "");
                                        // The sub-rule copies the original display name, internal
                                        // name, operator and type, with the single value and
                                        // be.ajn() as the last argument.
                                        metadataRule.SubRules = new Model.MetadataSubRules(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, value, rule.SubRules.Type, be.ajn());
                                        expandedRules.Add(metadataRule);
                                    }
                                }
                            }
                            else
                            {
                                expandedRules.Add(rule);
                            }
                        }
                        else
                        {
                            expandedRules.Add(rule);
                        }
                    }
                    else
                    {
                        expandedRules.Add(rule);
                    }
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.akj(), be.atj(), ex.Message);
            }
            return expandedRules;
        }

        /// <summary>
        /// Shifts the value back by currentList.b3xyB() minutes and keeps only the date part. For
        /// example, 02:00 with an offset of 180 becomes 23:00 on the previous day, and the result
        /// is midnight of that previous day. A negative offset moves the value forward. If the
        /// shift falls outside the DateTime range, the exception is logged and DateTime.MinValue is
        /// returned.
        /// </summary>
        private DateTime ConvertToLocalDate(DateTime value)
        {
            try
            {
                return value.AddMinutes(-currentList.b3xyB()).Date;
            }
            catch (Exception exc)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.akj(), be.atf(), exc.Message);
            }
            return DateTime.MinValue;
        }
    }
}
