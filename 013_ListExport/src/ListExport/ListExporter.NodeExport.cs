/*
 * Walks a tree of remote list and folder nodes, mirrors it as local folders, and exports every
 * list found at each level. ExportListNode and ExportFolderNode recurse depth first, passing the
 * growing folder path down and handing each node to ExportListEntries. ExportListEntries picks the
 * lists, fills the shared per-list fields and calls ExportRemoteObject. ExportRemoteObject, like
 * ExportSearchResults for search hits, resolves ObjectUrl to a web, folder or item, exports it,
 * sets fe and writes the summary. A Break from either method climbs back through every level, and
 * fe stops the sibling nodes; CloseExport later releases the writers and connections.
 */
using System;
using System.Collections;
using System.IO;
using System.Collections.Generic;
using SPD = Pelvera.SharePoint.Remoting;
using Pelvera.SPListX.Exporting;
using Pelvera.SPListX.Exporting.Model;


using BLD = Pelvera.SPListX.Exporting;

namespace ListExport
{
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        #region For Exporting items from SharePoint web folder
        #region WEBFOLDERLIST
        /// <summary>
        /// Recursive export of one list node and all its sub-webs. strSPURL and strListname are
        /// passed by ref, so list names that ExportListEntries writes reach the caller. strErrPath
        /// goes through FormatFileName once for each deeper level. Every exception is logged and
        /// swallowed, so a failing node never stops its parent's loop; only fe does that.
        /// </summary>
        private void ExportListNode(RemoteSiteModel.ListNode d, string strrootfolder, ref string strSPURL, ref string strListname, string strErrPath)
        {
            try
            {

                // strrootfolder is a by-value parameter, so replacing it with the mp result
                // affects only this call and the children that receive it below, never the
                // caller's path.
                if (ExportSettings.FolderOptions.CreateRootFolder == true)
                {
                    strrootfolder = mp(strrootfolder, d.GetObjectUrl());
                }
                // The finally block reads this flag to decide whether a row is recorded for the
                // node. It becomes true only after the folder step finishes without an exception.
                bool blnSuccessfulExport = false;
                // Set only when this call created the folder; it selects the first status text in
                // the finally block.
                bool blnIFextend = false;

                // && binds tighter than ||, so the test holds when the item filter query is empty
                // and item rules exist, or when the folder filter query is empty and folder rules
                // exist. Example: an empty ItemFilterQuery with two item rules passes, whatever
                // the folder settings are.
                if (ExportSettings.ItemRuleSettings.ItemFilterQuery == string.Empty && ExportSettings.ItemMetadataRules.Count > 0 ||
                  ExportSettings.FolderRuleSettings.FolderFilterQuery == string.Empty && ExportSettings.FolderMetadataRules.Count > 0)
                {
                    // On an SP2010ODB server the flag is false and ExportListEntries then calls mm
                    // again for each list. On every other family it is true and that per-list
                    // block is skipped.
                    if (d.GetObjectVersion().GetServerFamily() == SPD.SPVersionFamily.SP2010ODB)
                    {
                        ExportSettings.appendCustomCamlQuery = false;
                    }
                    else
                    {
                        ExportSettings.appendCustomCamlQuery = true;
                    }
                    // mm runs only when the rule condition above holds, and only after
                    // appendCustomCamlQuery has been given its value for this node.
                    mm();
                }


                try
                {

                    try
                    {

                        // The folder is made only when physical files are exported and wl is false
                        // for the path. When ExportPhysicalFile is false, no folder is touched.
                        if (ExportSettings.FileOptions.ExportPhysicalFile == true && !FileSystemHelpers.DirectoryHelper.wl(strrootfolder))
                        {
                            FileSystemHelpers.DirectoryHelper.EnsureDirectory(strrootfolder);
                            blnIFextend = true;
                        }
                        // This is reached even when no folder was needed, so a node row is
                        // recorded whenever this step does not throw.
                        blnSuccessfulExport = true;

                    }
                    catch (Exception c)
                    {

                        // After a failure the flag stays false, so the finally block records no
                        // row. The method still goes on to export the node's lists and subfolders.
                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText240(), new object[] { StringTable.ReadText241(), c.Message });
                        blnSuccessfulExport = false;
                    }

                }
                finally
                {
                    // The finally block runs on both outcomes, but the shared row fields are
                    // written and saved only on success.
                    if (blnSuccessfulExport == true)
                    {

                        // All of these shared fields are assigned before jt and SaveItem run. They
                        // keep these values until the next row overwrites them.
                        dq = d.GetObjectUrl();
                        LoggedObjectPath = d.GetObjectUrl();
                        dr = strrootfolder;
                        ec = d.BYp5WZ(); ;
                        ResultNumber = 1;
                        ResultRemarks = "";
                        dt = "";
                        dx = DateTime.Now;
                        ds = StringTable.ReadText242();
                        MB3y8Z = strErrPath;
                        XewKZ = 0;
                        OOkLy = 1;

                        // The status text is chosen in a fixed order. A folder created in this
                        // call comes first. Next comes the case where wl is false for the folder
                        // and CreateTopLevelFolderForEmptyListItems is false. Every other case
                        // takes the third text.
                        if (blnIFextend == true)
                        {
                            du = StringTable.ReadText243();
                            ea = "";
                        }
                        else if (!FileSystemHelpers.DirectoryHelper.wl(strrootfolder) && ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems == false)
                        {
                            du = StringTable.ReadText244();
                        }
                        else
                        {
                            du = StringTable.ReadText245();
                        }

                        blnSuccessfulExport = false;
                        jt();

                        // The row is saved with the list node path, the local folder held in dr,
                        // and four zero counts.
                        SaveItem(LoggedObjectPath, dr, 0, 0, 0, 0);

                    }
                }

                // A Break from ExportListEntries (evaluation limit or cancellation) stops this
                // node before its subfolders and returns to the parent. The parent loop checks fe
                // afterwards, so the sibling nodes stop as well.
                if (ExportListEntries(d, strrootfolder, ref strSPURL, ref strListname, strErrPath) == ListExporter.ProcessState.Break)
                    return;

                // Each child receives this node's strrootfolder. When CreateRootFolder is true,
                // each child's folder is therefore derived from its parent's, one level per
                // recursion.
                foreach (RemoteSiteModel.ListNode subfolder in (CollectionBase)d.GetSubWebs())
                {
                    try
                    {
                        // Each deeper level passes its path through FormatFileName once more. An
                        // exception from a child is caught below and the loop continues with the
                        // next sibling.
                        ExportListNode(subfolder, strrootfolder, ref strSPURL, ref strListname, FormatFileName(strErrPath));
                        // ExportListNode returns void, so a Break from deeper down can only be
                        // seen through fe. fe is checked after every child, and the remaining
                        // siblings are skipped.
                        if (fe == ExportResult.InCompleteByEvalLimit || fe == ExportResult.InCompleteByCancellation)
                            return;

                    }
                    catch (Exception e)
                    {
                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText240(), e.Message);
                    }

                }
            }
            catch (Exception e)
            {
                // This catches failures before the loop, including any from ExportListEntries. The
                // method returns normally, and the parent then decides by fe.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText240(), e.Message);
            }
        }
        #endregion

        #region WEBFOLDERFILE
        /// <summary>
        /// Works like ExportListNode for folder nodes, but it always appends the folder name,
        /// records no row of its own and exports the lists of the node's web node. Example: a root
        /// of C:\Out and a name of Docs give C:\Out\Docs. If the name were a rooted path,
        /// Path.Combine would return the name alone.
        /// </summary>
        private void ExportFolderNode(RemoteSiteModel.FolderNode d, string strrootfolder, ref string strSPURL, ref string strListname, string strErrPath)
        {
            try
            {
                strrootfolder = System.IO.Path.Combine(strrootfolder, d.GetName());

                // If creating the folder throws here, the outer catch ends this node before any of
                // its lists or subfolders are exported.
                if (ExportSettings.FileOptions.ExportPhysicalFile == true && !FileSystemHelpers.DirectoryHelper.wl(strrootfolder))
                {
                    FileSystemHelpers.DirectoryHelper.EnsureDirectory(strrootfolder);
                }


                // The lists come from d.GetWebNode() but are written under the folder path built
                // above. A Break skips every subfolder of this node.
                if (ExportListEntries(d.GetWebNode(), strrootfolder, ref strSPURL, ref strListname, strErrPath) == ListExporter.ProcessState.Break)
                    return;


                // Each subfolder extends the path again with its own name. fe is checked after
                // each child, in the same way as in ExportListNode.
                foreach (RemoteSiteModel.FolderNode subfiles in (CollectionBase)d.GetSubFolderNodes())
                {
                    try
                    {
                        ExportFolderNode(subfiles, strrootfolder, ref strSPURL, ref strListname, FormatFileName(strErrPath));
                        if (fe == ExportResult.InCompleteByEvalLimit || fe == ExportResult.InCompleteByCancellation)
                            return;


                    }
                    catch (Exception e)
                    {
                        // Text ids differ from the outer handler's, so the log shows whether a
                        // child failed or this node itself failed.
                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText238(), e.Message);
                    }

                }


            }
            catch (Exception e)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText239(), e.Message);
            }
        }
        #endregion

        #endregion

        #region For Exporting items from SharePoint list

        #region SPD.RemoteObjectType=LIST
        /// <summary>
        /// Exports every selected list of one node. It returns Break only when ExportRemoteObject
        /// returns Break for one of the lists. An empty list collection, a null entry or any
        /// exception gives None, and the caller carries on.
        /// </summary>
        private ListExporter.ProcessState ExportListEntries(RemoteSiteModel.ListNode oWebinformation, string strrootfolder, ref string strSPURL, ref string strListname, string strErrPath)
        {
            // Holds the batch id for each list. It is recomputed from strErrPath for every list,
            // so all lists of one node get the same derived value.
            string strFeatures = string.Empty;



            try
            {
                // Counters are reset once for each node, before the lists are fetched, not once
                // for each list.
                ResetCounters();

                RemoteSiteModel.WebListCollection oLists = null;

                #region if (ExportSettings.ListRuleSettings.ApplyExportCondition == true)
                // With ApplyExportCondition on, a query is built from MetadataRules and
                // ExportIfRuleSatisfied. A null or empty query falls back to every list, so the
                // rule narrows the set only when it yields text.
                if (ExportSettings.ListRuleSettings.ApplyExportCondition == true)
                {
                    string strQuery = App.ExportFilters.af.uq(ExportSettings.MetadataRules, ExportSettings.ListRuleSettings.ExportIfRuleSatisfied);

                    if (!string.IsNullOrEmpty(strQuery))
                    {

                        oLists = oWebinformation.QueryLists(strQuery);
                    }
                    else
                    {
                        oLists = oWebinformation.GetLists();
                    }
                }
                else
                {
                    oLists = oWebinformation.GetLists();
                }
                #endregion


                // With a list rule set, only the entries that oLists holds are exported.
                if (oLists.Count > 0)
                {
                    // hh is set once per node, and only when there are lists. ExportRemoteObject
                    // and ExportSearchResults use hh as the target folder and the base of item
                    // paths; with no lists, hh keeps its previous value.
                    hh = strrootfolder;

                    // Each entry is cast to ExportContext. A null entry reaches the else branch
                    // below, where it is logged and recorded with code -700 instead of being
                    // exported.
                    foreach (RemoteSiteModel.ExportContext olistinformation in (CollectionBase)oLists)
                    {
                        try
                        {

                            strFeatures = FormatFileName(strErrPath);

                            // currentList is shared state. ExportRemoteObject, ExportSearchResults
                            // and CloseExport all read it, so it must be assigned before
                            // ExportRemoteObject is called.
                            currentList = olistinformation;

                            if (currentList != null)
                            {
                                // The three view-tracking fields start empty for each list, before
                                // any filter or column set is built. CloseExport clears them the
                                // same way.
                                writtenFileName = "";
                                ef = new List<Pelvera.SPListX.Exporting.Model.ListViewInformation>();
                                metadataFileNames = new List<string>();

                                // Same rule test as in ExportListNode. When the flag is false, mm
                                // runs for each list, and a list with template id 101 sets the
                                // flag to true. Example: for templates 100, 101 and 100 in that
                                // order, mm runs for the first two and the third skips this block,
                                // until the next ExportListNode call resets the flag.
                                if (ExportSettings.ItemRuleSettings.ItemFilterQuery == string.Empty && ExportSettings.ItemMetadataRules.Count > 0 ||
                                  ExportSettings.FolderRuleSettings.FolderFilterQuery == string.Empty && ExportSettings.FolderMetadataRules.Count > 0)
                                {
                                    if (ExportSettings.appendCustomCamlQuery == false && currentList.GetListTemplateId() == 101)
                                    {
                                        mm();
                                        ExportSettings.appendCustomCamlQuery = true;
                                    }
                                    else if (ExportSettings.appendCustomCamlQuery == false && currentList.GetListTemplateId() != 101)
                                    {
                                        mm();
                                    }
                                }

                                // Folder and item filters are rebuilt for every list, whether or
                                // not the block above ran.
                                BuildCamlFilter(ExportSettings.FolderMetadataRules);
                                BuildItemCamlFilter(ExportSettings.ItemMetadataRules);
                                hv = "";
                                // Columns are added before InitializeExport, which receives
                                // ColumnSet by ref and may replace it for this list.
                                AddExportColumns();
                                InitializeExport(currentList, ref ColumnSet, true);
                                // ObjectUrl is what ExportRemoteObject resolves. strListname
                                // carries the same URL back to the caller through ref.
                                ObjectUrl = currentList.GetFullUrl();
                                strListname = currentList.GetFullUrl();
                                LoggedObjectPath = currentList.GetFullUrl();
                                listColumns = currentList.GetListFields();
                                // These builder settings are overwritten for each list, so after
                                // the loop they hold the values of the last list processed.
                                App.ExportFilters.CamlRuleBuilder.TimeOffsetMinutes = currentList.b3xyB();
                                App.ExportFilters.CamlRuleBuilder.VersionMode = currentList.__n44743630dc4ac83e8f128480();
                                // CreateRootFolder is forced to true while this list is exported;
                                // the previous value is restored afterwards, so the later
                                // ExportListNode calls see the user's setting.
                                bool createRootFolder = ExportSettings.FolderOptions.CreateRootFolder;
                                ExportSettings.FolderOptions.CreateRootFolder = true;

                                try
                                {
                                    // A Break returns at once and skips the remaining lists. The
                                    // finally block below still restores CreateRootFolder first.
                                    if (ExportRemoteObject(strFeatures) == ListExporter.ProcessState.Break)
                                        return ListExporter.ProcessState.Break;
                                }
                                finally
                                {
                                    ExportSettings.FolderOptions.CreateRootFolder = createRootFolder;
                                }
                            }
                            else
                            {
                                // A null entry is logged and recorded with code -700. strSPURL
                                // goes into the remarks, and strListname is cleared for the
                                // caller. The summary row and the dataset file are then saved,
                                // with du reassigned between the two writes.
                                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText234(), StringTable.ReadText235());
                                strListname = string.Empty;
                                ResultNumber = -700;
                                ResultRemarks = strSPURL;
                                du = StringTable.ReadText033();
                                eg = StringTable.ReadText035();
                                jt();
                                AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);
                                SaveSummaryRow();
                                du = StringTable.ReadText236();

                                SaveDataSetFile();
                                continue;
                            }
                        }
                        catch (Exception e)
                        {
                            // An exception for one list is logged and the loop moves on to the
                            // next list. CreateRootFolder has already been restored by the inner
                            // finally block.
                            Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText234(), new object[] { StringTable.ReadText237(), e.Message });
                        }
                    }
                }

            }
            catch (Exception e)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText234(), e.Message);
            }
            // None is returned after a full pass, after an empty collection, or after an exception
            // caught above.
            return ListExporter.ProcessState.None;

        }


        /// <summary>
        /// Exports the single object that ObjectUrl resolves to: a web, folder, list item or document,
        /// and then writes the summary. It returns Break only when the evaluation limit is reached
        /// or the export is cancelled.
        /// </summary>
        internal ListExporter.ProcessState ExportRemoteObject(string strBatchID)
        {
            SPD.RequestManagement.RemoteObjectType objType;
            object objSearchResults;
            RemoteSiteModel.ExportContext oSite;
            RemoteSiteModel.ExportItemInfo oList;
            RemoteSiteModel.DocumentRecord olistitem;
            string strFileName, strMainPath;
            RemoteSiteModel.ExportItem olistDocumentLibraryItem;
            try
            {

                // The list record and XML file are written before the object is resolved, so they
                // are saved even when the mode test below skips enumeration.
                SaveListRecord(currentList);
                SaveXmlFile();
                // ej starts true for each object. It turns false only when ShouldExportList
                // rejects the list, and the summary text depends on it.
                ej = true;

                // jw is skipped only when TBRI1Z already equals the current list's full URL.
                if (TBRI1Z == null || TBRI1Z != currentList.GetFullUrl())
                {
                    jw();
                }

                // Only three remote modes do any enumeration here; for any other taskMode value the
                // branch is skipped and the method goes straight to writing the summary with
                // whatever fe already holds.
                if (taskMode != null && (taskMode == StringTable.ReadStringAt2820Len8() || taskMode == StringTable.ReadStringAt2470Len8() || taskMode == StringTable.ReadStringAt758Len8()))
                {
                    dn = StringTable.ReadText226();
                    dp = StringTable.ReadText227();
                    Lrplb();
                    // objType starts as Empty and GetObjectAtUrl fills it through ref. If it stays
                    // Empty or gets a type not handled here, the last else branch runs.
                    objType = SPD.RequestManagement.RemoteObjectType.Empty;

                    objSearchResults = currentList.GetWeb().GetObjectAtUrl(ObjectUrl, ref objType);
                    // The busy indicator is turned off right after the remote lookup and again
                    // before the summary, so it ends up off on every path, including when
                    // enumeration is skipped.
                    TaskRunnerEventSource.ShowServerBusy(false);
                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText231(), objType.ToString());
                    if (objType == SPD.RequestManagement.RemoteObjectType.Web)
                    {
                        bon = 1;
                        boo = 0;
                        oSite = (RemoteSiteModel.ExportContext)objSearchResults;
                        ObjectUrl = oSite.GetFullUrl();
                        ds = StringTable.ReadStringAt786Len8();
                        ed = true;
                        XewKZ = 0;

                        // When ShouldExportList rejects the list, a row with text 229 is added and
                        // ej becomes false. With no failed items, this later gives the summary
                        // text 230.
                        if (ShouldExportList(currentList))
                        {
                            // The relative path drops the web URL plus one separator character;
                            // for a web URL of 20 characters, the substring starts at index 21.
                            // When ObjectUrl is no longer than the web URL, the relative path is empty.
                            ExportWithViews(ObjectUrl.Substring(Math.Min(ObjectUrl.Length, currentList.GetWeb().GetObjectUrl().Length + 1)), hh, ExportSettings.FolderOptions.CreateRootFolder, 1, objSearchResults, strBatchID);
                        }
                        else
                        {
                            dq = currentList.GetFullUrl();
                            dr = "";
                            ej = false;
                            du = StringTable.ReadText229();
                            jt();
                            AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);
                        }

                        // Order of precedence: bol false gives CouldntContinue, then bom true
                        // gives cancellation, then a false license check gives the evaluation
                        // limit, otherwise Complete. Example: bol true, bom true and a failing
                        // license check still give InCompleteByCancellation. Every export branch
                        // repeats this chain.
                        if (bol == false)
                        {
                            fe = ExportResult.CouldntContinue;
                        }
                        else if (bom == true)
                        {
                            fe = ExportResult.InCompleteByCancellation;
                        }
                        else if (ExportSettingsModel.LicenseChecker.xc3OUZ() == false)
                        {
                            fe = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            fe = ExportResult.Complete;
                        }

                    }
                    else if (objType == SPD.RequestManagement.RemoteObjectType.WebFolder)
                    {
                        bon = 1;
                        boo = 0;
                        oList = (RemoteSiteModel.ExportItemInfo)objSearchResults;
                        ObjectUrl = oList.GetFullUrl();
                        ds = StringTable.ReadText232();
                        ed = true;
                        XewKZ = 0;

                        // With exactly one folder rule, ExportIfRuleSatisfied is forced true in
                        // ExportSettings and stays so for later objects. With zero, two or more
                        // rules, it is left unchanged.
                        if (ExportSettings.FolderMetadataRules.Count == 1)
                        {
                            ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (ShouldExportList(currentList))
                        {
                            // Unlike the Web branch, the start index has no Math.Min guard.
                            // ObjectUrl must be longer than the web URL, or Substring throws; the
                            // outer catch then logs it and the summary is not written.
                            ExportWithViews(ObjectUrl.Substring(currentList.GetWeb().GetObjectUrl().Length + 1), hh, ExportSettings.FolderOptions.CreateRootFolder, 1, objSearchResults, strBatchID);

                        }
                        else
                        {
                            dq = currentList.GetFullUrl();
                            dr = "";
                            ej = false;
                            du = StringTable.ReadText229();
                            jt();
                            AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);
                        }

                        if (bol == false)
                        {
                            fe = ExportResult.CouldntContinue;
                        }
                        else if (bom == true)
                        {
                            fe = ExportResult.InCompleteByCancellation;
                        }
                        else if (ExportSettingsModel.LicenseChecker.xc3OUZ() == false)
                        {
                            fe = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            fe = ExportResult.Complete;
                        }

                    }
                    else if (objType == SPD.RequestManagement.RemoteObjectType.ListItem)
                    {
                        olistitem = (RemoteSiteModel.DocumentRecord)objSearchResults;
                        ObjectUrl = olistitem.GetFullUrl();
                        // This branch sets both ed and el. The DocumentLibraryItem branch sets
                        // only el.
                        ed = true;
                        el = true;

                        // The file name is the text after the last separator; when the separator
                        // is absent, LastIndexOf returns -1, so the whole of ObjectUrl is used.
                        strFileName = ObjectUrl.Substring(ObjectUrl.LastIndexOf(StringTable.ReadStringAt784Len2()) + 1);
                        // TruncateFileName shortens the name before the local path is built.
                        // Example: with hh of C:\Out and a name of a.docx, strMainPath is hh, the
                        // separator string and a.docx joined.
                        strFileName = TruncateFileName(strFileName);
                        strMainPath = hh + StringTable.ReadStringAt784Len2() + strFileName;

                        bon = 1;
                        boo = 0;

                        // The target folder is created before CanExport is checked, so it exists
                        // even when nothing is exported.
                        if (!FileSystemHelpers.DirectoryHelper.wl(hh))
                        {
                            FileSystemHelpers.DirectoryHelper.EnsureDirectory(hh);
                        }

                        // The row fields are reset to zero and empty values for this object, so
                        // text and codes from the previous object do not carry over. MB3y8Z takes
                        // the batch id.
                        LoggedObjectPath = ObjectUrl;
                        dq = currentList.GetFullUrl();
                        dr = strMainPath;
                        ResultNumber = 0;
                        ResultRemarks = "";
                        dt = "";
                        du = "";
                        MB3y8Z = strBatchID;

                        // Same single-rule override as for folders, here applied to the item rule
                        // settings.
                        if (ExportSettings.ItemMetadataRules.Count == 1)
                        {
                            ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        // When CanExport is false, nothing is exported and no skipped row is
                        // written. ej stays true, and the result chain below still sets fe.
                        if (CanExport)
                        {
                            if (ShouldExportList(currentList))
                            {
                                ExportItem(hh, strFileName, 1, objSearchResults, new Guid(), string.Empty);
                            }
                            else
                            {
                                ej = false;
                                dr = "";
                                du = StringTable.ReadText229();
                                jt();
                                AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);
                            }


                        }

                        objSearchResults = null;
                        if (bol == false)
                        {
                            fe = ExportResult.CouldntContinue;
                        }
                        else if (bom == true)
                        {
                            fe = ExportResult.InCompleteByCancellation;
                        }
                        else if (ExportSettingsModel.LicenseChecker.xc3OUZ() == false)
                        {
                            fe = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            fe = ExportResult.Complete;
                        }

                    }
                    else if (objType == SPD.RequestManagement.RemoteObjectType.DocumentLibraryItem)
                    {
                        // Matches the ListItem branch except that ed is not set, the rule override
                        // comes before folder creation, and ExportItemToFolder writes the file.
                        olistDocumentLibraryItem = (RemoteSiteModel.ExportItem)objSearchResults;
                        ObjectUrl = olistDocumentLibraryItem.GetFullUrl();
                        el = true;


                        strFileName = ObjectUrl.Substring(ObjectUrl.LastIndexOf(StringTable.ReadStringAt784Len2()) + 1);
                        strFileName = TruncateFileName(strFileName);
                        strMainPath = hh + StringTable.ReadStringAt784Len2() + strFileName;

                        bon = 1;
                        boo = 0;

                        if (ExportSettings.ItemMetadataRules.Count == 1)
                        {
                            ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (!FileSystemHelpers.DirectoryHelper.wl(hh))
                        {
                            FileSystemHelpers.DirectoryHelper.EnsureDirectory(hh);
                        }

                        LoggedObjectPath = ObjectUrl;
                        dq = currentList.GetFullUrl();
                        dr = strMainPath;
                        ResultNumber = 0;
                        ResultRemarks = "";
                        dt = "";
                        du = "";
                        MB3y8Z = strBatchID;

                        if (CanExport)
                        {
                            if (ShouldExportList(currentList))
                            {
                                ExportItemToFolder(hh, strFileName, 1, objSearchResults, false, new Guid());
                            }
                            else
                            {
                                ej = false;
                                dr = "";
                                du = StringTable.ReadText229();
                                jt();
                                AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);
                            }
                        }

                        objSearchResults = null;
                        if (bol == false)
                        {
                            fe = ExportResult.CouldntContinue;
                        }
                        else if (bom == true)
                        {
                            fe = ExportResult.InCompleteByCancellation;
                        }
                        else if (ExportSettingsModel.LicenseChecker.xc3OUZ() == false)
                        {
                            fe = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            fe = ExportResult.Complete;
                        }

                    }
                    else
                    {
                        // An unresolved or unhandled object type leaves fe unchanged. It adds a -3
                        // row unless the task type equals the ReadStringAt758Len8 mode.
                        if (ExportSettings.GetTaskType() != StringTable.ReadStringAt758Len8())
                        {
                            ResultNumber = -3;
                            du = StringTable.ReadText233();
                            jt();
                            AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);

                        }
                    }
                }
                TaskRunnerEventSource.ShowServerBusy(false);
                // fe is a shared field, so when no branch assigned it, the value from an earlier
                // object or list remains. The enum's default value is treated the same as
                // Complete.
                if (fe == ExportResult.Complete || fe == default(ExportResult))
                {
                    // A positive failedCount takes the same status text as CouldntContinue even when the
                    // result is Complete; when failedCount is zero, ej being false means every object
                    // was left out by the list rule.
                    if (failedCount > 0)
                    {
                        du = StringTable.ReadStringAt16052Len168();
                    }
                    else if (!ej)
                    {
                        du = StringTable.ReadText230();
                    }
                    else
                    {
                        du = StringTable.ReadStringAt35742Len44();
                    }
                }
                else if (fe == ExportResult.CouldntContinue)
                {
                    du = StringTable.ReadStringAt16052Len168();
                }
                else if (fe == ExportResult.InCompleteByEvalLimit)
                {
                    du = StringTable.ReadStringAt34932Len30();
                }
                else if (fe == ExportResult.InCompleteByCancellation)
                {
                    du = StringTable.ReadStringAt34228Len74();
                }
                // The step is marked 100 percent before Lrplb and before the summary row and
                // dataset file are saved.
                currentStepPercent = 100;
                Lrplb();
                SaveSummaryRow();
                SaveDataSetFile();


                // Only the evaluation limit and cancellation return Break. CouldntContinue returns
                // None, so the caller goes on with the next list.
                if (fe == ExportResult.InCompleteByEvalLimit || fe == ExportResult.InCompleteByCancellation)
                    return ListExporter.ProcessState.Break;
            }
            catch (Exception e)
            {
                // An exception is logged and gives None, so it never stops enumeration of the
                // other lists. The summary is not written on this path.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText231(), e.Message);
            }
            return ListExporter.ProcessState.None;
        }

        /// <summary>
        /// Exports one search hit along the same path as ExportRemoteObject, but the caller
        /// supplies the type and object. When the caller passes Empty, ObjectUrl is resolved here.
        /// Webs and web folders are exported only when SearchEnumeration is All. Items are exported
        /// at any level.
        /// </summary>
        internal ListExporter.ProcessState ExportSearchResults(string strBatchID, SPD.RequestManagement.RemoteObjectType objectType, object objectResult)
        {
            RemoteSiteModel.ExportContext oSite;
            RemoteSiteModel.ExportItemInfo oList;
            RemoteSiteModel.DocumentRecord olistitem;
            string strFileName, strMainPath;
            RemoteSiteModel.ExportItem olistDocumentLibraryItem;

            try
            {
                // Same opening as ExportRemoteObject: the list record and XML file are written,
                // and ej is set true before any lookup.
                SaveListRecord(currentList);
                SaveXmlFile();
                ej = true;

                if (TBRI1Z == null || TBRI1Z != currentList.GetFullUrl())
                {
                    jw();
                }

                // Search results are handled only in the ReadStringAt758Len8 mode; in any other
                // mode, the code goes straight to PublishProgress and the summary.
                if (taskMode != null && taskMode == StringTable.ReadStringAt758Len8())
                {
                    dn = StringTable.ReadText226();
                    dp = StringTable.ReadText227();
                    // The row fields are preset from ObjectUrl and hh before resolution, so a -700
                    // row for an unresolved object still carries the requested URL and the target
                    // folder.
                    LoggedObjectPath = ObjectUrl;
                    dq = ObjectUrl;
                    ec = "";
                    OOkLy = 1;
                    dr = hh;
                    dz = StringTable.ң();
                    ea = StringTable.ң();
                    Lrplb();

                    // The remote lookup runs only when the caller did not supply a type. A
                    // supplied object is used as given.
                    if (objectType == SPD.RequestManagement.RemoteObjectType.Empty)
                    {
                        objectResult = currentList.GetWeb().GetObjectAtUrl(ObjectUrl, ref objectType);
                    }

                    TaskRunnerEventSource.ShowServerBusy(false);

                    // The comparison with Web uses the numeric order of the RemoteObjectType
                    // values. For items, the ListItem and DocumentLibraryItem branches overwrite
                    // eh with text 017 anyway.
                    if (ExportSettings.SearchRuleSettings.SearchEnumeration == SPD.UI.SearchEnumerationLevel.All || objectType < SPD.RequestManagement.RemoteObjectType.Web)
                    {
                        eh = StringTable.ReadText017();
                    }
                    else
                    {
                        eh = StringTable.ReadText228();
                    }

                    // If the object still cannot be resolved, a row with code -700 is written
                    // together with its summary and dataset, but only when failureRecorded is false.
                    if (objectType == SPD.RequestManagement.RemoteObjectType.Empty)
                    {
                        // fe is not changed in this branch. The summary and dataset written here
                        // are written again by the common tail after PublishProgress.
                        if (failureRecorded == false)
                        {
                            ResultNumber = -700;
                            OOkLy = 0;
                            du = StringTable.ReadText029();
                            ResultRemarks = StringTable.ReadText030();
                            jt();
                            AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);
                            SaveSummaryRow();
                            SaveDataSetFile();
                            Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText032(), new object[] { objectType.ToString(), ObjectUrl });
                        }

                    }

                    else if (objectType == SPD.RequestManagement.RemoteObjectType.Web && ExportSettings.SearchRuleSettings.SearchEnumeration == SPD.UI.SearchEnumerationLevel.All)
                    {
                        bon = 1;
                        boo = 0;

                        oSite = (RemoteSiteModel.ExportContext)objectResult;
                        ObjectUrl = oSite.GetFullUrl();


                        if (ShouldExportList(currentList))
                        {
                            // Same Math.Min guard as in ExportRemoteObject. When ObjectUrl is no
                            // longer than the web URL, the relative path passed to ExportWithViews
                            // is empty.
                            ExportWithViews(ObjectUrl.Substring(Math.Min(ObjectUrl.Length, currentList.GetWeb().GetObjectUrl().Length + 1)), hh, ExportSettings.FolderOptions.CreateRootFolder, 1, objectResult, strBatchID);
                        }
                        else
                        {
                            dq = currentList.GetFullUrl();
                            dr = "";
                            ej = false;
                            du = StringTable.ReadText229();
                            jt();
                            AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);
                        }

                        if (bol == false)
                        {
                            fe = ExportResult.CouldntContinue;
                        }
                        else if (bom == true)
                        {
                            fe = ExportResult.InCompleteByCancellation;
                        }
                        else if (ExportSettingsModel.LicenseChecker.xc3OUZ() == false)
                        {
                            fe = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            fe = ExportResult.Complete;
                        }
                    }

                    else if (objectType == SPD.RequestManagement.RemoteObjectType.WebFolder && ExportSettings.SearchRuleSettings.SearchEnumeration == SPD.UI.SearchEnumerationLevel.All)
                    {
                        bon = 1;
                        boo = 0;
                        oList = (RemoteSiteModel.ExportItemInfo)objectResult;
                        ObjectUrl = oList.GetFullUrl();

                        if (ExportSettings.FolderMetadataRules.Count == 1)
                        {
                            ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (ShouldExportList(currentList))
                        {
                            // This start index has no Math.Min guard. ObjectUrl must be longer
                            // than the web URL, or Substring throws; the outer catch then logs it
                            // and the summary is skipped.
                            ExportWithViews(ObjectUrl.Substring(currentList.GetWeb().GetObjectUrl().Length + 1), hh, ExportSettings.FolderOptions.CreateRootFolder, 1, objectResult, strBatchID);
                        }
                        else
                        {
                            // A rejected folder gets a jt call, but no AddOrUpdateItemRow here,
                            // unlike the other branches.
                            dq = currentList.GetFullUrl();
                            dr = "";
                            ej = false;
                            du = StringTable.ReadText229();
                            jt();
                        }

                        if (bol == false)
                        {
                            fe = ExportResult.CouldntContinue;
                        }
                        else if (bom == true)
                        {
                            fe = ExportResult.InCompleteByCancellation;
                        }
                        else if (ExportSettingsModel.LicenseChecker.xc3OUZ() == false)
                        {
                            fe = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            fe = ExportResult.Complete;
                        }
                    }

                    else if (objectType == SPD.RequestManagement.RemoteObjectType.ListItem)
                    {
                        // Item hits always take text 017, whatever the enumeration level chose
                        // above.
                        eh = StringTable.ReadText017();

                        olistitem = (RemoteSiteModel.DocumentRecord)objectResult;
                        ObjectUrl = olistitem.GetFullUrl();
                        el = true;

                        strFileName = ObjectUrl.Substring(ObjectUrl.LastIndexOf(StringTable.ReadStringAt784Len2()) + 1);
                        strFileName = TruncateFileName(strFileName);
                        strMainPath = hh + StringTable.ReadStringAt784Len2() + strFileName;
                        bon = 1;
                        boo = 0;

                        if (ExportSettings.ItemMetadataRules.Count == 1)
                        {
                            ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (!FileSystemHelpers.DirectoryHelper.wl(hh))
                        {
                            FileSystemHelpers.DirectoryHelper.EnsureDirectory(hh);
                        }

                        // Unlike ExportRemoteObject, the item branches here do not assign MB3y8Z,
                        // so it keeps its previous value.
                        LoggedObjectPath = ObjectUrl;
                        dq = currentList.GetFullUrl();
                        dr = strMainPath;
                        ResultNumber = 0;
                        ResultRemarks = "";
                        dt = "";
                        du = "";

                        // As in ExportRemoteObject, when CanExport is false there is no export, no
                        // skipped row, and ej stays true.
                        if (CanExport)
                        {
                            if (ShouldExportList(currentList))
                            {
                                ExportItem(hh, strFileName, 1, objectResult, new Guid(), string.Empty);
                            }
                            else
                            {
                                ej = false;
                                dr = "";
                                du = StringTable.ReadText229();
                                jt();
                                AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);

                            }

                        }

                        objectResult = null;

                        if (bol == false)
                        {
                            fe = ExportResult.CouldntContinue;
                        }
                        else if (bom == true)
                        {
                            fe = ExportResult.InCompleteByCancellation;
                        }
                        else if (ExportSettingsModel.LicenseChecker.xc3OUZ() == false)
                        {
                            fe = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            fe = ExportResult.Complete;
                        }
                    }
                    else if (objectType == SPD.RequestManagement.RemoteObjectType.DocumentLibraryItem)
                    {
                        eh = StringTable.ReadText017();

                        // Same as the ListItem branch, but the file is written by
                        // ExportItemToFolder.
                        olistDocumentLibraryItem = (RemoteSiteModel.ExportItem)objectResult;
                        ObjectUrl = olistDocumentLibraryItem.GetFullUrl();
                        el = true;

                        strFileName = ObjectUrl.Substring(ObjectUrl.LastIndexOf(StringTable.ReadStringAt784Len2()) + 1);
                        strFileName = TruncateFileName(strFileName);
                        strMainPath = hh + StringTable.ReadStringAt784Len2() + strFileName;

                        bon = 1;
                        boo = 0;

                        if (ExportSettings.ItemMetadataRules.Count == 1)
                        {
                            ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (!FileSystemHelpers.DirectoryHelper.wl(hh))
                        {
                            FileSystemHelpers.DirectoryHelper.EnsureDirectory(hh);
                        }

                        LoggedObjectPath = ObjectUrl;
                        dq = currentList.GetFullUrl();
                        dr = strMainPath;
                        ResultNumber = 0;
                        ResultRemarks = "";
                        dt = "";
                        du = "";

                        if (CanExport)
                        {
                            if (ShouldExportList(currentList))
                            {
                                ExportItemToFolder(hh, strFileName, 1, objectResult, false, new Guid());
                            }
                            else
                            {
                                ej = false;
                                dr = "";
                                du = StringTable.ReadText229();
                                jt();
                                AddOrUpdateItemRow(LoggedObjectPath, dr, 0, 0, 0, 0);
                            }

                        }

                        objectResult = null;

                        if (bol == false)
                        {
                            fe = ExportResult.CouldntContinue;
                        }
                        else if (bom == true)
                        {
                            fe = ExportResult.InCompleteByCancellation;
                        }
                        else if (ExportSettingsModel.LicenseChecker.xc3OUZ() == false)
                        {
                            fe = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            fe = ExportResult.Complete;
                        }
                    }
                }
                // PublishProgress runs before the summary is written, and only on the search path.
                PublishProgress();

                // From here on the tail matches ExportRemoteObject: the summary text is chosen
                // from fe, failedCount and ej, then the summary row and dataset file are saved.
                TaskRunnerEventSource.ShowServerBusy(false);

                if (fe == ExportResult.Complete || fe == default(ExportResult))
                {
                    if (failedCount > 0)
                    {
                        du = StringTable.ReadStringAt16052Len168();
                    }
                    else if (!ej)
                    {
                        du = StringTable.ReadText230();
                    }
                    else
                    {
                        du = StringTable.ReadStringAt35742Len44();
                    }
                }
                else if (fe == ExportResult.CouldntContinue)
                {
                    du = StringTable.ReadStringAt16052Len168();
                }
                else if (fe == ExportResult.InCompleteByEvalLimit)
                {
                    du = StringTable.ReadStringAt34932Len30();
                }
                else if (fe == ExportResult.InCompleteByCancellation)
                {
                    du = StringTable.ReadStringAt34228Len74();
                }
                currentStepPercent = 100;
                Lrplb();
                SaveSummaryRow();
                SaveDataSetFile();


                // Break again only for the evaluation limit or cancellation, so the caller can
                // stop processing further hits.
                if (fe == ExportResult.InCompleteByEvalLimit || fe == ExportResult.InCompleteByCancellation)
                    return ListExporter.ProcessState.Break;




            }
            catch (Exception e)
            {
                // An exception is logged and gives None, and the summary is not written on this
                // path.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText032(), e.Message);
            }
            return ListExporter.ProcessState.None;
        }
        #endregion

        #endregion
        #region Close Export object
        ///<summary>
        /// Closes the writers and connections used in the export process.
        ///</summary>
        internal override void CloseExport()
        {
            // Failures from ExportFileList, SaveExportFile or Dispose are only logged by the catch
            // below and are not counted in taskErrorCount, so they never downgrade fe.
            try
            {


                // With no MetadataFileWriter the whole block is skipped, including the view-field
                // reset. Setting it to null after Close makes a second CloseExport call skip it as
                // well.
                if (MetadataFileWriter != null)
                {
                    // Becomes false only when the close sequence below throws. It decides whether
                    // the files are rewritten in the finally block.
                    bool blnComplete = true;
                    try
                    {
                        writtenFileName = "";
                        ef = new List<Pelvera.SPListX.Exporting.Model.ListViewInformation>();
                        metadataFileNames = new List<string>();

                        // The three view-tracking fields are reset before MetadataFileWriter is closed, so
                        // they are cleared even when Close throws.
                        MetadataFileWriter.Close();
                        MetadataFileWriter = null;
                        // gn and hf are handled only when Close does not throw, because an
                        // exception skips the rest of this try block.
                        this.gn = null;
                        if (this.hf != null)
                        {
                            hf.Clear();
                            hf.Dispose();
                            hf = null;
                        }
                    }
                    catch (Exception e)
                    {
                        blnComplete = false;
                        // The error text is added to hv through JoinPath and taskErrorCount is
                        // raised, so the rewritten files and the final result both reflect the
                        // failure.
                        hv = JoinPath(hv, StringTable.ReadText222() + e.Message);
                        taskErrorCount++;

                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText223(), e.Message);
                    }
                    finally
                    {
                        // The record, XML, summary and dataset files are written again only when
                        // closing MetadataFileWriter threw, so the error text appended to hv and the raised
                        // taskErrorCount reach the saved files.
                        if (blnComplete == false)
                        {
                            SaveListRecord(currentList);
                            SaveXmlFile();
                            SaveSummaryRow();
                            SaveDataSetFile();
                        }
                    }
                }
                // ExportFileList runs only when gw is set, and SaveExportFile only when gx is set;
                // both run after MetadataFileWriter is closed and before currentList is disposed.
                if (gw != null)
                    ExportFileList(gu, gv);

                if (gx != null)
                    SaveExportFile();

                // currentList is disposed last because the failure path in the finally block above
                // still passes it to SaveListRecord.
                if (currentList != null)
                {
                    // Setting currentList to null after Dispose makes a repeated CloseExport call
                    // skip it.
                    currentList.Dispose();
                    currentList = null;
                }
            }
            catch (Exception e)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText224(), new object[] { StringTable.ReadText225(), e.Message });
            }
            // Connection closing has its own try block, so a failure above does not prevent it.
            try
            {

                // The first branch runs whenever useItemLevelSecurity is false or taskMode differs from the
                // ReadStringAt2820Len8 mode, so the else-if is reached only when useItemLevelSecurity is true
                // and taskMode equals that mode; there taskMode cannot equal ReadStringAt758Len8, so its
                // second test always holds and SearchItems is closed in every such case.
                if (useItemLevelSecurity == false || (useItemLevelSecurity == true && taskMode != StringTable.ReadStringAt2820Len8()))
                {
                    // Example: with useItemLevelSecurity false, ExportItems is closed whatever
                    // taskMode is, and the SearchItems branch is not tried.
                    ExportSettings.ExportItems.CloseConnection();
                }
                else if (useItemLevelSecurity == false || taskMode != StringTable.ReadStringAt758Len8() || ExportSettings.SearchOptions.SearchBy != Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseMode)
                {
                    ExportSettings.SearchItems.CloseConnection();
                }

            }
            catch (Exception e)
            {
                // This failure is logged only and taskErrorCount is not raised, so it does not
                // affect the downgrade check below.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText224(), e.Message);
            }
            // A Complete result is downgraded to Incomplete when any close error was counted in
            // taskErrorCount, including the error counted just above in this method, so this check must
            // stay after both close blocks.
            if (fe == ExportResult.Complete && taskErrorCount > 0)
                fe = ExportResult.Incomplete;
        }
        #endregion
    }
}
