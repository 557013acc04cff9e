/*
 * Exports one list item or library file to local folders, and builds the filter and search text
 * that decide which items and versions are taken. ExportItem creates per-entry working directories
 * under qs and asks ShouldExportList or ExportFolder whether defaults apply. It then fills the
 * shared status fields before calling ExportToFile, hands the entry to QueueTraversalRequest and
 * finally applies retained dates to created folders. ApplyExportRules leaves its result in the
 * shared ListUrl and IsStarted fields, after ExpandMetadataRules has split multi-value metadata
 * rules. BuildSearchQuery calls ResolveSearchService first, because the searchClient, ruleItems,
 * scopeItems and SearchType fields it reads are set there. Every method except IsVersionIncluded
 * catches and logs its own exceptions, so callers get defaults or partial results instead of
 * exceptions.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using RemoteSiteModel;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.Search;
using Pelvera.SharePoint.Remoting.UI;
using FileOptions = Pelvera.SPListX.Exporting.Model.FileOptions;
#endregion

namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        #region Private Methods
        /// <summary>
        /// Returns false only from the parent-folder view check or when QueueTraversalRequest
        /// returns false. It returns true in every other case, including after an exception that
        /// the outer catch has logged. The finally block runs on every path, including the early
        /// return, so folder dates are still applied.
        /// </summary>
        private bool ExportItem(string itemUrl, string folderPath, bool createFolder, double depth, object entry,
           RemoteSiteModel.ListViewInfo parentFolder, ListExporter.ExportState state)
        {
            bool hasError = false;
            bool folderCreated = false, isViewExport = false;
            Guid parentId = parentFolder != null ? parentFolder.GetObjectId() : Guid.Empty;
            ExportBatch item = null;
            DateTime createdDate = DateTime.Now, modifiedDate = DateTime.Now;
            string target = folderPath;
            string itemPath = folderPath, destConvertedUrl = itemUrl, sourceConvertedUrl = itemUrl, itemName;
            DocumentEntry physicalFile = null;
            bool isPhysicalFile = false; bool canDelete = true, canCheckin = true;
            // These shared fields are reset at the start of each call so that values left over
            // from the previous entry do not leak into this one.
            ListUrl = string.Empty; ii = 0; ih = 0; ie = false;
            ViewName = state.text;
            // Culture is refreshed only when permissions are exported. Otherwise it keeps whatever
            // value an earlier call gave it.
            if ((ExportSettings.PermissionOptions.ExportPermission))
                Culture = ExportLicense.GetObjectVersion().GetServerFamily().ToString();
            try
            {
                Task<string> tktask;
                #region Setting Common Values

                // The match is on the exact runtime type, so a subclass of ExportBatch or
                // DocumentEntry matches neither branch. In that case item stays null, and the item
                // member calls further on throw into the outer catch.
                if (typeof(ExportBatch).Equals(entry.GetType()))
                {
                    item = (ExportBatch)entry;
                    // For a list item, the item's own timestamps are kept so the finally block can
                    // apply them to any folder created here. For a file, both timestamps are
                    // simply the time of the call.
                    createdDate = item.GetTimeCreated();
                    modifiedDate = item.GetTimeModified();
                    isViewExport = false;
                    // Only list items read canCheckin and canDelete from their options. Files keep
                    // true for both when these flags reach QueueTraversalRequest.
                    ReadSearchOptions(item, ref canCheckin, ref canDelete);
                    sourceConvertedUrl = item.GetFullUrl();

                    // The interpolation wraps the Guid in braces and the two trims remove them
                    // again, so the folder name is the bare Guid text. The result is qs joined
                    // with the parent list's id.
                    string module = System.IO.Path.Combine(qs, $"{{{item.GetList().GetObjectId()}}}".TrimStart('{').TrimEnd('}'));

                    if (!Directory.Exists(module))
                    {
                        Directory.CreateDirectory(module);
                    }

                    // Items get a two-level folder, qs, then the list id, then the item id, so
                    // items of one list share a parent folder.
                    string item_dir = System.IO.Path.Combine(module, item.GetObjectId().ToString());

                    if (!Directory.Exists(item_dir))
                    {
                        Directory.CreateDirectory(item_dir);
                    }

                    // Both paths point inside this item's own folder, so each exported item gets
                    // its own pair of files from aza and azb.
                    ExportConfig.GetWeb().RequestManager.__nbe5f58fa06ddc8c1d4c1c3b6().k05MS(Path.Combine(item_dir, a.ExportStrings.aza()));
                    ExportConfig.GetWeb().RequestManager.__nbe5f58fa06ddc8c1d4c1c3b6().__nab892a723897526f44f794c7(Path.Combine(item_dir, a.ExportStrings.azb()));
                }
                else if (typeof(DocumentEntry).Equals(entry.GetType()))
                {
                    physicalFile = (DocumentEntry)entry;
                    // From here on, item refers to the file's RootFolder, so later calls on item
                    // (GetFullUrl, BYp5WZ, GetObjectId, GetList) act on that folder. Only
                    // sourceConvertedUrl and itemName come from the file itself.
                    item = physicalFile.RootFolder();
                    createdDate = DateTime.Now;
                    modifiedDate = DateTime.Now;
                    // A file counts as a view export when the metadata type is View. It also
                    // counts when physical files are exported without a metadata file and the view
                    // option is anything but NoExport.
                    isViewExport = ExportSettings.Metadata.MetadataType == MetadataOptions.ExportMetadataType.View || (ExportSettings.FileOptions.ExportPhysicalFile && !ExportSettings.Metadata.CreateMetadataFile && ExportSettings.ViewOptions.ViewOptionType != ViewOptions.ExportViewType.NoExport);
                    isPhysicalFile = true;
                    sourceConvertedUrl = physicalFile.GetFullUrl();

                    // Files get a single folder keyed by the file's own id directly under qs,
                    // unlike the list-then-item layout used for list items.
                    string library = System.IO.Path.Combine(qs, $"{{{physicalFile.GetObjectId()}}}".TrimStart('{').TrimEnd('}'));

                    if (!Directory.Exists(library))
                    {
                        Directory.CreateDirectory(library);
                    }

                    ExportConfig.GetWeb().RequestManager.__nbe5f58fa06ddc8c1d4c1c3b6().k05MS(Path.Combine(library, a.ExportStrings.aza()));
                    ExportConfig.GetWeb().RequestManager.__nbe5f58fa06ddc8c1d4c1c3b6().__nab892a723897526f44f794c7(Path.Combine(library, a.ExportStrings.azb()));
                }

                #endregion

                // UseDefaults is worked out only when ConditionText is empty. A non-empty
                // ConditionText forces it to false, which sends the entry into the error branch
                // further down.
                if (string.IsNullOrEmpty(ConditionText))
                {
                    if (isPhysicalFile)
                    {
                        UseDefaults = ShouldExportList(physicalFile);
                    }
                    else
                    {
                        UseDefaults = ExportFolder(item, folderPath, 1, parentId);
                    }
                }
                else
                {
                    UseDefaults = false;
                }

                destConvertedUrl = itemUrl;

                // Only one trailing separator is cut off. With separator S, an itemUrl of "aSbS"
                // becomes "aSb", and a list item's name is then "b", the text after the last
                // remaining S.
                if (destConvertedUrl.EndsWith(a.ExportStrings.ј()))
                {
                    destConvertedUrl = destConvertedUrl.Substring(0, destConvertedUrl.LastIndexOf(a.ExportStrings.ј()));
                }

                if (isPhysicalFile)
                {
                    itemName = physicalFile.BYp5WZ();
                }
                else
                {
                    itemName = destConvertedUrl.Substring(destConvertedUrl.LastIndexOf(a.ExportStrings.ј()) + 1);
                }
                // The name is sanitized before it is trimmed. If the result is empty, itemPath
                // stays equal to folderPath even when createFolder is set.
                itemName = SanitizeFileName2(itemName);
                itemName = TrimValue(itemName);
                itemPath = folderPath;
                if (createFolder && itemName.Length > 0)
                {
                    itemPath = Path.Combine(itemPath, itemName);
                }

                target = itemPath;
                // These shared status fields are filled for this entry, and the counters and
                // responses are reset (OOkLy 1, ResultNumber 0, empty texts), before ExportToFile
                // is called. ListRootUrl is the source URL with one separator added to the end.
                hh = a.ExportStrings.azc();
                searchStatus = a.ExportStrings.azd();
                hj = item.GetFullUrl();
                ListRootUrl = sourceConvertedUrl + a.ExportStrings.ј();
                hk = itemPath;
                hv = item.BYp5WZ();
                yNelrZ = item.GetObjectId().ToString();
                OOkLy = 1;
                ResultNumber = 0;
                ResultRemarks = "";
                hm = "";
                lastResponse = "";
                hs = a.ExportStrings.Ь();
                ht = a.ExportStrings.Ь();
                hq = DateTime.Now;
                // ClearPathFields runs before ExportToFile, so ExportToFile does not see path
                // values left by an earlier entry.
                ClearPathFields();
                ExportToFile();

                tktask = null;

                try
                {
                    hasError = false;

                    // Folder and metadata handling runs only when one of the two folder-structure
                    // options is set. Otherwise target and hk simply fall back to folderPath.
                    if (ExportSettings.FolderOptions.ImportTopLevelOnly || ExportSettings.FolderOptions.ImportWithFolderStructure)
                    {
                        if (!isPhysicalFile)
                        {
                            #region Store Folder meatdata
                            // Metadata for list items is written when empty-item top-level folders
                            // are wanted or physical files are not exported. Files never take this
                            // step.
                            if (ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems || !ExportSettings.FileOptions.ExportPhysicalFile)
                            {
                                ExportItemMetadata(item, target, sourceConvertedUrl, parentId);
                            }
                            #endregion
                        }

                        // Entries whose GetList type code is 108 always take the else branch, even
                        // when UseDefaults is true.
                        if (UseDefaults && item.GetList().GetListTemplateId() != 108)
                        {
                            // List items reach this ExportItem overload only when empty-item
                            // top-level folders are enabled. Files call it whatever that option is
                            // set to.
                            if (ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                            {
                                ExportItem(item, isPhysicalFile, createFolder, target, itemName, state, ref folderCreated);
                            }
                            else
                            {
                                if (isPhysicalFile)
                                {
                                    ExportItem(item, isPhysicalFile, createFolder, target, itemName, state, ref folderCreated);
                                }
                            }

                            // A parent folder whose GetViewFieldsXml returns true stops a non-view
                            // export here. A warning naming the parent is logged, no traversal is
                            // queued, and the method returns false.
                            if (parentFolder != null && parentFolder.GetViewFieldsXml() && !isViewExport)
                            {
                                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.aze(), a.ExportStrings.acg(), string.Format(a.ExportStrings.azf(), parentFolder.BYp5WZ()));
                                return false;
                            }
                            // EnsureFolder can change both target and folderCreated through ref.
                            // The finally block relies on those updated values when it applies
                            // folder dates.
                            EnsureFolder(isViewExport, parentFolder, ref target, state, ref folderCreated);
                        }
                        else
                        {
                            // hk is trimmed to the part before its last ι separator just for the
                            // RemoveItemRow call, then restored. If hk has no such separator,
                            // Substring receives -1 and throws, and the inner catch logs the
                            // exception.
                            if (item.GetList().GetListTemplateId() == 108)
                            {
                                var previousLocation = hk;
                                hk = hk.Substring(0, hk.LastIndexOf(a.ExportStrings.ι()));
                                RemoveItemRow(item.GetList().GetFullUrl());
                                hk = previousLocation;
                            }

                            #region Update Error Status
                            if (!string.IsNullOrEmpty(ConditionText))
                            {
                                // A failed condition is recorded as ResultNumber -4, with
                                // ConditionText appended to the remarks. hasError is set to true
                                // and later passed on to QueueTraversalRequest.
                                hasError = true;
                                lastResponse = a.ExportStrings.azg();
                                ResultRemarks = AppendPathSegment(a.ExportStrings.azh(), ConditionText);
                                ResultNumber = -4;
                                hz = a.ExportStrings.azi() + item.GetList().GetFullUrl() + a.ExportStrings.azj();
                                io = 0;
                            }

                            // lastResponse is still empty only when no condition error was
                            // recorded above. In that case the entry is either packaged or marked
                            // as done with hk cleared.
                            if (string.IsNullOrEmpty(lastResponse))
                            {
                                #region Create packaging
                                // Packaging needs both packaging switches and a FolderPath that
                                // begins with azk, compared without regard to case. The entry is
                                // then recorded with OOkLy 0 and zero counts through
                                // AddOrUpdateItem.
                                if (ExportSettings.CompressionSettings.EnablePackaging && ExportSettings.CompressionSettings.EnableDocumentSetPackaging && FolderPath.StartsWith(a.ExportStrings.azk(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    OOkLy = 0;
                                    lastResponse = a.ExportStrings.ω();
                                    AddOrUpdateItem(item.GetFullUrl(), hk, 0, 0, 0, 0);
                                }
                                #endregion
                                else
                                {
                                    ResultNumber = 0;
                                    hk = "";
                                    lastResponse = a.ExportStrings.azl();
                                }
                            }
                            #endregion
                        }
                    }
                    else
                    {
                        target = folderPath;
                        hk = folderPath;
                    }
                }
                catch (Exception ex)
                {
                    // Errors here are only logged. Execution continues to QueueTraversalRequest
                    // with whatever hasError and target values were set before the failure.
                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.azm(), a.ExportStrings.azn(), ex.Message);
                }
                finally
                {
                    if (tktask != null && tktask.Status == TaskStatus.RanToCompletion)
                    {
                        tktask.Dispose();
                        tktask = null;
                    }
                }

                // The entry is queued together with its error flag, the check-in and delete
                // permissions, and the source and destination locations. A false result from the
                // queue ends the method with false.
                if (!QueueTraversalRequest(item, hasError, canDelete, canCheckin, sourceConvertedUrl, target, destConvertedUrl, parentFolder, depth, state))
                    return false;
            }
            catch (System.Exception ex)
            {
                // Any failure outside the inner block is logged with the web URL, destination URL
                // and target, and the method still returns true.
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.azo(), ex.Message, ExportConfig.GetWeb().GetObjectUrl(), destConvertedUrl, target);
            }
            finally
            {
                try
                {
                    // Dates are applied only to a folder created during this call, and only when
                    // empty-item top-level folders are enabled or __n44743630dc4ac83e8f128480 does
                    // not return 1.
                    if (folderCreated)
                    {
                        if (ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems || ExportConfig.__n44743630dc4ac83e8f128480() != 1)
                        {
                            if (ExportSettings.FileOptions.RetainCreatedDate)
                            {
                                a.DirectoryHelper.vs(target, createdDate);
                            }

                            if (ExportSettings.FileOptions.RetainModifiedDate)
                            {
                                a.DirectoryHelper.vt(target, modifiedDate);
                            }
                        }
                    }

                    // Each VersionHistory key is passed the same way target is. Value[0] is used
                    // under RetainCreatedDate and Value[1] under RetainModifiedDate, so each list
                    // needs two entries when both options are set. The dictionary is then replaced
                    // so the same entries are not applied again on the next call.
                    if (!ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems && VersionHistory != null && VersionHistory.Count() > 0)
                    {
                        foreach (var folderDates in VersionHistory)
                        {
                            if (ExportSettings.FileOptions.RetainCreatedDate)
                            {
                                a.DirectoryHelper.vs(folderDates.Key, folderDates.Value[0]);
                            }

                            if (ExportSettings.FileOptions.RetainModifiedDate)
                            {
                                a.DirectoryHelper.vt(folderDates.Key, folderDates.Value[1]);
                            }
                        }

                        VersionHistory = new Dictionary<string, List<DateTime>>();
                    }
                }
                catch (System.Exception ex)
                {
                    // A failure while applying dates is logged on its own, so it cannot replace
                    // the method's return value.
                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.azp(), ex.Message, ExportConfig.GetWeb().GetObjectUrl(), destConvertedUrl, target);
                }
            }
            return true;
        }

        /// <summary>
        /// Builds the item or folder filter text in ListUrl from the given rules. Advanced filters
        /// whose query contains ays, ayt or ayu are built through NameNormalizer. Every other case
        /// starts from the stored filter query and replaces rule names with column internal names
        /// or rule values. Failures are logged, and ListUrl keeps whatever value it had reached.
        /// </summary>
        private void ApplyExportRules(List<ExportRules> rules, string query, bool isFolder)
        {
            try
            {
                if (!ExportSettings.isBasicFilterType)
                {
                    if (query.Contains(a.ExportStrings.ays()) || query.Contains(a.ExportStrings.ayt()) ||
                        query.Contains(a.ExportStrings.ayu()))
                    {
                        char[] charArray = new char[] { ')', '(', ' ' };
                        c.qrUBcZ condition = null;
                        c.w folderConditionValue = null;
                        int orCount = 0;
                        // Multi-value metadata rules are expanded first, so each single value
                        // counts as a separate rule in the grouping below.
                        rules = ExpandMetadataRules(rules);

                        foreach (var rule in rules)
                        {
                            if (rule.DisplayRule.Contains(a.ExportStrings.akm()) == true)
                            {
                                orCount++;
                            }
                        }

                        // With two or more rules containing akm, no rule-based text is built.
                        // ListUrl becomes the fixed ayv text for folders or ayw for items, and
                        // IsStarted is set. A single such rule continues normally.
                        if (orCount > 1)
                        {
                            IsStarted = true;
                            if (isFolder)
                            {
                                ListUrl = a.ExportStrings.ayv();
                            }
                            else
                            {
                                ListUrl = a.ExportStrings.ayw();
                            }

                            return;
                        }

                        // The query is split into segments, and the rules are walked in order
                        // while i tracks the current segment. A rule whose InternalRule, with
                        // trailing brackets and spaces trimmed, is not found in segment i closes
                        // the current group and starts group i+1. If there are more groups than
                        // segments, indexing throws into the outer catch.
                        if (query.Contains(c.NameNormalizer.sg(query)))
                        {
                            string[] queryString = query.Split(c.NameNormalizer.buUAz(), StringSplitOptions.RemoveEmptyEntries);
                            int i = 0;
                            ge = new List<c.w>();
                            foreach (var rule in rules)
                            {
                                if (queryString[i].Contains(rule.InternalRule.TrimEnd(charArray)))
                                {
                                    c.NameNormalizer.sl(rule, ref condition, ref folderConditionValue, ref ListUrl, listColumns, ref IsStarted);
                                }
                                else
                                {
                                    // i moves forward by only one segment per new group, even if
                                    // the rule is missing from later segments too. If the very
                                    // first rule misses segment 0, the group closed here is empty,
                                    // so null is added to ge.
                                    i++;
                                    // When a group ends, the folder condition wins over the plain
                                    // condition if both are set. Each closed group is added to ge.
                                    if (folderConditionValue != null)
                                    {
                                        ge.Add(folderConditionValue);
                                    }
                                    else
                                    {
                                        ge.Add(condition);
                                    }
                                    condition = null;
                                    folderConditionValue = null;
                                    c.NameNormalizer.sl(rule, ref condition, ref folderConditionValue, ref ListUrl, listColumns, ref IsStarted);
                                }
                            }

                            // After the loop, a trailing plain condition is added only when ge
                            // already has more than one entry. With two groups, ge holds group 0
                            // and the last condition stays in condition, so the two are joined in
                            // the else branch below. With three groups, all three go into ge and
                            // the loop below combines them.
                            if (folderConditionValue != null)
                            {
                                ge.Add(folderConditionValue);
                            }
                            else if (ge.Count > 1 && condition != null)
                            {
                                ge.Add(condition);
                            }

                            // All collected conditions are combined in order. Whether they are
                            // joined with tt or ts depends on whether TrimmedMatch equals aga.
                            if (ge.Count > 1)
                            {
                                folderConditionValue = ge[0];
                                for (int k = 1; k < ge.Count; k++)
                                {
                                    if (string.Equals(c.NameNormalizer.TrimmedMatch, a.ExportStrings.aga()))
                                    {
                                        folderConditionValue = c.w.tt(folderConditionValue, ge[k]);
                                    }
                                    else
                                    {
                                        folderConditionValue = c.w.ts(folderConditionValue, ge[k]);
                                    }
                                }
                                // The combined condition's ToCaml text is wrapped between akk and
                                // akl to form ListUrl.
                                ListUrl = a.ExportStrings.akk() + folderConditionValue.ToCaml() + a.ExportStrings.akl();
                            }
                            else
                            {
                                // Here ge holds at most one entry, and it is paired with the
                                // trailing condition through uo or JoinOr, following the same
                                // TrimmedMatch test. If ge is empty, First throws and the outer
                                // catch logs the exception.
                                if (string.Equals(c.NameNormalizer.TrimmedMatch, a.ExportStrings.aga()))
                                {
                                    folderConditionValue = c.aa.uo(new c.w[] { ge.First(), condition });
                                }
                                else
                                {
                                    folderConditionValue = c.aa.JoinOr(new c.w[] { ge.First(), condition });
                                }
                                ListUrl = a.ExportStrings.akk() + folderConditionValue.ToCaml() + a.ExportStrings.akl();
                                // Both locals are cleared after use, although neither is read
                                // again before the method returns.
                                folderConditionValue = null;
                                condition = null;
                            }
                            return;
                        }
                        else
                        {
                            // Without the sg marker, NameNormalizer.st builds ListUrl from the
                            // whole rule list in one step. ge is emptied so that no groups from an
                            // earlier call remain.
                            ge = new List<c.w>();
                            c.NameNormalizer.st(rules, ref ListUrl, listColumns, ref IsStarted);
                            return;
                        }
                    }
                }

                // This path is reached for basic filters and for advanced queries that contain
                // none of the three markers. It copies the stored folder or item query, chosen by
                // isFolder.
                if (isFolder)
                {
                    ListUrl = ExportSettings.FolderRuleSettings.FolderFilterQuery;
                }
                else
                {
                    ListUrl = ExportSettings.ItemRuleSettings.ItemFilterQuery;
                }

                // ayx and bxk take priority and are both replaced with aok. Only when neither is
                // present, and ajh is, are aht and ahz replaced with ahy and ayy. The two branches
                // do this in opposite order.
                if (ListUrl.Contains(a.ExportStrings.ayx()) || ListUrl.Contains(a.ExportStrings.bxk()))
                {
                    ListUrl = ListUrl.Replace(a.ExportStrings.ayx(), a.ExportStrings.aok()).Replace(a.ExportStrings.bxk(), a.ExportStrings.aok());
                }
                else
                {
                    if (ListUrl.Contains(a.ExportStrings.ajh()) && ListUrl.Contains(a.ExportStrings.aht()))
                    {
                        ListUrl = ListUrl.Replace(a.ExportStrings.aht(), a.ExportStrings.ahy()).Replace(a.ExportStrings.ahz(), a.ExportStrings.ayy());
                    }
                    else if (ListUrl.Contains(a.ExportStrings.ajh()) && ListUrl.Contains(a.ExportStrings.ahz()))
                    {
                        ListUrl = ListUrl.Replace(a.ExportStrings.ahz(), a.ExportStrings.ayy()).Replace(a.ExportStrings.aht(), a.ExportStrings.ahy());
                    }
                }

                foreach (var rule in rules)
                {
                    string queryName = string.Empty, valueToreplace = string.Empty;
                    // sp splits the rule's display text into a name and a value through ref
                    // arguments.
                    c.NameNormalizer.sp(rule.DisplayRule, ref queryName, ref valueToreplace);
                    // Cast throws if any element of listColumns is not a FieldMapping. When several
                    // mappings match, only the first is used.
                    var provPropQuery = listColumns.Cast<FieldMapping>().Where(mapping => mapping.d9C62wZ().Equals(queryName));
                    if (provPropQuery.Count() > 0)
                    {
                        if (string.Equals(provPropQuery.FirstOrDefault().GetInternalName(), a.ExportStrings.ajr(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            ListUrl = ListUrl.Replace(a.ExportStrings.ajh(), provPropQuery.FirstOrDefault().GetInternalName());
                        }
                        else
                        {
                            // string.Replace changes every occurrence of queryName, not only the
                            // one that belongs to this rule. An empty queryName makes Replace
                            // throw an ArgumentException, which the outer catch logs.
                            ListUrl = ListUrl.Replace(queryName, provPropQuery.FirstOrDefault().GetInternalName());
                        }
                    }
                    else
                    {
                        // With no matching column, the rule's own value replaces the name. If that
                        // value equals ajr, ignoring case, it replaces ajh instead.
                        if (string.Equals(valueToreplace, a.ExportStrings.ajr(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            ListUrl = ListUrl.Replace(a.ExportStrings.ajh(), valueToreplace);
                        }
                        else
                        {
                            ListUrl = ListUrl.Replace(queryName, valueToreplace);
                        }
                    }
                    // The first rule containing akm sets IsStarted and stops the loop, so the
                    // rules after it are not substituted.
                    if (rule.DisplayRule.Contains(a.ExportStrings.akm()) == true)
                    {
                        IsStarted = true;
                        break;
                    }
                }
            }
            catch (System.Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.ayz(), ex.Message);
            }
        }

        /// <summary>
        /// Returns a new list in which each qualifying multi-value metadata rule is replaced by one
        /// rule per value, while every other rule is copied unchanged. A rule qualifies when its
        /// SubRules type is one of the seven listed and its Value contains ayo. On an exception,
        /// the rules collected so far are returned, and the rest of the input is dropped.
        /// </summary>
        private List<ExportRules> ExpandMetadataRules(List<ExportRules> rules)
        {
            List<ExportRules> metadataRules = new List<ExportRules>();
            try
            {
                foreach (var rule in rules)
                {
                    if (rule.SubRules != null)
                    {
                        string type = rule.SubRules.Type;
                        if (type == a.ExportStrings.aca() ||
                            type == a.ExportStrings.ayk() ||
                            type == a.ExportStrings.ayl() ||
                            type == a.ExportStrings.aym() ||
                            type == a.ExportStrings.ayn() ||
                            type == a.ExportStrings.aie() ||
                            type == a.ExportStrings.abz())
                        {
                            if (rule.SubRules.Value.Contains(a.ExportStrings.ayo()))
                            {
                                // Splitting skips empty pieces through the IsNullOrEmpty check. A
                                // Value of "x;y;" splits into "x", "y" and "", which yields two
                                // rules, with count 1 for x and 2 for y.
                                var multiTextArray = rule.SubRules.Value.Split(';');
                                int count = 0;
                                // agn must be present in DisplayRule, because IndexOf returns -1
                                // otherwise and Substring(0, -1) throws into the catch. eval is
                                // the text in front of agn.
                                var indexOfAnd = rule.DisplayRule.IndexOf(a.ExportStrings.agn());
                                var eval = rule.DisplayRule.Substring(0, indexOfAnd);
                                // IndexOf plus one keeps the text up to and including the first
                                // character of ago. If ago is missing, the sum is 0 and
                                // propertyName is empty.
                                var propertyName = rule.DisplayRule.Substring(0, rule.DisplayRule.IndexOf(a.ExportStrings.ago()) + 1);
                                foreach (var multiTextSingeValue in multiTextArray)
                                {
                                    if (!string.IsNullOrEmpty(multiTextSingeValue))
                                    {
                                        count++;
                                        var displayRule = propertyName + a.ExportStrings.agf() + rule.SubRules.Operator + a.ExportStrings.ayp() + multiTextSingeValue + a.ExportStrings.ahe();
                                        // From the second value on, ayq is put in front of the
                                        // display rule, but only when nothing comes before agn in
                                        // the original rule.
                                        if (count > 1 && string.IsNullOrEmpty(eval))
                                            displayRule = a.ExportStrings.ayq() + displayRule;
                                        var innerrule = new ExportRules(displayRule, "");
                                        // The new sub-rule copies the names, operator and type of
                                        // the original, carries this single value, and uses Ι as
                                        // its last argument.
                                        innerrule.SubRules = new MetadataSubRules(rule.SubRules.DisplayName,
                                                                               rule.SubRules.InternalName,
                                                                               rule.SubRules.Operator,
                                                                               multiTextSingeValue,
                                                                               rule.SubRules.Type,
                                                                               a.ExportStrings.Ι());
                                        metadataRules.Add(innerrule);
                                    }
                                }
                            }
                            else
                            {
                                metadataRules.Add(rule);
                            }
                        }
                        else
                        {
                            metadataRules.Add(rule);
                        }
                    }
                    else
                        metadataRules.Add(rule);
                }
            }
            catch (System.Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ν(), a.ExportStrings.ayr(), ex.Message);
            }
            return metadataRules;
        }
        /// <summary>
        /// Shifts the date back by the minute offset from ExportConfig.b3xyB() and keeps only the
        /// date part. For example, 01:30 with an offset of 120 minutes falls on the previous day,
        /// so that day's date is returned. If AddMinutes goes past the DateTime range, the method
        /// logs the exception and returns DateTime.MinValue.
        /// </summary>
        private DateTime ToServerDate(DateTime dateTime)
        {
            DateTime cd = DateTime.MinValue; ;

            try
            {
                cd = dateTime.AddMinutes(-ExportConfig.b3xyB());
                cd = cd.Date;
            }
            catch (System.Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ν(), a.ExportStrings.ayj(), ex.Message);
                return DateTime.MinValue;
            }
            return cd;
        }

        /// <summary>
        /// Decides whether a file version is exported. When the ayh or ayi filter is active,
        /// versions dated on or before EndTime are excluded if ListTitle, parsed as a version, is
        /// at least the version's number. include is never cleared in the shown code, so only the
        /// version type decides after that check.
        /// </summary>
        internal bool IsVersionIncluded(int index, Version version, DateTime versionDate)
        {
            bool include = true;
            if (ItemFilter.Contains(a.ExportStrings.ayh()) || ItemFilter.Contains(a.ExportStrings.ayi()))
            {
                Version currentBatch;
                // A ListTitle that does not parse as a version counts as 0.0.
                if (!Version.TryParse(ListTitle, out currentBatch))
                {
                    currentBatch = new Version(0, 0);
                }
                // A comparison result of zero or below means the version is dated on or before
                // EndTime. Only such versions are checked against the parsed ListTitle. For
                // example, with ListTitle "3.0", an earlier-dated version 2.5 is excluded.
                var comparisonValue = DateTime.Compare(versionDate, EndTime);
                if (comparisonValue < 0 || comparisonValue == 0)
                {
                    if (currentBatch >= version)
                    {
                        return false;
                    }
                }
            }

            if (include && ExportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.AllVersions)
            {
                return true;
            }
            else if (include && ExportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.SpecificVersions)
            {
                // The range is inclusive at both ends. Its start and end values are turned into
                // text and parsed with VersionLabelValue.ParseLabel, so a version equal to either
                // bound is exported.
                return (version >= VersionLabelValue.ParseLabel(ExportSettings.FileOptions.VersionStartRange.ToString()) && version <= VersionLabelValue.ParseLabel(ExportSettings.FileOptions.VersionEndRange.ToString()));
            }
            else if (include && ExportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.SpecificDateVersions)
            {
                // The time of day is dropped from versionDate, and the bounds pass through
                // ToServerDate. Without an end date only the lower bound applies, so every version
                // from the start date on is exported.
                if (ExportSettings.FileOptions.ExportVersionWithEndDate)
                {
                    var fromDate = ToServerDate(ExportSettings.FileOptions.VersionEndDate);
                    return versionDate.Date >= ToServerDate(ExportSettings.FileOptions.VersionStartDate) && versionDate.Date <= ToServerDate(ExportSettings.FileOptions.VersionEndDate);
                }
                return versionDate.Date >= ToServerDate(ExportSettings.FileOptions.VersionStartDate);
            }
            else if (include && ExportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.MajorVersions)
            {
                // Major means a minor number of 0, so 2.0 is exported and 2.1 is not.
                // MinorVersions below is the exact opposite.
                return version.Minor == 0;
            }
            else if (include && ExportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.MinorVersions)
            {
                return version.Minor != 0;
            }
            else if (include && ExportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LatestVersion)
            {
                return true;
            }

            // Any version type not listed above excludes the version.
            return false;
        }

        /// <summary>
        /// Returns today's date unless ItemAltFilter contains aoz and a date can be parsed from it.
        /// A parse or substring failure is logged, and the method still returns today.
        /// </summary>
        private DateTime ParseSnapshotDate()
        {
            DateTime snapshotDate;
            snapshotDate = DateTime.Today;
            CultureInfo culture = CultureInfo.InvariantCulture;

            try

            {
                if (ItemAltFilter.Contains(a.ExportStrings.aoz()))

                {
                    //Fetching the date string between the '#' markers and then parsing the date
                    string dateText = ItemAltFilter.Substring(ItemAltFilter.IndexOf('#') + 1);

                    // Everything after the first '#' is kept, then cut at its last '#'. For
                    // "p#text#q" this leaves "text". If there is only one '#', LastIndexOf returns
                    // -1 and Substring throws into the catch.
                    dateText = dateText.Substring(0, dateText.LastIndexOf('#'));

                    // The invariant culture fixes the expected date format, and AdjustToUniversal
                    // converts a text that carries a time zone to UTC.
                    snapshotDate = DateTime.Parse(dateText, culture, DateTimeStyles.AdjustToUniversal);
                    System.TimeZoneInfo.ConvertTimeToUtc(snapshotDate);
                }
            }
            //catching the exception that occurs in this block
            catch (Exception ex)

            {
                //writing the exception to log file
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ν(), a.ExportStrings.ayg(), ex.Message);
            }
            //Return the result
            return snapshotDate;
        }

        #region Search Service
        /// <summary>
        /// Numbers the distinct inner texts of the mapping's first XML child in document order,
        /// starting from "0", and returns the text stored under key. Repeated texts are skipped
        /// without using up a number, so A, B, A, C becomes 0:A, 1:B, 2:C. A missing key returns
        /// null through TryGetValue. An exception returns the initial empty string.
        /// </summary>
        string GetXmlValueByIndex(FieldMapping mapping, string key)
        {
            Dictionary<string, string> dic = new Dictionary<string, string>();
            var siteCollectionList = String.Empty;

            try
            {
                var query = mapping.Vkdgi().FirstChild;

                int i = 0;
                foreach (XmlNode childNode in query.ChildNodes)
                {
                    if (!dic.ContainsValue(childNode.InnerText))
                    {
                        dic.Add(i.ToString(), childNode.InnerText);
                        i++;
                    }
                }
                dic.TryGetValue(key, out siteCollectionList);
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(),
                    a.ExportStrings.ayf(), ex.Message);
            }
            return siteCollectionList;
        }

        /// <summary>
        /// Creates a new remoting request manager on every call and connects to siteUrl. It records
        /// the client, search context, service type, rules and scopes in shared fields. The
        /// SearchType field is returned, so when nothing is resolved, for example because the
        /// connection fails, the previous value is returned unchanged.
        /// </summary>
        SearchServiceType ResolveSearchService(string siteUrl)
        {
            try
            {
                requestManager = new ExportRequests.RequestManager(qu,
                    rb(), qw, ExportSettings.SourceSite.Provider, OVau3Z);
                requestManager.SetConnectionType(ConnectionType.REMOTING);
                var mes = string.Empty;
                searchClient = requestManager.ConnectToWeb(siteUrl,
                    ref mes);


                if (searchClient != null)
                {
                    // Only servers from SP_2007 upward get a search context. Older families other
                    // than NONE leave every search field untouched.
                    if (searchClient.GetObjectVersion().GetServerFamily() >= SPVersionFamily.SP_2007)
                    {
                        clientContext = searchClient.GetSearchService();
                        if ((clientContext != null))
                        {
                            // The checks below read the service type again instead of keeping the
                            // first result. They therefore see the effect of passing Keyword to
                            // __n5422ed33649095f0bd723e37 when Query was both reported and
                            // requested.
                            if (clientContext.__ne4e49f9f48beede450bd055a() == SearchServiceType.Query && ExportSettings.SearchRuleSettings.SearchType == SearchMethod.Query)
                            {
                                clientContext.__n5422ed33649095f0bd723e37(SearchServiceType.Keyword);
                            }

                            if (clientContext.__ne4e49f9f48beede450bd055a() == SearchServiceType.Query)
                            {
                                SearchType = SearchServiceType.Query;
                                ruleItems = clientContext.__n7ed5691269936f9d224384a6();
                                scopeItems = clientContext.GetScopes();
                            }
                            else if (clientContext.__ne4e49f9f48beede450bd055a() == SearchServiceType.Search)
                            {
                                SearchType = SearchServiceType.Search;
                            }
                            else if (clientContext.__ne4e49f9f48beede450bd055a() == SearchServiceType.Keyword)
                            {
                                SearchType = SearchServiceType.Keyword;
                                // Failures while loading rules and scopes in keyword mode are
                                // ignored. SearchType stays Keyword, and ruleItems and scopeItems
                                // keep any earlier values.
                                try
                                {
                                    ruleItems = clientContext.__n7ed5691269936f9d224384a6();
                                    scopeItems = clientContext.GetScopes();

                                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ach(), a.ExportStrings.ayb(), scopeItems.__nf39aa3e85a3b7f8f08a00fcd().ToString(), ruleItems.__nf39aa3e85a3b7f8f08a00fcd().ToString());
                                }
                                catch (Exception)
                                {

                                }

                            }
                            else
                            {
                                // For any other service type, SearchType is not changed, and the
                                // service's error message is stored in responseText.
                                responseText = clientContext.ServiceErrorMessage;
                            }
                        }
                    }
                    else if (searchClient.GetObjectVersion().GetServerFamily() == SPVersionFamily.NONE)
                    {
                        // A server family of NONE is recorded as ResultNumber -900, with fixed
                        // response and remark texts.
                        ResultNumber = -900;
                        lastResponse = a.ExportStrings.ayc();
                        ResultRemarks = a.ExportStrings.ayd();
                    }
                }
            }
            catch (Exception ex)
            {
                // A connection failure is recorded as ResultNumber -500, with the exception
                // message as the remark, and is also logged.
                ResultRemarks = ex.Message;
                ResultNumber = -500;
                responseText = a.ExportStrings.aye();
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ach(), a.ExportStrings.ayb(), ex.Message);
            }
            return SearchType;
        }

        /// <summary>
        /// Builds search query text into a fresh queryBuilder, after ResolveSearchService has set
        /// up the client. If the connection failed, searchClient is null and the version check
        /// throws into the catch, which leaves the builder empty.
        /// </summary>
        void BuildSearchQuery(SearchRules rules, string siteUrl)
        {
            try
            {
                queryBuilder = new StringBuilder();
                SearchServiceType searchType = ResolveSearchService(siteUrl);
                scopeUrl = siteUrl;
                // Servers up to SP_2010 pick a builder by search type and use the web URL reported
                // by the client. Newer servers always use __n618e39e3415f0a516f85d333 with
                // siteUrl, whatever the service type.
                if (searchClient.GetObjectVersion().GetServerFamily() <= SPVersionFamily.SP_2010)
                {
                    rules.WebUrl = searchClient.GetObjectUrl();

                    if (searchType == SearchServiceType.Query)
                    {
                        queryBuilder.Append(DestinationTrees.UFHjgZ.__n03907e2e682faa1a98fe681b(rules,
                       ruleItems, scopeItems, ref responseText, ExportSettings.SearchRuleSettings.PropertyCollection));
                    }
                    else if (searchType == SearchServiceType.Search)
                    {
                        // BuildKeywordQuery replaces queryBuilder with a new builder, so any text
                        // appended before it would be lost.
                        BuildKeywordQuery(rules);
                    }
                    else if (searchType == SearchServiceType.Keyword)
                    {
                        queryBuilder.Append(DestinationTrees.UFHjgZ.JGBmp(rules,
                        ruleItems, scopeItems, ref responseText, ref sortExpression, ExportSettings.SearchRuleSettings.PropertyCollection));
                    }
                }
                else
                {
                    rules.WebUrl = siteUrl;
                    queryBuilder.Append(DestinationTrees.UFHjgZ.__n618e39e3415f0a516f85d333(rules,
                        ruleItems, scopeItems, ref responseText, ref sortExpression, ExportSettings.SearchRuleSettings.PropertyCollection));
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ach(),
                    a.ExportStrings.aya(), ex.Message);
            }
        }

        /// <summary>
        /// Appends each non-empty keyword field, followed by agf, in a fixed order: all, any, exact
        /// phrase, none. With AllKeywords "x" and ExactPhrase "y" the result is "x", agf, "y", agf.
        /// When KeywordSearch is false the builder stays empty.
        /// </summary>
        void BuildKeywordQuery(SearchRules rules)
        {
            queryBuilder = new StringBuilder();
            try
            {
                if (rules.KeywordSearch)
                {
                    if (!string.IsNullOrEmpty(rules.AllKeywords))
                    {
                        queryBuilder.Append($"{rules.AllKeywords}" + a.ExportStrings.agf());
                    }
                    if (!string.IsNullOrEmpty(rules.AnyKeyword))
                    {
                        queryBuilder.Append($"{rules.AnyKeyword}" + a.ExportStrings.agf());
                    }
                    if (!string.IsNullOrEmpty(rules.ExactPhrase))
                    {
                        queryBuilder.Append($"{rules.ExactPhrase}" + a.ExportStrings.agf());
                    }
                    if (!string.IsNullOrEmpty(rules.NoneOfTheseWords))
                    {
                        queryBuilder.Append($"{rules.NoneOfTheseWords}" + a.ExportStrings.agf());
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.ach(), a.ExportStrings.axz(), ex.Message);
            }
        }
        #endregion Search Service
        #endregion
    }
}
