/*
 * Decides for one list item or folder whether and where it is exported, and builds the filter text
 * and version checks that drive those decisions. ExportListItem resets the per-item instance
 * fields (status, paths, counters, filterQuery), resolves the entity to an item, computes the
 * destination path, and sets status fields through the folder helpers. It always hands off to
 * QueueExportRequests and applies retained folder dates in its finally block. ApplyFilterRules
 * writes filterQuery from rule lists, using ExpandMultiValueRules to split multi-value rules
 * first. IsVersionIncluded reads lastExportTime, lastExportVersionNumber and
 * isItemExportApplicable, which must already be set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Globalization;
using App.ExportFilters;
using Pelvera.SPListX.Exporting.Model;
using SharePointObjects = RemoteSiteModel;

namespace ListExport
{
    public partial class ListExporter
    {

        /// <summary>
        /// Returns true if the item has to be exported.
        /// </summary>
        /// <param name="siteUrl">string Source URL of the item</param>
        /// <param name="destinationPath">string Destination Folder Path</param>
        /// <param name="isTopLevelFolderCreationRequired">bool Is Top level folder creation required</param>
        /// <param name="fileSize">double File Size</param>
        /// <param name="objEntity">object Item/Folder to export</param>
        /// <param name="spWeb">Web object</param>
        /// <param name="itemInfo">Export item details</param>
        /// <returns>bool</returns>
        private bool ExportListItem(string siteUrl, string destinationPath, bool isTopLevelFolderCreationRequired, double fileSize, object objEntity, SharePointObjects.ListViewInfo spWeb, ExportItemInfo itemInfo)
        {

            // Stays false unless a search query is active; the value is only passed on to
            // QueueExportRequests, not returned.
            bool result = false;
            // A null spWeb gives Guid.Empty, which is still passed to ShouldExportFolder and
            // ExportItemDetails.
            bool isToApplyFolderExportTime = false; Guid gWebId = ((spWeb != null) ? spWeb.GetObjectId() : Guid.Empty);
            SharePointObjects.ExportItemInfo spItem = null;
            // Folders keep these current-time values; items overwrite them below. The finally
            // block stamps them on destPath when retained dates are on.
            DateTime createdDateTime = DateTime.Now; DateTime modifiedDateTime = DateTime.Now;
            string parentFolderName; string destPath = destinationPath; string parentfolderPath = siteUrl; string fileName = siteUrl;
            SharePointObjects.ExportContext spFolder = null; bool isFolderObject = false; bool isFolder = false; bool isSPPageExport = true; bool isToCreateParentFolder = true;
            // Clears per-item instance state so values from the previous call do not leak into
            // this item's status row.
            this.filterQuery = string.Empty; this.itemVersionCount = 0; this.itemFileCount = 0; this.isItemSkipped = false; this.currentSearchCondition = itemInfo.SearchCondition;

            if (_exportSettings.PermissionOptions.ExportPermission)
            {
                // userDomain is refreshed only when permissions are exported; otherwise it keeps
                // its earlier value.
                this.userDomain = CurrentFieldInfo.GetObjectVersion().GetServerFamily().ToString();
            }

            // Exceptions from the entity lookup, path building or queueing land in the outer
            // catch, are logged, and the method still returns true after the finally block.
            try
            {
                #region Item

                // To decide Item or Folder
                if (typeof(SharePointObjects.ExportItemInfo).Equals(objEntity.GetType()))
                {
                    // The type test compares exact runtime types, so a subclass of either type
                    // matches neither branch.
                    spItem = (SharePointObjects.ExportItemInfo)objEntity;
                    // Item timestamps replace the defaults so retained created and modified dates
                    // come from the source item.
                    createdDateTime = spItem.GetTimeCreated(); modifiedDateTime = spItem.GetTimeModified();
                    isFolder = false;
                    // Both flags start true; ReadItemExportFlags can change them by ref, and they
                    // then steer QueueExportRequests.
                    this.ReadItemExportFlags(spItem, ref isToCreateParentFolder, ref isSPPageExport);
                }


                #endregion
                #region Folder

                else if (typeof(SharePointObjects.ExportContext).Equals(objEntity.GetType()))
                {
                    // A folder context is handled through its root folder item, so the URL, id and
                    // list calls below work for both kinds of entity.
                    spFolder = (SharePointObjects.ExportContext)objEntity;
                    spItem = spFolder.RootFolder(); createdDateTime = DateTime.Now; modifiedDateTime = DateTime.Now;
                    // isFolder is true when metadata is exported per view, or when physical files
                    // are exported with no metadata file and view export is not disabled. It gates
                    // the hidden-web check and is passed to ExportFolderEntry.
                    isFolder = _exportSettings.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View || (_exportSettings.FileOptions.ExportPhysicalFile && !_exportSettings.Metadata.CreateMetadataFile && !(_exportSettings.ViewOptions.ViewOptionType == Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption.DoNotExportView));
                    // isFolderObject records the kind of entity, while isFolder above depends on
                    // settings; the two can differ.
                    isFolderObject = true;
                }

                #endregion

                #region Checking Export Conditions

                // With a search query the condition checks are skipped and
                // isExportConditionSatisfied is false, so control reaches the status branch that
                // marks the item as found by search.
                if (string.IsNullOrEmpty(this.searchQuery))
                {
                    // Default export conditions for both folders and items.
                    if (isFolderObject)
                    {
                        // Folder contexts are checked with ShouldExportList and items with
                        // ShouldExportFolder; the result is kept in the shared
                        // isExportConditionSatisfied field.
                        isExportConditionSatisfied = ShouldExportList(spFolder);
                    }
                    else
                    {
                        isExportConditionSatisfied = ShouldExportFolder(spItem, destinationPath, 1, gWebId);
                    }
                }
                else
                {
                    // Forcing false here sends every searched entity to the else branch below.
                    isExportConditionSatisfied = false;
                }

                #endregion

                //To Create Path
                fileName = spItem.GetFullUrl();
                // The parent folder name is taken from siteUrl, not from the item's own URL.
                parentfolderPath = siteUrl;
                #region If ends with the separator, remove it

                // Without this trim, a trailing separator would make the final segment taken below
                // an empty string.
                if (parentfolderPath.EndsWith(StringTable.ReadStringAt784Len2()))
                {
                    // Cuts at the last separator, which for a trailing separator removes only that
                    // separator.
                    parentfolderPath = parentfolderPath.Substring(0, parentfolderPath.LastIndexOf((StringTable.ReadStringAt784Len2())));
                }
                // Takes the text after the last separator; with no separator, LastIndexOf gives
                // -1, so the start index is 0 and the whole string is used.
                parentFolderName = parentfolderPath.Substring(parentfolderPath.LastIndexOf((StringTable.ReadStringAt784Len2())) + 1);
                // TruncateFolderName is applied before the name joins any path.
                parentFolderName = TruncateFolderName(parentFolderName);

                #endregion
                // Reset so that only the optional top-level segment below is added to the caller's
                // path.
                destPath = destinationPath;
                #region If MakeSeparateFolderForEachWebSite is selected & user wants separate folder for each webs,separate folder will be created for each webs

                if (isTopLevelFolderCreationRequired)
                {
                    // An empty name is skipped so that Path.Combine does not get an empty segment.
                    if (parentFolderName.Length > 0)
                    {
                        destPath = System.IO.Path.Combine(destPath, parentFolderName);
                    }
                }

                #endregion

                #region Item Details

                // The status-row fields are seeded before any export call so that a failure later
                // still leaves a complete row.
                this.itemModifiedBy = StringTable.ReadText310();
                this.itemCreatedBy = StringTable.ReadText311();
                this.itemCreatedById = spItem.GetFullUrl();
                // itemPathNewName is the item URL with the separator appended.
                this.itemPathNewName = string.Concat(fileName, StringTable.ReadStringAt784Len2());
                this.itemAppendedPath = destPath;
                // itemId is filled from the result of spItem.BYp5WZ().
                this.itemId = spItem.BYp5WZ();
                // fileCollection starts at 1; only the document set packaging branch sets it to 0.
                this.fileCollection = 1;
                this.itemStatusCode = 0;
                this.itemStatusDetail = "";
                this.itemAssetType = "";
                this.itemExportStatus = "";
                // Version label and file version share one default string until a later step
                // replaces them.
                this.itemVersionLabel = StringTable.ң();
                this.itemFileVersion = StringTable.ң();
                this.itemExportTime = DateTime.Now;
                // ClearNames and ResetValues run after the fields above are set, so anything they
                // clear is reset for this item.
                ClearNames();
                ResetValues();

                #endregion

                // A failure in the folder-structure steps is logged by the inner catch, and
                // QueueExportRequests still runs afterwards.
                try
                {

                    result = false;
                    #region Folder Structure

                    // Both folder-structure options take this branch; with neither, all output
                    // goes flat into destinationPath.
                    if (_exportSettings.FolderOptions.ImportTopLevelOnly || _exportSettings.FolderOptions.ImportWithFolderStructure)
                    {
                        #region Creating Parent Folder

                        if (!isFolderObject)
                        {
                            // For items, the detail row is written when empty-item top-level
                            // folders are on, when physical files are off, or when the environment
                            // check is not 1.
                            if (_exportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems || _exportSettings.FileOptions.ExportPhysicalFile == false || ExportEnvironment.__n44743630dc4ac83e8f128480() != 1)
                            {
                                ExportItemDetails(spItem, destPath, fileName, gWebId);
                            }
                        }

                        #endregion

                        #region Creating Item Folders
                        // Items whose GetList() code is 108 never take the export path here; the
                        // else branch handles them as pages.
                        if (isExportConditionSatisfied && spItem.GetList().GetListTemplateId() != 108)
                        {
                            // When neither the option nor the environment check holds, only folder
                            // objects get ExportItemFile; items skip it.
                            if (_exportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems || ExportEnvironment.__n44743630dc4ac83e8f128480() != 1)
                            {
                                // ExportItemFile can set isToApplyFolderExportTime by ref, which
                                // the finally block reads.
                                ExportItemFile(spItem, isFolderObject, isTopLevelFolderCreationRequired, destPath, parentFolderName, itemInfo, ref isToApplyFolderExportTime);
                            }
                            else if (isFolderObject)
                            {
                                ExportItemFile(spItem, isFolderObject, isTopLevelFolderCreationRequired, destPath, parentFolderName, itemInfo, ref isToApplyFolderExportTime);
                            }
                            #region Checking for Metadata of Root folder

                            // Items from a hidden view source are logged and rejected unless
                            // isFolder is set; the finally block still runs after this return.
                            if (spWeb != null && spWeb.IsHidden() && !isFolder)
                            {
                                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText312(), StringTable.ReadText106(), string.Format(StringTable.ReadText313(), spWeb.BYp5WZ()));
                                return false;
                            }

                            #endregion

                            // ExportFolderEntry can change destPath by ref, and
                            // QueueExportRequests and the date stamping in finally use the changed
                            // path.
                            ExportFolderEntry(isFolder, spWeb, ref destPath, itemInfo, ref isToApplyFolderExportTime);

                        }
                        #endregion
                        #region Applying Export Status
                        else
                        {
                            #region Community Page export
                            // Entities from lists with template id 108 always arrive here,
                            // whatever the export condition result.
                            if (spItem.GetList().GetListTemplateId() == 108)
                            {
                                // itemAppendedPath is cut back to its parent for RemoveItemRow and
                                // then restored, because later status code reads it.
                                string sPPageFolderPath = this.itemAppendedPath;
                                this.itemAppendedPath = sPPageFolderPath.Substring(0, sPPageFolderPath.LastIndexOf(StringTable.π()));
                                RemoveItemRow(spItem.GetList().GetFullUrl());
                                this.itemAppendedPath = sPPageFolderPath;
                            }

                            #endregion

                            // In search mode the item is reported with status code -4, and
                            // assetFile is built from the list URL with a zero asset count.
                            if (!string.IsNullOrEmpty(this.searchQuery))
                            {
                                // Only this branch sets result to true.
                                result = true;
                                this.itemExportStatus = StringTable.ReadText314();
                                this.itemStatusDetail = JoinPath(StringTable.ReadText315(), this.searchQuery);
                                this.itemStatusCode = -4;
                                this.assetFile = string.Concat(StringTable.ReadText316(), spItem.GetList().GetFullUrl(), StringTable.ReadText317());
                                this.assetFileCount = 0;
                            }
                            // An empty status means no search query; only then is the packaging or
                            // skip status chosen.
                            if (string.IsNullOrEmpty(this.itemExportStatus))
                            {
                                #region Document Set packaging

                                // The document set packaging path needs both packaging flags and a
                                // tempPath starting with a fixed prefix, compared
                                // case-insensitively.
                                if (_exportSettings.CompressionSettings.EnablePackaging && _exportSettings.CompressionSettings.EnableDocumentSetPackaging && this.tempPath.StartsWith(StringTable.ReadText318(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // fileCollection 0 and a row with all counters at 0 record the
                                    // entity without any counted files.
                                    fileCollection = 0;
                                    this.itemExportStatus = StringTable.ReadText018();

                                    // The row is keyed by the item URL and points at the current
                                    // appended path.
                                    AddOrUpdateItemRow(spItem.GetFullUrl(), this.itemAppendedPath, 0, 0, 0, 0);
                                }

                                #endregion

                                #region Setting up Source File path to empty

                                else
                                {
                                    // An item that fails the export conditions gets status code 0
                                    // and an empty appended path, so no source location is
                                    // recorded for it.
                                    this.itemStatusCode = 0;
                                    this.itemAppendedPath = "";
                                    this.itemExportStatus = StringTable.ReadText229();
                                }

                                #endregion
                            }

                        }
                        #endregion
                    }
                    #endregion

                    #region No Folder Structure

                    else
                    {
                        // Without folder structure the top-level segment added above is dropped
                        // and everything goes into destinationPath.
                        destPath = destinationPath;
                        this.itemAppendedPath = destinationPath;
                    }
                    #endregion
                }
                catch (Exception ex)
                {
                    // Only the message is logged; the method goes on to queue the item.
                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText319(), StringTable.ReadText320(), ex.Message);
                }

                #region Storing Binary Data

                // QueueExportRequests runs whether or not the inner block failed; a false result
                // is the only other path that returns false.
                if (!QueueExportRequests(spItem, result, isSPPageExport, isToCreateParentFolder, fileName, destPath, parentfolderPath, spWeb, fileSize, itemInfo))
                {
                    return false;
                }

                #endregion


            }
            catch (Exception ex)
            {
                // The log entry carries the exception message, the web URL, and the parent and
                // destination paths as known when the failure happened.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText321(), new object[] { ex.Message, ExportEnvironment.GetWeb().GetObjectUrl(), parentfolderPath, destPath });
            }
            finally
            {
                #region Setting Created Date if Retain Created Date is True

                // Date stamping has its own try so a failure here is logged and does not replace
                // the method's return value.
                try
                {
                    // isToApplyFolderExportTime is set only by the by-ref calls to ExportItemFile
                    // or ExportFolderEntry above.
                    if (isToApplyFolderExportTime)
                    {
                        // This is the same gate used for ExportItemFile, so dates go only onto
                        // folders created under it.
                        if (_exportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems || ExportEnvironment.__n44743630dc4ac83e8f128480() != 1)
                        {
                            if (_exportSettings.FileOptions.RetainCreatedDate)
                                FileSystemHelpers.DirectoryHelper.wn(destPath, createdDateTime);
                            if (_exportSettings.FileOptions.RetainModifiedDate)
                                FileSystemHelpers.DirectoryHelper.wo(destPath, modifiedDateTime);
                        }
                    }
                    //Setting export time for common folder path of items that are exported from different folder path
                    if (!_exportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems && arrDateForCommonPath != null && arrDateForCommonPath.Count() > 0)
                    {
                        foreach (KeyValuePair<string, List<DateTime>> arrDate in arrDateForCommonPath)
                        {
                            if (_exportSettings.FileOptions.RetainCreatedDate)
                                FileSystemHelpers.DirectoryHelper.wn(arrDate.Key, arrDate.Value[0]);
                            if (_exportSettings.FileOptions.RetainModifiedDate)
                                FileSystemHelpers.DirectoryHelper.wo(arrDate.Key, arrDate.Value[1]);
                        }
                        // A new dictionary replaces the applied one, so each common path is
                        // stamped once.
                        arrDateForCommonPath = new Dictionary<string, List<DateTime>>();
                    }
                }
                catch (Exception ex)
                {
                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText322(), new object[] { ex.Message, ExportEnvironment.GetWeb().GetObjectUrl(), parentfolderPath, destPath });
                }

                #endregion
            }
            // Reached after success, after a logged exception in the outer try, and after any
            // non-returning path.
            return true;
        }

        /// <summary>
        /// Load Metadata of Export Rules
        /// </summary>
        /// <param name="ruleCollection">List of Export Rules</param>
        /// <param name="exportQuery">Export Query</param>
        /// <param name="isFolder">Boolean value to check for Folder /Item</param>
        private void ApplyFilterRules(List<ExportRules> ruleCollection, string exportQuery, bool isFolder)
        {
            try
            {
                // charArray strips closing and opening parentheses and spaces from a rule's
                // internal text before it is matched against a query segment.
                char[] charArray = { ')', '(', ' ' }; RuleExpression ruleExpression = null; CompositeRule compositeRule = null; int counter = 0;
                // The advanced path runs only for non-basic filters whose query contains one of
                // three markers; every other case falls through to the basic replacement below.
                if (!this._exportSettings.isBasicFilterType)
                {
                    if (exportQuery.Contains(StringTable.ReadText302()) || exportQuery.Contains(StringTable.ReadText303()) || exportQuery.Contains(StringTable.ReadText304()))
                    {
                        // Multi-value rules are split into one rule per value first, so the tag
                        // count and segment matching below see every value.
                        ruleCollection = ExpandMultiValueRules(ruleCollection);
                        #region Using Multiple '#PropertyName#' Tags

                        // Counts the rules whose display text contains the property-name tag.
                        foreach (ExportRules item in ruleCollection)
                        {
                            if (item.DisplayRule.Contains(StringTable.ReadStringAt118Len14()))
                            {
                                counter++;
                            }
                        }
                        // Two or more tagged rules stop rule building. The flag is set and
                        // filterQuery gets a fixed text for folders or items.
                        if (counter > 1)
                        {
                            isAccountExportExceeded = true;
                            if (isFolder)
                                filterQuery = StringTable.ReadText305();
                            else
                                filterQuery = StringTable.ReadText306();
                            return;
                        }
                        #endregion
                        #region Using Single '#PropertyName#' Tag

                        else if (exportQuery.Contains(CamlRuleBuilder.FindMatchingToken(exportQuery)))
                        {
                            // The query is split on the matched tokens, and i indexes the segment
                            // that the current rule is matched against.
                            string[] ruleQuery = exportQuery.Split(CamlRuleBuilder.GetMatchedTokens(), StringSplitOptions.RemoveEmptyEntries); int i = 0;
                            // rulesCollectionObject is a shared field and is replaced here, so
                            // each call starts with no groups.
                            rulesCollectionObject = new List<CompositeRule>();
                            foreach (ExportRules item in ruleCollection)
                            {
                                #region Internal Rule Contains

                                // A rule whose trimmed internal text appears in the current
                                // segment is added to the group being built in ruleExpression or
                                // compositeRule.
                                if (ruleQuery[i].Contains(item.InternalRule.TrimEnd(charArray)))
                                {
                                    CamlRuleBuilder.ApplyExportRule(item, ref ruleExpression, ref compositeRule, ref filterQuery, filterProperties, ref isAccountExportExceeded);
                                }
                                #endregion
                                #region Internal Rule not Contains
                                else
                                {
                                    // A rule outside the current segment closes the group: i moves
                                    // to the next segment, the finished group is stored, and a new
                                    // group starts from this rule.
                                    i++;
                                    if (compositeRule != null)
                                    {
                                        // The stored group is the composite when one was built;
                                        // otherwise the single expression is cast and stored.
                                        rulesCollectionObject.Add(compositeRule);
                                    }
                                    else { rulesCollectionObject.Add((CompositeRule)ruleExpression); }
                                    ruleExpression = null;
                                    compositeRule = null;
                                    CamlRuleBuilder.ApplyExportRule(item, ref ruleExpression, ref compositeRule, ref filterQuery, filterProperties, ref isAccountExportExceeded);

                                }
                                #endregion
                            }
                            #region Combining two rule sets

                            // After the loop the last group is stored if it is a composite, or,
                            // when at least two groups already exist, if it is a single
                            // expression.
                            if (compositeRule != null)
                            {
                                rulesCollectionObject.Add(compositeRule);
                            }
                            else if (rulesCollectionObject.Count > 1 && ruleExpression != null)
                            {
                                rulesCollectionObject.Add((CompositeRule)ruleExpression);
                            }
                            // All groups are combined in order; the join depends on
                            // TrimmedMatch.
                            if (rulesCollectionObject.Count > 1)
                            {
                                // Groups are folded from the left, so groups g0, g1 and g2 become
                                // ((g0 op g1) op g2), all joined with AND or all with OR.
                                compositeRule = rulesCollectionObject[0];

                                for (int k = 1; k < rulesCollectionObject.Count; k++)
                                {
                                    if (string.Equals(CamlRuleBuilder.TrimmedMatch, StringTable.в()))
                                        compositeRule = CompositeRule.AndRules(compositeRule, rulesCollectionObject[k]);
                                    else
                                        compositeRule = CompositeRule.OrRules(compositeRule, rulesCollectionObject[k]);
                                }

                                // The folded rule's CAML is wrapped in a fixed prefix and suffix
                                // to form filterQuery.
                                filterQuery = StringTable.ReadStringAt2488Len14() + compositeRule.ToCaml() + StringTable.ReadStringAt2600Len16();
                            }
                            #endregion
                            #region Combining a rule set with the last rule

                            else
                            {
                                // With at most one stored group, the stored group is joined with
                                // the pending single expression through RuleGroup instead of the
                                // fold.
                                if (string.Equals(CamlRuleBuilder.TrimmedMatch, StringTable.в()))
                                    compositeRule = RuleGroup.JoinAnd(new CompositeRule[] { rulesCollectionObject[0], ruleExpression });
                                else
                                    compositeRule = RuleGroup.JoinOr(new CompositeRule[] { rulesCollectionObject[0], ruleExpression });
                                filterQuery = StringTable.ReadStringAt2488Len14() + compositeRule.ToCaml() + StringTable.ReadStringAt2600Len16();
                                // Both builders are cleared after the query is written.
                                compositeRule = null;
                                ruleExpression = null;
                            }
                            #endregion
                        }
                        #endregion

                        #region Metadata Tag Not Found

                        else
                        {
                            // When no token matches, ApplyRules builds filterQuery from the whole
                            // expanded rule list.
                            rulesCollectionObject = new List<CompositeRule>();
                            CamlRuleBuilder.ApplyRules(ruleCollection, ref filterQuery, filterProperties, ref isAccountExportExceeded);
                        }
                        #endregion
                        // Returning here keeps the basic code below from overwriting the advanced
                        // query.
                        return;
                    }
                }
                #region Using Basic Filter Type

                if (isFolder)
                {
                    // The basic path starts from the saved query text for folders or items and
                    // then substitutes names into it.
                    filterQuery = this._exportSettings.FolderRuleSettings.FolderFilterQuery;
                }
                else
                {
                    filterQuery = this._exportSettings.ItemRuleSettings.ItemFilterQuery;
                }

                // Both marker strings are replaced with the same text.
                if (filterQuery.Contains(StringTable.ReadText307()) || filterQuery.Contains(StringTable.ReadText308()))
                {
                    filterQuery = filterQuery.Replace(StringTable.ReadText307(), StringTable.ReadStringAt9142Len8()).Replace(StringTable.ReadText308(), StringTable.ReadStringAt9142Len8());
                }
                foreach (ExportRules item in ruleCollection)
                {
                    #region Advanced Export Rule

                    // A fresh RuleBinding per rule receives the display name from ParseFieldType,
                    // and its IsMatch picks columns from filterProperties.
                    RuleBinding ruleBinding = new RuleBinding();
                    ruleBinding.DisplayRule = string.Empty;
                    string strRuleValue = string.Empty;
                    CamlRuleBuilder.ParseFieldType(item.DisplayRule, ref ruleBinding.DisplayRule, ref strRuleValue);
                    IEnumerable<SharePointObjects.ColumnDefinition> subRulesCollection = filterProperties.Cast<SharePointObjects.ColumnDefinition>().Where(ruleBinding.IsMatch);

                    // When a column matches, the display name in the query becomes that column's
                    // internal name; otherwise it becomes the parsed rule value.
                    if (subRulesCollection.Count() > 0)
                    {
                        filterQuery = filterQuery.Replace(ruleBinding.DisplayRule, subRulesCollection.FirstOrDefault().GetInternalName());
                    }
                    else
                    {
                        filterQuery = filterQuery.Replace(ruleBinding.DisplayRule, strRuleValue);
                    }
                    // A tagged rule is substituted first, then the flag is set and the loop stops,
                    // so later rules are not substituted.
                    if (item.DisplayRule.Contains(StringTable.ReadStringAt118Len14()))
                    {
                        isAccountExportExceeded = true;
                        break;
                    }
                    #endregion
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Any failure leaves filterQuery as it stood at that point, since it is a field
                // that is set step by step.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText309(), ex.Message);
            }
        }

        /// <summary>
        /// Returns a new list in input order; rules that are not split are added as the same
        /// objects, not copies.
        /// </summary>
        private List<ExportRules> ExpandMultiValueRules(List<ExportRules> ruleCollection)
        {
            List<ExportRules> MetadataDetailsForVariableFilter = new List<ExportRules>();
            try
            {
                foreach (ExportRules item in ruleCollection)
                {
                    // Rules without SubRules pass through unchanged.
                    if (item.SubRules != null)
                    {
                        string type = item.SubRules.Type; string[] values; int count; string Res_Value;
                        ExportRules exportRule;

                        // Only the six listed types can be split; a null type never is.
                        bool isMultiValueType = type != null
                            && (type == StringTable.ReadText128()
                                || type == StringTable.ReadText298()
                                || type == StringTable.ReadText129()
                                || type == StringTable.ReadStringAt5960Len12()
                                || type == StringTable.ReadStringAt5944Len12()
                                || type == StringTable.Ұ());

                        // A rule is split only if its value contains the marker string; the value
                        // itself is split on ';'.
                        if (isMultiValueType && item.SubRules.Value.Contains(StringTable.ReadText172()))
                        {
                            // LeftRule is the display text before the marker found by IndexOf;
                            // RuleExpressionValue runs up to and including the first character of
                            // the second marker, and is empty when that marker is missing (-1 + 1
                            // = 0).
                            values = item.SubRules.Value.Split(';'); count = 0; int WhereIndex = item.DisplayRule.IndexOf(StringTable.о()); string LeftRule = item.DisplayRule.Substring(0, WhereIndex);
                            string RuleExpressionValue = item.DisplayRule.Substring(0, item.DisplayRule.IndexOf(StringTable.ReadStringAt114Len2()) + 1);
                            foreach (string Value in values)
                            {
                                // Empty pieces are skipped and do not advance count, so "x;;y"
                                // gives two rules numbered 1 and 2.
                                if (!string.IsNullOrEmpty(Value))
                                {
                                    count++;
                                    Res_Value = RuleExpressionValue + StringTable.ж() + item.SubRules.Operator + StringTable.ReadText299() + Value + StringTable.ю();
                                    // From the second value on, a prefix is added when nothing
                                    // precedes the marker in the original display text.
                                    if (count > 1 && string.IsNullOrEmpty(LeftRule))
                                    {
                                        Res_Value = StringTable.ReadText300() + Res_Value;
                                    }
                                    // The new rule has empty internal text, and its SubRules carry
                                    // the single value with the original names, operator and type.
                                    exportRule = new ExportRules(Res_Value, string.Empty);
                                    exportRule.SubRules = new MetadataSubRules(item.SubRules.DisplayName, item.SubRules.InternalName, item.SubRules.Operator, Value, item.SubRules.Type, StringTable.ReadText049());
                                    MetadataDetailsForVariableFilter.Add(exportRule);
                                }
                            }
                        }
                        else
                        {
                            MetadataDetailsForVariableFilter.Add(item);
                        }
                    }
                    else
                    {
                        MetadataDetailsForVariableFilter.Add(item);
                    }
                }
            }
            catch (Exception ex)
            {
                // On failure the partly built list is returned, so rules after the failing one are
                // lost.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText071(), StringTable.ReadText301(), ex.Message);
            }
            return MetadataDetailsForVariableFilter;
        }

        ///<summary>
        /// Shifts the given time by the environment's time offset and returns its date.
        /// This method will return minimum value of DateTime type if an exception is encountered
        ///</summary>
        ///<param name="dtDateTime">Time to convert</param>
        ///<returns>A DateTime type object value.</returns>
        private DateTime ConvertToLocalDate(DateTime dtDateTime)
        {
            try
            {
                // Subtracts the environment offset in minutes and keeps only the date; a time of
                // 03:00 with an offset of 240 moves back to 23:00 and yields the previous day's
                // date.
                DateTime convertedDate = dtDateTime.AddMinutes(-ExportEnvironment.b3xyB()).Date;
                return convertedDate;
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText071(), StringTable.ReadText297(), ex.Message);
            }
            // Reached only after a logged failure, such as a shift outside the DateTime range.
            return DateTime.MinValue;
        }

        ///<summary>
        /// This method checks for Version export options and returns a bool value indicating whether an item can be exported or no.
        ///</summary>
        ///<returns>A bool value indicating whether an item is eligible for a export, based on the version of the item.</returns>
        internal bool IsVersionIncluded(int itemVersionUI, System.Version itemVersion, DateTime itemModifiedDate)
        {
            bool isItemEligibleForExport = true;

            // The incremental check runs only when isItemExportApplicable contains the marker;
            // otherwise every version goes straight to the version-type rules.
            if (this.isItemExportApplicable.Contains(StringTable.ReadText296()))
            {
                System.Version lastExportVersion;
                // A stored version that cannot be parsed counts as 0.0.
                if (!System.Version.TryParse(this.lastExportVersionNumber, out lastExportVersion))
                {
                    lastExportVersion = new System.Version(0, 0);
                }
                // For example, with a stored version of 3.0, an item at 2.1 modified at or before
                // lastExportTime is rejected, while one at 3.1 goes on to the type rules.
                int result = DateTime.Compare(itemModifiedDate, this.lastExportTime);
                // An item not modified since the last export is skipped when the stored version is
                // at or above its version.
                if (result < 0 || result == 0)
                {
                    if (lastExportVersion >= itemVersion)
                    {
                        return false;
                    }
                }
            }

            // Each branch is picked by the configured version type; any other type falls through
            // to false.
            if (isItemEligibleForExport && this._exportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.ExportLatestVersionOnly)
            {
                return true;
            }
            else if (isItemEligibleForExport && this._exportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.SpecificVersions)
            {
                // Both bounds are inclusive and are parsed from the settings through ParseLabel on
                // each call.
                return (itemVersion >= SharePointObjects.VersionLabelValue.ParseLabel(this._exportSettings.FileOptions.VersionStartRange.ToString()) && itemVersion <= SharePointObjects.VersionLabelValue.ParseLabel(this._exportSettings.FileOptions.VersionEndRange.ToString()));
            }
            else if (isItemEligibleForExport && this._exportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.SpecificDateVersions)
            {
                if (this._exportSettings.FileOptions.ExportVersionWithEndDate)
                {
                    // The item's modified date is compared with start and end dates shifted by
                    // ConvertToLocalDate, both bounds inclusive; a failed conversion yields
                    // DateTime.MinValue.
                    return (itemModifiedDate.Date >= ConvertToLocalDate(this._exportSettings.FileOptions.VersionStartDate) && itemModifiedDate.Date <= ConvertToLocalDate(this._exportSettings.FileOptions.VersionEndDate));
                }
                else
                    return (itemModifiedDate.Date >= ConvertToLocalDate(this._exportSettings.FileOptions.VersionStartDate));
            }
            else if (isItemEligibleForExport && this._exportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.MajorVersions)
            {
                // Major versions are those with minor part 0, so 2.0 passes and 2.3 does not; the
                // minor-versions branch below is the reverse.
                return (itemVersion.Minor == 0 ? true : false);
            }
            else if (isItemEligibleForExport && this._exportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.MinorVersions)
            {
                return (itemVersion.Minor == 0 ? false : true);
            }
            else if (isItemEligibleForExport && this._exportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LatestVersion)
            {
                return true;
            }
            return false;
        }

        ///<summary>
        /// Reads the last export date from the stored export date and version value.
        ///</summary>
        ///<returns>The parsed date, or today's date if none is stored.</returns>
        private DateTime ParseExportDate()
        {
            // Today's date is used when there is no marker or when parsing fails.
            DateTime dtDate = DateTime.Today;
            CultureInfo cultureInfo = CultureInfo.InvariantCulture;

            try
            {
                // The date is the text between the first and last '#'; "a#stamp#b" gives "stamp".
                // With a single '#' the second cut fails, and the default remains.
                if (lastExportDateVersion.Contains(StringTable.Ф()))
                {
                    string dt = lastExportDateVersion.Substring(lastExportDateVersion.IndexOf('#') + 1);
                    dt = dt.Substring(0, dt.LastIndexOf('#'));
                    // The text is parsed with the invariant culture and converted to UTC.
                    dtDate = DateTime.Parse(dt, cultureInfo, DateTimeStyles.AdjustToUniversal);
                }
            }

            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText071(), StringTable.ReadText295(), ex.Message);
            }
            return dtDate;
        }

        ///<summary>
        ///Retrieves the value for Contact Item Type and Event Type Properties using the Schema XML.
        ///</summary>
        ///<param name="item">Field whose choices are read from its schema.</param>
        ///<param name="type">Index of the choice, as a string.</param>
        ///<returns>string that represents the choice stored at the given index.</returns>
        private string GetFieldValueByIndex(SharePointObjects.ColumnDefinition item, string type)
        {
            // Keys are counters as strings, so the type argument must be a decimal index such as
            // "2".
            Dictionary<string, string> fieldChoiceEnumeration = new Dictionary<string, string>();
            string fieldChoice = string.Empty;
            try
            {
                // The choice list is the first child of the node returned by item.Vkdgi(), and
                // each child's inner text is one choice.
                System.Xml.XmlNode choiceNode = item.Vkdgi().FirstChild; int counter = 0;
                foreach (XmlNode index in choiceNode.ChildNodes)
                {
                    // Duplicate texts are skipped and do not use up an index, so choices A, B, A,
                    // C map "0" to A, "1" to B and "2" to C.
                    if (!fieldChoiceEnumeration.ContainsValue(index.InnerText))
                    {
                        fieldChoiceEnumeration.Add(counter.ToString(), index.InnerText);
                        ++counter;
                    }
                }
                // On a missing key TryGetValue sets fieldChoice to null, so callers get null
                // rather than an empty string; empty is returned only after an exception.
                fieldChoiceEnumeration.TryGetValue(type, out fieldChoice);
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText294(), ex.Message);
            }
            return fieldChoice;
        }
    }
}
