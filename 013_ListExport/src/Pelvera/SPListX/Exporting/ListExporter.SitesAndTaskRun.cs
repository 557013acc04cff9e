/*
 * Exports the lists of a connected site, single search hits and the objects behind them, then
 * closes the export and turns its outcome into a task result. ProcessSites picks the lists, resets
 * per-list state and passes each list to ProcessCurrentSite. That method and ProcessSearchResult
 * resolve the object at ObjectUrl, branch on its RemoteObjectType and write the outcome into the
 * shared field mh. CloseExport can downgrade mh, and RunTask maps mh to a RunTaskResult after
 * beginExport returns. Fields such as currentList, ObjectUrl, ia, ku, kx and lm carry state
 * between these methods, so the order in which they are set before each export call matters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Windows.Forms;
using DocumentFormat.OpenXml.Packaging;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.UI;
using Pelvera.SPListX;
using Pelvera.SPListX.Automation;
using Pelvera.SPListX.Exporting;
using Pelvera.SPListX.Exporting.Controls;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Logging;
using Pelvera.Windows.Application;
using System.Security;
using System.Runtime.CompilerServices;
using System.Collections.Concurrent;

namespace Pelvera.SPListX.Exporting
{
    public class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    {
        /// <summary>
        /// Gets the lists of a connected site, filtered by a condition built from hw.MetadataRules
        /// when that option is on, and exports each one through ProcessCurrentSite. As soon as one
        /// list returns Break (cancellation or evaluation limit), the remaining lists are skipped
        /// and Break is returned. Every other outcome, including exceptions, gives None. sourcePath
        /// is only read, as the remarks for a null list entry. currentUrl is set to each list's
        /// URL, or cleared for a null entry.
        /// </summary>
        private ListExporter.ProcessState ProcessSites(RemoteSiteModel.ConnectedSiteInfo sites, string exportPath, ref string sourcePath, ref string currentUrl, string contentType)
        {
            string sitePath = string.Empty;
            try
            {
                rl();
                RemoteSiteModel.WebListCollection webs;
                webs = null;
                // The query path runs only when the condition is switched on and b.g.cf yields a
                // non-empty string. Otherwise all lists of the site are taken, so an empty
                // condition falls back to the full list set.
                if (hw.ListRuleSettings.ApplyExportCondition == true)
                {
                    string exportCondition = b.g.cf(hw.MetadataRules, hw.ListRuleSettings.ExportIfRuleSatisfied);
                    if (!string.IsNullOrEmpty(exportCondition))
                        webs = sites.QueryLists(exportCondition);
                    else
                        webs = sites.GetLists();
                }
                else webs = sites.GetLists();
                // With no lists, nothing is exported, ia keeps its earlier value and the method
                // still returns None.
                if (webs.Count > 0)
                {
                    // ia is set once per site and becomes the output folder that
                    // ProcessCurrentSite passes to sHOnLZ, oz and ExportItemAndAttachments.
                    ia = exportPath;
                    foreach (RemoteSiteModel.SiteList listInfo in webs)
                    {
                        // Each list has its own try, so an exception on one list is logged and the
                        // loop goes on to the next list instead of ending the whole site.
                        try
                        {
                            // sitePath is rebuilt from contentType for every list.
                            // ProcessCurrentSite hands it to sHOnLZ for webs and lists, and stores
                            // it in MB3y8Z for folders and items.
                            sitePath = rk(contentType);
                            currentList = listInfo;
                            if (currentList != null)
                            {
                                // Per-list output tracking is replaced with empty values before
                                // the export, so file names and view information collected for the
                                // previous list are not reused.
                                writtenFileName = string.Empty;
                                li = new List<Pelvera.SPListX.Exporting.Model.ListViewInformation>();
                                metadataFileNames = new List<string>();
                                // of() runs only when a metadata rule set exists but its filter
                                // query is empty, for items or for folders. appendCustomCamlQuery
                                // limits this: it is set after the call for a list with template
                                // id 101, and while it stays true no later list calls of().
                                // Example: lists with template ids 100, 101, 100 call of() for the
                                // first two and skip it for the third.
                                if ((hw.ItemRuleSettings.ItemFilterQuery == string.Empty && hw.ItemMetadataRules.Count > 0)
                                    || (hw.FolderRuleSettings.FolderFilterQuery == string.Empty && hw.FolderMetadataRules.Count > 0))
                                {
                                    if (hw.appendCustomCamlQuery == false && listInfo.GetListTemplateId() == 101)
                                    {
                                        of();
                                        hw.appendCustomCamlQuery = true;
                                    }
                                    else if (hw.appendCustomCamlQuery == false && listInfo.GetListTemplateId() != 101)
                                        of();
                                }
                                // Both CAML filters are rebuilt from the current rule sets for
                                // every list, after the optional of() call and before
                                // InitializeExport receives ColumnSet.
                                BuildCamlFilter(hw.FolderMetadataRules);
                                BuildItemCamlFilter(hw.ItemMetadataRules);
                                iq = string.Empty;
                                // iq is cleared per list. CloseExport later appends close errors
                                // to it through JoinPath.
                                PrepareCustomMetadataRuleTableStructure();
                                InitializeExport(listInfo, ref ColumnSet, true);
                                // ObjectUrl, currentUrl and LoggedObjectPath all start at the list
                                // URL. ProcessCurrentSite then replaces ObjectUrl with the URL of
                                // the object it resolves.
                                ObjectUrl = listInfo.GetFullUrl();
                                currentUrl = listInfo.GetFullUrl();
                                LoggedObjectPath = listInfo.GetFullUrl();
                                listColumns = listInfo.GetListFields();
                                b.f.TimeOffsetMinutes = listInfo.b3xyB();
                                b.f.bqc = listInfo.__n44743630dc4ac83e8f128480();
                                // Root folder creation is forced on while this site is exported;
                                // the task setting is restored afterwards for the later entries.
                                bool createRootFolder = hw.FolderOptions.CreateRootFolder;
                                hw.FolderOptions.CreateRootFolder = true;
                                // The finally restores the saved setting even when
                                // ProcessCurrentSite throws or when Break is returned from inside
                                // the try.
                                try
                                {
                                    if (ProcessCurrentSite(sitePath) == ListExporter.ProcessState.Break)
                                        return ListExporter.ProcessState.Break;
                                }
                                finally
                                {
                                    hw.FolderOptions.CreateRootFolder = createRootFolder;
                                }
                            }
                            else
                            {
                                // A null entry in the collection is logged and written as a result
                                // row with ResultNumber -700 and sourcePath as remarks, and the
                                // loop continues with the next entry.
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bap(), bg.baq());
                                currentUrl = string.Empty;
                                ResultNumber = -700;
                                ResultRemarks = sourcePath;
                                kx = bg.agj();
                                lj = bg.agl();
                                rb();
                                AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                                ri();
                                kx = bg.bar();
                                rj();
                            }
                        }
                        catch (Exception ex)
                        {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bap(), bg.bas(), ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures outside the per-list loop, such as while getting or querying the lists,
                // end the site with None rather than Break, so they are not reported as a
                // cancellation.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bap(), ex.Message);
            }
            return ListExporter.ProcessState.None;
        }
        /// <summary>
        /// Exports the site held in currentList according to the type its URL resolves to, and records
        /// the outcome in mh. It returns Break only on cancellation or the evaluation limit.
        /// Exceptions are logged and give None.
        /// </summary>
        internal ListExporter.ProcessState ProcessCurrentSite(string sitePath)
        {
            try
            {
                // Per-object state is reset before each export. lm starts true and is cleared by
                // any branch that skips the export, which later selects the bg.bal() status.
                rg(currentList);
                XqWYD();
                lm = true;
                // re() runs only when TBRI1Z is unset or differs from the current list URL, so
                // repeated calls for the same URL skip it.
                if (TBRI1Z == null || TBRI1Z != currentList.GetFullUrl())
                    re();
                // Object-type dispatch happens only in the three task modes tested here. In any
                // other mode the method goes straight to the status step. mh is not reset in this
                // method, so that step then uses whatever mh already holds.
                if (taskMode == bg.atz() || taskMode == bg.aua() || taskMode == bg.aex())
                {
                    kr = bg.bai();
                    ks = bg.baj();
                    Lrplb();
                    RemoteObjectType objectType = default(RemoteObjectType);
                    // GetObjectAtUrl fills objectType through the ref argument. The branch is
                    // chosen from that value and remoteObject is cast to the matching model type;
                    // an invalid cast throws and is caught at the end of the method.
                    object remoteObject = currentList.GetWeb().GetObjectAtUrl(ObjectUrl, ref objectType);
                    TaskRunnerEventSource.ShowServerBusy(false);
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bam(), objectType.ToString());
                    // The web, list, folder and item branches follow one pattern: set the object
                    // URL and bqo/bqp, export through the matching call when nv(currentList) holds
                    // or otherwise record a skipped row, then choose mh. The folder and item
                    // branches also require bqj before exporting.
                    if (objectType == RemoteObjectType.SPWeb)
                    {
                        // Establish Web for Processing
                        bqo = 1;
                        bqp = 0;
                        RemoteSiteModel.SiteList web = (RemoteSiteModel.SiteList)remoteObject;
                        ObjectUrl = web.GetFullUrl();
                        kv = bg.ψ();
                        lg = true;
                        XewKZ = 0;
                        if (nv(currentList))
                        {
                            // Math.Min keeps Substring in range. If ObjectUrl is exactly as long
                            // as the parent web URL, Math.Min(20, 21) gives 20, so an empty
                            // relative path is passed instead of throwing. Otherwise the text
                            // after the parent web URL and one following character is passed.
                            sHOnLZ(ObjectUrl.Substring(Math.Min(ObjectUrl.Length, currentList.GetWeb().GetObjectUrl().Length + 1)), ia, hw.FolderOptions.CreateRootFolder, (double)1, remoteObject, sitePath);
                        }
                        else
                        {
                            kt = currentList.GetFullUrl();
                            ku = string.Empty;
                            lm = false;
                            kx = bg.ape();
                            rb();
                            AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                        }
                        // The checks run in a fixed order, so the first match wins. A run with bqm
                        // false is reported as CouldntContinue even if bqn is also true, and
                        // cancellation in turn wins over the evaluation-limit check.
                        if (bqm == false)
                        { mh = ExportResult.CouldntContinue; }
                        else if (bqn == true)
                        { mh = ExportResult.InCompleteByCancellation; }
                        else if (__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() == false)
                        { mh = ExportResult.InCompleteByEvalLimit; }
                        else
                        { mh = ExportResult.Complete; }
                    }
                    else if (objectType == RemoteObjectType.SPList)
                    {
                        // Establish Library for Processing
                        bqo = 1;
                        bqp = 0;
                        RemoteSiteModel.LibraryFolder list = (RemoteSiteModel.LibraryFolder)remoteObject;
                        ObjectUrl = list.GetFullUrl();
                        kv = bg.ban();
                        lg = true;
                        XewKZ = 0;
                        // This assignment changes the shared settings in hw, so it stays in effect
                        // for every later site and list in the same run.
                        if (hw.FolderMetadataRules.Count == 1) //if only one rule available Global condition will not be considered
                            hw.FolderRuleSettings.ExportIfRuleSatisfied = true;
                        if (nv(currentList))
                        {
                            // The path passed is the list URL with the parent web URL and one
                            // following character removed. The list URL must therefore be longer
                            // than the parent web URL; otherwise Substring throws and the catch
                            // below logs it.
                            sHOnLZ(ObjectUrl.Substring(currentList.GetWeb().GetObjectUrl().Length + 1), ia, hw.FolderOptions.CreateRootFolder, (double)1, remoteObject, sitePath);
                        }
                        else
                        {
                            kt = currentList.GetFullUrl();
                            ku = string.Empty;
                            lm = false;
                            kx = bg.ape();
                            rb();
                            AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                        }
                        if (bqm == false)
                        { mh = ExportResult.CouldntContinue; }
                        else if (bqn == true)
                        { mh = ExportResult.InCompleteByCancellation; }
                        else if (__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() == false)
                        { mh = ExportResult.InCompleteByEvalLimit; }
                        else
                        { mh = ExportResult.Complete; }
                    }
                    else if (objectType == RemoteObjectType.SPFolder)
                    {
                        // Processing Folder
                        RemoteSiteModel.DocumentRecord folder = (RemoteSiteModel.DocumentRecord)remoteObject;
                        ObjectUrl = folder.GetFullUrl();
                        lg = true;
                        lo = true;
                        // The folder name is the text after the last separator returned by bg.җ().
                        // If no separator is found, LastIndexOf gives -1 and the whole URL is
                        // used. TruncateFileName then shortens the name to the configured limit.
                        string folderName = ObjectUrl.Substring(ObjectUrl.LastIndexOf(bg.җ()) + 1);
                        folderName = TruncateFileName(folderName);
                        // ku holds this local target path for the log row, while oz receives ia
                        // and folderName separately.
                        string folderPath = ia + bg.җ() + folderName;
                        bqo = 1;
                        bqp = 0;
                        if (!a.l.dt(ia))
                        {
                            a.l.lDpGfZ(ia);
                        }
                        LoggedObjectPath = ObjectUrl;
                        kt = currentList.GetFullUrl();
                        ku = folderPath;
                        // Result fields are cleared here so the row written for this folder does
                        // not show values left over from the previous object.
                        ResultNumber = 0;
                        ResultRemarks = "";
                        kw = "";
                        kx = "";
                        MB3y8Z = sitePath;
                        if (hw.ItemMetadataRules.Count == 1)// if only one rule available Rule/Global condition will not be considered
                            hw.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        // Without bqj the folder is neither exported nor recorded as skipped, but
                        // mh is still set below.
                        if (bqj == true)
                        {
                            if (nv(currentList))
                            {
                                oz(ia, folderName, (double)1, remoteObject, Guid.Empty, string.Empty);
                            }
                            else
                            {
                                lm = false;
                                ku = string.Empty;
                                kx = bg.ape();
                                rb();
                                AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                            }
                        }
                        // remoteObject is dropped once the export call returns. The result is
                        // decided only from bqm, bqn and the evaluation check.
                        remoteObject = null;
                        if (bqm == false)
                        { mh = ExportResult.CouldntContinue; }
                        else if (bqn == true)
                        { mh = ExportResult.InCompleteByCancellation; }
                        else if (__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() == false)
                        { mh = ExportResult.InCompleteByEvalLimit; }
                        else
                        { mh = ExportResult.Complete; }
                    }
                    else if (objectType == RemoteObjectType.SPListItem)
                    {
                        // Establish Item for Processing
                        RemoteSiteModel.ExportItem item = (RemoteSiteModel.ExportItem)remoteObject;
                        ObjectUrl = item.GetFullUrl();
                        lo = true;
                        // The item name follows the same rule as the folder name: the text after
                        // the last separator, truncated by TruncateFileName and joined to ia to
                        // form ku.
                        string itemName = ObjectUrl.Substring(ObjectUrl.LastIndexOf(bg.җ()) + 1);
                        itemName = TruncateFileName(itemName);
                        string itemPath = ia + bg.җ() + itemName;
                        bqo = 1;
                        bqp = 0;
                        if (hw.ItemMetadataRules.Count == 1) //if only one rule available Global condition will not be considered
                            hw.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        if (!a.l.dt(ia))
                        {
                            a.l.lDpGfZ(ia);
                        }
                        LoggedObjectPath = ObjectUrl;
                        kt = currentList.GetFullUrl();
                        ku = itemPath;
                        ResultNumber = 0;
                        ResultRemarks = "";
                        kw = "";
                        kx = "";
                        MB3y8Z = sitePath;
                        if (bqj == true)
                        {
                            if (nv(currentList))
                            {
                                ExportItemAndAttachments(ia, itemName, (double)1, remoteObject, false, Guid.Empty);
                            }
                            else
                            {
                                lm = false;
                                ku = string.Empty;
                                kx = bg.ape();
                                rb();
                                AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                            }
                        }
                        remoteObject = null;
                        if (bqm == false)
                        { mh = ExportResult.CouldntContinue; }
                        else if (bqn == true)
                        { mh = ExportResult.InCompleteByCancellation; }
                        else if (__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() == false)
                        { mh = ExportResult.InCompleteByEvalLimit; }
                        else
                        { mh = ExportResult.Complete; }
                    }
                    else if (hw.GetTaskType() != bg.aex())
                    {
                        ResultNumber = -3;
                        kx = bg.bao();
                        rb();
                        AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                    }
                }
                TaskRunnerEventSource.ShowServerBusy(false);
                // An unset result (zero) is treated like Complete here, so a run where no object
                // type branch assigned a result still gets a final status chosen from failedCount and
                // lm.
                if (mh == ExportResult.Complete || mh == 0)
                {
                    // failedCount takes precedence over lm: any failed item gives bg.aep(). Only
                    // when nothing failed does lm choose between the skipped text and the success
                    // text.
                    if (failedCount > 0)
                        kx = bg.aep();
                    else if (lm == false)
                        kx = bg.bal();
                    else
                        kx = bg.aeq();
                }
                else if (mh == ExportResult.CouldntContinue)
                    kx = bg.aep();
                else if (mh == ExportResult.InCompleteByEvalLimit)
                    kx = bg.aer();
                else if (mh == ExportResult.InCompleteByCancellation)
                    kx = bg.aes();
                // Progress is forced to 100 and ri/rj run for every outcome, including
                // cancellation, before the Break check.
                currentStepPercent = 100;
                Lrplb();
                ri();
                rj();
                // Only these two results return Break. CouldntContinue and Complete return None,
                // so ProcessSites moves on to its next list.
                if (mh == ExportResult.InCompleteByEvalLimit || mh == ExportResult.InCompleteByCancellation)
                {
                    return ListExporter.ProcessState.Break;
                }
            }
            catch (Exception ex)
            {
                // An exception, such as a failed cast or lookup, skips the status step, so kx and
                // mh keep their earlier values.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.bam(), ex.Message);
            }
            return ListExporter.ProcessState.None;
        }
        /// <summary>
        /// Exports one search hit. When objectType is the default value, the object is resolved
        /// from ObjectUrl first. Failures are logged and give None.
        /// </summary>
        internal ListExporter.ProcessState ProcessSearchResult(string sitePath, RemoteObjectType objectType, object remoteObject)
        {
            try
            {
                // This is the same per-object reset as in ProcessCurrentSite, run once for each
                // search hit.
                rg(currentList);
                XqWYD();
                lm = true;
                if (TBRI1Z == null || TBRI1Z != currentList.GetFullUrl())
                    re();
                // Only the task mode bg.aex() is handled. For any other mode the method goes
                // directly to PublishProgress and the status step.
                if (taskMode != null && taskMode == bg.aex())
                {
                    kr = bg.bai();
                    ks = bg.baj();
                    // Before the lookup, the log fields point at the hit URL itself and ku points
                    // at ia, so a failure row written below names the hit and the base folder.
                    LoggedObjectPath = ObjectUrl;
                    kt = ObjectUrl;
                    lf = "";
                    OOkLy = 1;
                    ku = ia;
                    lc = bg.aek();
                    ld = bg.aek();
                    Lrplb();
                    // A caller that already knows the type passes it together with remoteObject,
                    // which skips the server lookup. Otherwise both values come from
                    // GetObjectAtUrl.
                    if (objectType == default(RemoteObjectType))
                    {
                        remoteObject = currentList.GetWeb().GetObjectAtUrl(ObjectUrl, ref objectType);
                    }
                    TaskRunnerEventSource.ShowServerBusy(false);
                    // This test depends on the numeric order of RemoteObjectType: Shallow
                    // enumeration, or any type value below SPWeb, selects bg.afv(). The folder and
                    // item branches set the same value again.
                    if (hw.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.Shallow || objectType < RemoteObjectType.SPWeb)
                        lk = bg.afv();
                    else
                        lk = bg.bak();
                    // The type is still default after lookup, so the URL could not be resolved. It
                    // is reported unless failureRecorded is set.
                    if (objectType == default(RemoteObjectType))
                    {
                        if (failureRecorded == false)
                        {
                            // The failure row uses ResultNumber -700 and OOkLy 0 and is finished
                            // at once with ri and rj. mh is not touched, so the status step below
                            // works on its previous value.
                            ResultNumber = -700;
                            OOkLy = 0;
                            kx = bg.agf();
                            ResultRemarks = bg.agg();
                            rb();
                            AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                            ri();
                            rj();
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.agi(), objectType.ToString(), ObjectUrl);
                        }
                    }
                    else if (objectType == RemoteObjectType.SPWeb && hw.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.Shallow)
                    {
                        bqo = 1;
                        bqp = 0;
                        RemoteSiteModel.SiteList web = (RemoteSiteModel.SiteList)remoteObject;
                        ObjectUrl = web.GetFullUrl();
                        if (nv(currentList))
                        {
                            sHOnLZ(ObjectUrl.Substring(Math.Min(ObjectUrl.Length, currentList.GetWeb().GetObjectUrl().Length + 1)), ia, hw.FolderOptions.CreateRootFolder, (double)1, remoteObject, sitePath);
                        }
                        else
                        {
                            kt = currentList.GetFullUrl();
                            ku = string.Empty;
                            lm = false;
                            kx = bg.ape();
                            rb();
                            AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                        }
                        if (bqm == false)
                        { mh = ExportResult.CouldntContinue; }
                        else if (bqn == true)
                        { mh = ExportResult.InCompleteByCancellation; }
                        else if (__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() == false)
                        { mh = ExportResult.InCompleteByEvalLimit; }
                        else
                        { mh = ExportResult.Complete; }
                    }
                    else if (objectType == RemoteObjectType.SPList && hw.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.Shallow)
                    {
                        bqo = 1;
                        bqp = 0;
                        RemoteSiteModel.LibraryFolder list = (RemoteSiteModel.LibraryFolder)remoteObject;
                        ObjectUrl = list.GetFullUrl();
                        if (hw.FolderMetadataRules.Count == 1) //if only one rule available Global condition will not be considered
                            hw.FolderRuleSettings.ExportIfRuleSatisfied = true;
                        if (nv(currentList))
                        {
                            sHOnLZ(ObjectUrl.Substring(currentList.GetWeb().GetObjectUrl().Length + 1), ia, hw.FolderOptions.CreateRootFolder, (double)1, remoteObject, sitePath);
                        }
                        else
                        {
                            kt = currentList.GetFullUrl();
                            ku = string.Empty;
                            lm = false;
                            kx = bg.ape();
                            rb();
                        }
                        if (bqm == false)
                        { mh = ExportResult.CouldntContinue; }
                        else if (bqn == true)
                        { mh = ExportResult.InCompleteByCancellation; }
                        else if (__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() == false)
                        { mh = ExportResult.InCompleteByEvalLimit; }
                        else
                        { mh = ExportResult.Complete; }
                    }
                    else if (objectType == RemoteObjectType.SPFolder)
                    {
                        // Folder and item hits are exported at any enumeration level, unlike webs
                        // and lists.
                        lk = bg.afv();
                        RemoteSiteModel.DocumentRecord folder = (RemoteSiteModel.DocumentRecord)remoteObject;
                        ObjectUrl = folder.GetFullUrl();
                        lo = true;
                        string folderName = ObjectUrl.Substring(ObjectUrl.LastIndexOf(bg.җ()) + 1);
                        folderName = TruncateFileName(folderName);
                        string folderPath = ia + bg.җ() + folderName;
                        bqo = 1;
                        bqp = 0;
                        if (hw.ItemMetadataRules.Count == 1) //if only one rule available Global condition will not be considered
                            hw.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        if (!a.l.dt(ia))
                        {
                            a.l.lDpGfZ(ia);
                        }
                        LoggedObjectPath = ObjectUrl;
                        kt = currentList.GetFullUrl();
                        ku = folderPath;
                        ResultNumber = 0;
                        ResultRemarks = "";
                        kw = "";
                        kx = "";
                        // As in ProcessCurrentSite, bqj gates the export and nv(currentList)
                        // decides between exporting and writing a skipped row. MB3y8Z is not set
                        // on this path.
                        if (bqj == true)
                        {
                            if (nv(currentList))
                            {
                                oz(ia, folderName, (double)1, remoteObject, Guid.Empty, string.Empty);
                            }
                            else
                            {
                                lm = false;
                                ku = string.Empty;
                                kx = bg.ape();
                                rb();
                                AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                            }
                        }
                        remoteObject = null;
                        if (bqm == false)
                        { mh = ExportResult.CouldntContinue; }
                        else if (bqn == true)
                        { mh = ExportResult.InCompleteByCancellation; }
                        else if (__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() == false)
                        { mh = ExportResult.InCompleteByEvalLimit; }
                        else
                        { mh = ExportResult.Complete; }
                    }
                    else if (objectType == RemoteObjectType.SPListItem)
                    {
                        lk = bg.afv();
                        // Establish Item for Processing
                        RemoteSiteModel.ExportItem item = (RemoteSiteModel.ExportItem)remoteObject;
                        ObjectUrl = item.GetFullUrl();
                        lo = true;
                        string itemName = ObjectUrl.Substring(ObjectUrl.LastIndexOf(bg.җ()) + 1);
                        itemName = TruncateFileName(itemName);
                        string itemPath = ia + bg.җ() + itemName;
                        bqo = 1;
                        bqp = 0;
                        if (hw.ItemMetadataRules.Count == 1) //if only one rule available Global condition will not be considered
                            hw.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        if (!a.l.dt(ia))
                        {
                            a.l.lDpGfZ(ia);
                        }
                        LoggedObjectPath = ObjectUrl;
                        kt = currentList.GetFullUrl();
                        ku = itemPath;
                        ResultNumber = 0;
                        ResultRemarks = "";
                        kw = "";
                        kx = "";
                        if (bqj == true)
                        {
                            if (nv(currentList))
                            {
                                ExportItemAndAttachments(ia, itemName, (double)1, remoteObject, false, Guid.Empty);
                            }
                            else
                            {
                                lm = false;
                                ku = string.Empty;
                                kx = bg.ape();
                                rb();
                                AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                            }
                        }
                        remoteObject = null;
                        if (bqm == false)
                        { mh = ExportResult.CouldntContinue; }
                        else if (bqn == true)
                        { mh = ExportResult.InCompleteByCancellation; }
                        else if (__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() == false)
                        { mh = ExportResult.InCompleteByEvalLimit; }
                        else
                        { mh = ExportResult.Complete; }
                    }
                }
                // PublishProgress runs for every search hit, even when no branch ran.
                PublishProgress();
                TaskRunnerEventSource.ShowServerBusy(false);
                if (mh == ExportResult.Complete || mh == 0)
                {
                    if (failedCount > 0)
                        kx = bg.aep();
                    else if (lm == false)
                        kx = bg.bal();
                    else
                        kx = bg.aeq();
                }
                else if (mh == ExportResult.CouldntContinue)
                    kx = bg.aep();
                else if (mh == ExportResult.InCompleteByEvalLimit)
                    kx = bg.aer();
                else if (mh == ExportResult.InCompleteByCancellation)
                    kx = bg.aes();
                currentStepPercent = 100;
                Lrplb();
                ri();
                rj();
                // Break is returned only for the evaluation limit or cancellation. All other
                // outcomes, and any exception caught below, give None.
                if (mh == ExportResult.InCompleteByEvalLimit || mh == ExportResult.InCompleteByCancellation)
                {
                    return ListExporter.ProcessState.Break;
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.agi(), ex.Message);
            }
            return ListExporter.ProcessState.None;
        }
        /// <summary>
        /// Ends the export: closes the metadata writer, writes pending file lists, disposes the
        /// current list and closes a connection, then downgrades a Complete result when errors were
        /// counted. The first stages and the connection closing have separate try blocks, so a
        /// failure in the first block still lets the connection step run.
        /// </summary>
        internal override void CloseExport()
        {
            try
            {
                // Writer-related state is reset only when a writer exists. With no writer open,
                // the per-list collections keep their values.
                if (MetadataFileWriter != null)
                {
                    bool isClosed = true;
                    try
                    {
                        // The per-list collections are replaced before Close is called, so they
                        // are already empty even if Close throws.
                        writtenFileName = "";
                        li = new List<ListViewInformation>();
                        metadataFileNames = new List<string>();
                        MetadataFileWriter.Close();
                        MetadataFileWriter = null;
                        jk = null;
                        // hx is cleared, disposed and set to null, so a repeated CloseExport call
                        // skips it.
                        if (hx != null)
                        {
                            hx.Clear();
                            hx.Dispose();
                            hx = null;
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failed close is counted in taskErrorCount, which makes the final check
                        // downgrade Complete to Incomplete, and its message is appended to iq
                        // through JoinPath.
                        isClosed = false;
                        iq = JoinPath(iq, bg.bae() + ex.Message);
                        taskErrorCount++;
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.baf(), ex.Message);
                    }
                    finally
                    {
                        // Only after a failed close do rg, XqWYD, ri and rj run again for
                        // currentList. currentList is still set at this point because it is
                        // disposed later in this block.
                        if (isClosed == false)
                        {
                            rg(currentList);
                            XqWYD();
                            ri();
                            rj();
                        }
                    }
                }
                if (ho != null)
                {
                    ExportFileList(hm, hn);
                }
                if (hp != null)
                {
                    pu();
                }
                // currentList is disposed last in this block because the error path above still
                // passes it to rg.
                if (currentList != null)
                {
                    currentList.Dispose();
                    currentList = null;
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bag(), bg.bah(), ex.Message);
            }
            try
            {
                if (useItemLevelSecurity == false || taskMode != bg.atz())
                    hw.ExportItems.CloseConnection();
                else if (useItemLevelSecurity == false || taskMode != bg.aex() || hw.SearchOptions.SearchBy != Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseMode)
                    hw.SearchItems.CloseConnection();
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.bag(), ex.Message);
            }
            // A run that otherwise completed is downgraded to Incomplete when any error was
            // counted in taskErrorCount, such as a failed close here or a failed batch file load.
            if (mh == ExportResult.Complete && taskErrorCount > 0)
                mh = ExportResult.Incomplete;
        }
        /// <summary>
        /// Runs one named task from start to end and maps mh to a RunTaskResult. Any exception is
        /// logged and gives Incomplete, the initial value of runResult.
        /// </summary>
        public RunTaskResult RunTask(string taskName, ref bool isScheduledRun)
        {
            gc = taskName;
            RunTaskResult runResult = RunTaskResult.Incomplete;
            try
            {
                TaskRunnerEventSource.OnTaskRunnerStatusUpdate(bg.bab(), "", "", 0, 0, 0UL, 0UL, 0UL, 0UL, 0UL);
                if (!a.l.dt(gd))
                {
                    a.l.lDpGfZ(gd);
                }
                // hw must be loaded before the steps below, which all read settings from it.
                hw = Pelvera.SPListX.Exporting.Model.TaskSettings.fq(gc, taskMode);
                // Stored credentials are fetched only for scheduled runs whose source site saves
                // credentials. Other runs keep gg and gf as they were.
                if (isScheduledRun == true && hw.SourceSite.SaveCredentials == true)
                {
                    gg = __na963f81adc3205f5338c655e.Qen7jZ.GetProfileCredential(hw.SourceSite.DomainUserName);
                    gf = gg;
                }
                rd();
                // File.Copy is called without overwrite, so an existing destination file in gd
                // makes it throw IOException and the run ends in the catch as Incomplete. The
                // options file is copied only when it exists.
                File.Copy(hw.GetTaskFilePath(), gd + bg.bac());
                if (File.Exists(hw.GetOptionsFilePath()))
                {
                    File.Copy(hw.GetOptionsFilePath(), gd + bg.bad());
                }
                // A limit of zero or less switches truncation off, because iu and iw are true only
                // for positive limits and the truncation helpers check them first. Example:
                // MaxAllowedFileNameLength 0 gives iu false, so file names keep their full length.
                iv = hw.FileOptions.MaxAllowedFileNameLength;
                iu = iv > 0;
                ix = hw.FolderOptions.MaxAllowedFolderNameLength;
                iw = ix > 0;
                beginExport();
                jn.Clear();
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ajx(), mh.ToString());
                // ExportResult.Incomplete, which CloseExport sets when errors were counted,
                // matches no branch here and leaves runResult at Incomplete. An unset mh (0) and
                // CouldntContinue map to Incomplete explicitly.
                if (mh == ExportResult.Complete)
                {
                    runResult = RunTaskResult.Complete;
                }
                else if (mh == ExportResult.CouldntContinue || mh == 0)
                {
                    runResult = RunTaskResult.Incomplete;
                }
                else if (mh == ExportResult.InCompleteByEvalLimit)
                {
                    runResult = RunTaskResult.Evaluation;
                }
                else if (mh == ExportResult.InCompleteByCancellation)
                {
                    runResult = RunTaskResult.Cancelled;
                }
                // After the mapping, progress is set to 100 and the counters are zeroed. When an
                // exception occurs earlier, these resets are skipped.
                ln = true;
                currentStepPercent = 100;
                Lrplb();
                XTG6kZ = 0;
                GfrrfZ = 0;
                E0Sjd = 0;
                h8Yv8 = 0;
                jb = 0;
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ajx(), taskName, ex.Message);
            }
            // The final result is logged on both the normal path and the exception path.
            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ajx(), runResult.ToString());
            return runResult;
        }
        /// <summary>
        /// Requests cancellation by setting kc and calling the event source with false. It returns
        /// false on every path, so the return value never reports whether cancellation took effect.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                kc = true;
                _eventSource.__nb06bdf2b71adef520bb5f375(false);
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message);
            }
            return false;
        }
        /// <summary>
        /// Builds the user name for a connection. The default is bg.ajz() for SharePoint Online
        /// sources; otherwise it is the process's Windows domain and user joined by bg.acq(). A
        /// NetworkCredential with a user name replaces the default.
        /// </summary>
        private string GetCredentialUserName(ICredentials credentials)
        {
            string userName = string.Empty;

            if (hw.SourceSite.Provider == StsProvider.SharePointOnline)
            {
                userName = bg.ajz();
            }
            else
            {
                userName = System.Environment.UserDomainName + bg.acq() + System.Environment.UserName;
            }
            try
            {
                // The cast to NetworkCredential throws InvalidCastException for other ICredentials
                // types. The catch logs it and the default name is returned.
                if (credentials != null)
                {
                    NetworkCredential networkCredential = (NetworkCredential)credentials;
                    // When both domain and user are set, the result is domain + bg.acq() + user,
                    // for example Domain CORP and UserName user1. With no domain, a non-empty user
                    // name is returned as given whether or not it contains bg.aqj(), since both
                    // later branches assign the same value. An empty user name keeps the default.
                    if (!string.IsNullOrEmpty(networkCredential.Domain) && !string.IsNullOrEmpty(networkCredential.UserName))
                        userName = networkCredential.Domain + bg.acq() + networkCredential.UserName;
                    else if (!string.IsNullOrEmpty(networkCredential.UserName) && networkCredential.UserName.Contains(bg.aqj()))
                        userName = networkCredential.UserName;
                    else if (!string.IsNullOrEmpty(networkCredential.UserName))
                        userName = networkCredential.UserName;
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.baa(), ex.Message);
            }
            return userName;
        }
        /// <summary>
        /// Shortens a name to iv characters while keeping its extension. The extension starts at
        /// the last bg.щ() separator and counts toward the limit.
        /// </summary>
        private string TruncateFileName(string fileName)
        {
            string name = fileName;
            string extension = "";
            // IndexOf only tests whether a separator is present; the split uses LastIndexOf, so
            // only the text from the last separator on is kept as the extension.
            if (name.IndexOf(bg.щ()) >= 0)
            {
                extension = name.Substring(name.LastIndexOf(bg.щ()));
                name = name.Substring(0, name.LastIndexOf(bg.щ()));
            }
            // Example: with iv 10 and a 4-character extension, the base may keep 6 characters, so
            // a 12-character base is cut to its first 6 and the extension is added back. If the
            // extension is as long as the limit or longer, maxLength is zero or negative and
            // TruncateName leaves the base unchanged, so the result can exceed iv.
            if (iu == true)
                name = TruncateName(name, iv - extension.Length);
            // The base is trimmed before the extension is added and the result is trimmed again,
            // so the returned name can be shorter than the limit.
            name = name.Trim() + extension;
            return name.Trim();
        }
        /// <summary>
        /// Cuts a folder name to ix characters only when iw is on, then trims it. Unlike file
        /// names, no extension is split off.
        /// </summary>
        private string TruncateFolderName(string folderName)
        {
            string name = folderName;
            if (iw == true)
                name = TruncateName(name, ix);
            return name.Trim();
        }
        /// <summary>
        /// Returns the name unchanged when it fits or when maxLength is zero or negative; otherwise
        /// keeps the first maxLength characters. Example: ReportArchive with maxLength 6 gives
        /// Report.
        /// </summary>
        private string TruncateName(string name, int maxLength)
        {
            if (name.Length <= maxLength || maxLength <= 0)
                return name;
            else return name.Substring(0, maxLength);
        }
        /// <summary>
        /// Loads the batch sheet named in hw.BatchOptions through hw.ExportItems.fk, which fills
        /// mj, and stores a status text in ip. Returns true only when fk succeeds; a false result
        /// or an exception returns false.
        /// </summary>
        private bool LoadBatchFile()
        {
            try
            {
                if (hw.ExportItems.fk(hw.BatchOptions.BatchFileName, hw.BatchOptions.BatchSheetName, out mj) == true)
                {
                    ip = bg.azu();
                    return true;
                }
                else
                {
                    ip = bg.azv();
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.azw(), bg.azx());
                }
            }
            catch (Exception ex)
            {
                // Only an exception counts toward taskErrorCount, which CloseExport can later use
                // to turn a Complete run into Incomplete. A plain false from fk is not counted.
                taskErrorCount++;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.azy(), ex.Message);
                // When the batch file itself is missing, the fixed bg.azz() text is stored instead
                // of the exception message.
                if (!File.Exists(hw.BatchOptions.BatchFileName))
                    ip = bg.azz();
                else
                    ip = ex.Message.Trim();
            }
            return false;
        }
    }
}
